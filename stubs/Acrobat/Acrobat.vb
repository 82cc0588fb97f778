' Stand-in for the outside library Acrobat, which can't be had here.
