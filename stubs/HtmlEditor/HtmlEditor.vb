' Stand-in for HtmlEditor, which can't be had here: only the members the programs call.
