' Stand-in for the outside library PolarDraw, which can't be had here.
