' Stand-in for the outside library SandBar, which can't be had here.
