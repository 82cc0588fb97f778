' Stand-in for the outside library ExpBuilder, which can't be had here.
