' Stand-in for the outside library TalroVel.MiForms.Scripting, which can't be had here.
