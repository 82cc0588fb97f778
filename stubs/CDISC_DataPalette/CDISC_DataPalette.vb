' Stand-in for the outside library CDISC_DataPalette, which can't be had here.
