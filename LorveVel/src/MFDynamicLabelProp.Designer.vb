<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MFDynamicLabelProp
    Inherits LorveVel.MFFormControlProp

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LBTypeColor As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CBTypeSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbItalics As System.Windows.Forms.CheckBox
    Friend WithEvents cbBold As System.Windows.Forms.CheckBox
    Friend WithEvents cbUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents cbStrikeOut As System.Windows.Forms.CheckBox
    Friend WithEvents CBTypeface As System.Windows.Forms.ComboBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label4 = New System.Windows.Forms.Label
        Me.LBTypeColor = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.CBTypeSize = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.CBTypeface = New System.Windows.Forms.ComboBox
        Me.cbBold = New System.Windows.Forms.CheckBox
        Me.cbItalics = New System.Windows.Forms.CheckBox
        Me.cbUnderline = New System.Windows.Forms.CheckBox
        Me.cbStrikeOut = New System.Windows.Forms.CheckBox
        Me.Field.SuspendLayout()
        Me.SuspendLayout()
        '
        'Field
        '
        Me.Field.Controls.Add(Me.cbStrikeOut)
        Me.Field.Controls.Add(Me.cbUnderline)
        Me.Field.Controls.Add(Me.cbItalics)
        Me.Field.Controls.Add(Me.cbBold)
        Me.Field.Controls.Add(Me.Label4)
        Me.Field.Controls.Add(Me.LBTypeColor)
        Me.Field.Controls.Add(Me.Label2)
        Me.Field.Controls.Add(Me.CBTypeSize)
        Me.Field.Controls.Add(Me.Label1)
        Me.Field.Controls.Add(Me.CBTypeface)
        Me.Field.Controls.SetChildIndex(Me.CBTypeface, 0)
        Me.Field.Controls.SetChildIndex(Me.Label1, 0)
        Me.Field.Controls.SetChildIndex(Me.CBTypeSize, 0)
        Me.Field.Controls.SetChildIndex(Me.Label2, 0)
        Me.Field.Controls.SetChildIndex(Me.LBTypeColor, 0)
        Me.Field.Controls.SetChildIndex(Me.Label4, 0)
        Me.Field.Controls.SetChildIndex(Me.cbBold, 0)
        Me.Field.Controls.SetChildIndex(Me.cbItalics, 0)
        Me.Field.Controls.SetChildIndex(Me.cbUnderline, 0)
        Me.Field.Controls.SetChildIndex(Me.cbStrikeOut, 0)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(283, 192)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Color"
        '
        'LBTypeColor
        '
        Me.LBTypeColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBTypeColor.Location = New System.Drawing.Point(333, 192)
        Me.LBTypeColor.Name = "LBTypeColor"
        Me.LBTypeColor.Size = New System.Drawing.Size(24, 24)
        Me.LBTypeColor.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 224)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 16)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "Size"
        '
        'CBTypeSize
        '
        Me.CBTypeSize.Items.AddRange(New Object() {"4", "5", "6", "7", _
            "8", "9", "10", "11", "12", "13", "14", "16", "18", "20", "22", "24", "26", "28", "36", _
            "48", "72", "96", "120"})
        Me.CBTypeSize.Location = New System.Drawing.Point(78, 224)
        Me.CBTypeSize.MaxDropDownItems = 25
        Me.CBTypeSize.Name = "CBTypeSize"
        Me.CBTypeSize.Size = New System.Drawing.Size(56, 21)
        Me.CBTypeSize.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 192)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 16)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "Typeface"
        '
        'CBTypeface
        '
        Me.CBTypeface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBTypeface.Location = New System.Drawing.Point(78, 192)
        Me.CBTypeface.Name = "CBTypeface"
        Me.CBTypeface.Size = New System.Drawing.Size(184, 21)
        Me.CBTypeface.TabIndex = 9
        '
        'cbBold
        '
        Me.cbBold.AutoSize = True
        Me.cbBold.Location = New System.Drawing.Point(138, 226)
        Me.cbBold.Name = "cbBold"
        Me.cbBold.Size = New System.Drawing.Size(47, 17)
        Me.cbBold.TabIndex = 13
        Me.cbBold.Text = "Bold"
        Me.cbBold.UseVisualStyleBackColor = True
        '
        'cbItalics
        '
        Me.cbItalics.AutoSize = True
        Me.cbItalics.Location = New System.Drawing.Point(185, 226)
        Me.cbItalics.Name = "cbItalics"
        Me.cbItalics.Size = New System.Drawing.Size(53, 17)
        Me.cbItalics.TabIndex = 14
        Me.cbItalics.Text = "Italics"
        Me.cbItalics.UseVisualStyleBackColor = True
        '
        'cbUnderline
        '
        Me.cbUnderline.AutoSize = True
        Me.cbUnderline.Location = New System.Drawing.Point(238, 226)
        Me.cbUnderline.Name = "cbUnderline"
        Me.cbUnderline.Size = New System.Drawing.Size(71, 17)
        Me.cbUnderline.TabIndex = 15
        Me.cbUnderline.Text = "Underline"
        Me.cbUnderline.UseVisualStyleBackColor = True
        '
        'cbStrikeOut
        '
        Me.cbStrikeOut.AutoSize = True
        Me.cbStrikeOut.Location = New System.Drawing.Point(308, 226)
        Me.cbStrikeOut.Name = "cbStrikeOut"
        Me.cbStrikeOut.Size = New System.Drawing.Size(68, 17)
        Me.cbStrikeOut.TabIndex = 16
        Me.cbStrikeOut.Text = "Strikeout"
        Me.cbStrikeOut.UseVisualStyleBackColor = True
        '
        'MFDynamicLabelProp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 511)
        Me.Name = "MFDynamicLabelProp"
        Me.Field.ResumeLayout(False)
        Me.Field.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
