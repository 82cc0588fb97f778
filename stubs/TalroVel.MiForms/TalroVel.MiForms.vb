' Stand-in for the outside library TalroVel.MiForms, which can't be had here.
