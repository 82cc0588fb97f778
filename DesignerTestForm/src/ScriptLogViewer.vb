''' <summary>
''' Shows the script log of the form being tested.
''' </summary>
Public Class ScriptLogViewer
    Inherits System.Windows.Forms.Form

    Public Form As TalroVel.MiForms.LoadedForm
    Public WithEvents TextBox1 As New System.Windows.Forms.TextBox

    Public Sub New()
        MyBase.New()
        TextBox1.Multiline = True
        TextBox1.ReadOnly = True
        TextBox1.ScrollBars = ScrollBars.Both
        TextBox1.Dock = DockStyle.Fill
        Me.Controls.Add(TextBox1)
        Me.ClientSize = New System.Drawing.Size(600, 400)
        Me.Text = "Script Log"
    End Sub
End Class
