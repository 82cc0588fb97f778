' Stand-in for the outside library PolarSpellChecker, which can't be had here.
