' Stand-in for DevExpress, which can't be had here: only the members the program calls.
