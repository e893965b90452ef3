' Stand-in for Hwp, which can't be had here: only the members the program calls.
