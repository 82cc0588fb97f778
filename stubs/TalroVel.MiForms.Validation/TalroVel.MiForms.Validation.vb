' Stand-in for the outside library TalroVel.MiForms.Validation, which can't be had here.
