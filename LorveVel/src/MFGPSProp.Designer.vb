<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MFGPSProp
    Inherits LorveVel.MFFormControlProp

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LBFormat As System.Windows.Forms.Label
    Friend WithEvents CBFormat As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CBFormat = New System.Windows.Forms.ComboBox()
        Me.LBFormat = New System.Windows.Forms.Label()
        Me.Field.SuspendLayout()
        '
        'Field
        '
        Me.Field.Controls.Add(Me.LBFormat)
        Me.Field.Controls.Add(Me.CBFormat)
        Me.Field.Name = "Field"
        Me.Field.Controls.SetChildIndex(Me.CBFormat, 0)
        Me.Field.Controls.SetChildIndex(Me.LBFormat, 0)
        '
        'CBFormat
        '
        Me.CBFormat.Items.AddRange(New Object() {"d°m', D°M'", "d°m'x, D°M' X", "xd°m', XD°M'", "d°m'l, D°M' L", "d°m's"", D°M'S""", "d°m's"" x, D°M'S"" X", "xd°m's"", XD°M'S""", "d°m's"" l, D°M'S"" L", "d° m', D° M'", "d° m' x, D° M' X", "xd° m', XD° M'", "d° m' l, D° M' L", "d° m' s"", D° M' S""", "d° m' s"" x, D° M' S"" X", "xd° m' s"", XD° M' S""", "d° m' s"" l, D° M' S"" L"})
        Me.CBFormat.Location = New System.Drawing.Point(88, 136)
        Me.CBFormat.Name = "CBFormat"
        Me.CBFormat.Size = New System.Drawing.Size(184, 21)
        Me.CBFormat.TabIndex = 5
        '
        'LBFormat
        '
        Me.LBFormat.Location = New System.Drawing.Point(8, 136)
        Me.LBFormat.Name = "LBFormat"
        Me.LBFormat.Size = New System.Drawing.Size(56, 16)
        Me.LBFormat.TabIndex = 43
        Me.LBFormat.Text = "Format"
        '
        'MFGPSProp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 509)
        Me.Name = "MFGPSProp"
        Me.Text = "GPS"
        Me.Field.ResumeLayout(False)

    End Sub

End Class
