' Stand-in for the outside library Actipro, which can't be had here.
