' Stand-in for the outside library TalroVel.MiForms.MiFormsComponent, which can't be had here.
