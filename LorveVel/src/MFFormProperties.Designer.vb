Partial Class MFFormProp
    Inherits System.Windows.Forms.Form

    Friend WithEvents TBCompilerOptions As System.Windows.Forms.TextBox
    Friend WithEvents lblScriptAssembliesPath As System.Windows.Forms.Label
    Friend WithEvents TBScriptAssemblyPath As System.Windows.Forms.TextBox
    Friend WithEvents CBBGRes150 As System.Windows.Forms.CheckBox
    Friend WithEvents CBBGRes600 As System.Windows.Forms.CheckBox
    Friend WithEvents CBBGRes300 As System.Windows.Forms.CheckBox
    Friend WithEvents CBBGRes200 As System.Windows.Forms.CheckBox
    Friend WithEvents CBBGRes125 As System.Windows.Forms.CheckBox
    Friend WithEvents CBBGRes96 As System.Windows.Forms.CheckBox
    Friend WithEvents CBBGRes72 As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
End Class
