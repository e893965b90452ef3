' Stand-in for ADODB, which can't be had here: only the members the programs call.
