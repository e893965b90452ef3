' Stand-in for Connector3, which can't be had here: only the members the program calls.
