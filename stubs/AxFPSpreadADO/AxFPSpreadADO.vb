' Stand-in for AxFPSpreadADO, which can't be had here: only the members the programs call.
