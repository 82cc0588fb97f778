<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MFBarcodeProp
    Inherits LorveVel.MFFormControlProp

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CBMultInput = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MEDataSeparator = New LorveVel.UCMaskedEdit()
        Me.Field.SuspendLayout()
        Me.SuspendLayout()
        '
        'Field
        '
        Me.Field.Controls.Add(Me.MEDataSeparator)
        Me.Field.Controls.Add(Me.Label1)
        Me.Field.Controls.Add(Me.CBMultInput)
        Me.Field.Controls.SetChildIndex(Me.CBMultInput, 0)
        Me.Field.Controls.SetChildIndex(Me.Label1, 0)
        Me.Field.Controls.SetChildIndex(Me.MEDataSeparator, 0)
        '
        'CBMultInput
        '
        Me.CBMultInput.Location = New System.Drawing.Point(80, 136)
        Me.CBMultInput.Name = "CBMultInput"
        Me.CBMultInput.Size = New System.Drawing.Size(168, 16)
        Me.CBMultInput.TabIndex = 7
        Me.CBMultInput.Text = "Allow Multiple Input"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 188)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 33)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Data Separator"
        '
        'MEDataSeparator
        '
        Me.MEDataSeparator.AllowExtended = False
        Me.MEDataSeparator.AllowSpaces = False
        Me.MEDataSeparator.Location = New System.Drawing.Point(80, 188)
        Me.MEDataSeparator.Name = "MEDataSeparator"
        Me.MEDataSeparator.Size = New System.Drawing.Size(32, 24)
        Me.MEDataSeparator.TabIndex = 9
        '
        'MFBarcodeProp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 509)
        Me.Name = "MFBarcodeProp"
        Me.Field.ResumeLayout(False)
        Me.Field.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CBMultInput As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MEDataSeparator As LorveVel.UCMaskedEdit
End Class
