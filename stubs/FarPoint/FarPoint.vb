' Stand-in for FarPoint, which can't be had here: only the members the programs call.
