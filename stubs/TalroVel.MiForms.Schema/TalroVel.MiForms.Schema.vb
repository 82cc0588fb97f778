' Stand-in for the outside library TalroVel.MiForms.Schema, which can't be had here.
