' Stand-in for WebView2, which can't be had here: only the members the programs call.
