Imports PolarSpellChecker
Partial Class SpellCheckPlainText
    Inherits SpellCheckRichText

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    'Do not modify using the Code Editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

End Class
