<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MFInkEditProp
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

    Friend WithEvents CBLexicon As System.Windows.Forms.ComboBox
    Friend WithEvents cbInkEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents cbSingleLine As System.Windows.Forms.CheckBox
    Friend WithEvents CBTypeSize As System.Windows.Forms.ComboBox
    Friend WithEvents CBTypeface As System.Windows.Forms.ComboBox
    Friend WithEvents LBTypeColor As System.Windows.Forms.Label
    Friend WithEvents cbStrikeOut As System.Windows.Forms.CheckBox
    Friend WithEvents cbUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents cbItalics As System.Windows.Forms.CheckBox
    Friend WithEvents cbBold As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents LBLexicon As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.CBLexicon = New System.Windows.Forms.ComboBox()
		Me.LBLexicon = New System.Windows.Forms.Label()
		Me.cbSingleLine = New System.Windows.Forms.CheckBox()
		Me.cbInkEnabled = New System.Windows.Forms.CheckBox()
		Me.CBTypeSize = New System.Windows.Forms.ComboBox()
		Me.CBTypeface = New System.Windows.Forms.ComboBox()
		Me.LBTypeColor = New System.Windows.Forms.Label()
		Me.cbStrikeOut = New System.Windows.Forms.CheckBox()
		Me.cbUnderline = New System.Windows.Forms.CheckBox()
		Me.cbItalics = New System.Windows.Forms.CheckBox()
		Me.cbBold = New System.Windows.Forms.CheckBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Field.SuspendLayout()
		Me.SuspendLayout()
		Me.Field.Controls.Add(Me.Label9)
		Me.Field.Controls.Add(Me.Label8)
		Me.Field.Controls.Add(Me.Label6)
		Me.Field.Controls.Add(Me.LBTypeColor)
		Me.Field.Controls.Add(Me.cbStrikeOut)
		Me.Field.Controls.Add(Me.cbUnderline)
		Me.Field.Controls.Add(Me.cbItalics)
		Me.Field.Controls.Add(Me.cbBold)
		Me.Field.Controls.Add(Me.CBTypeSize)
		Me.Field.Controls.Add(Me.CBTypeface)
		Me.Field.Controls.Add(Me.cbInkEnabled)
		Me.Field.Controls.Add(Me.cbSingleLine)
		Me.Field.Controls.Add(Me.LBLexicon)
		Me.Field.Controls.Add(Me.CBLexicon)
		Me.Field.Controls.SetChildIndex(Me.CBLexicon, 0)
		Me.Field.Controls.SetChildIndex(Me.LBLexicon, 0)
		Me.Field.Controls.SetChildIndex(Me.cbSingleLine, 0)
		Me.Field.Controls.SetChildIndex(Me.cbInkEnabled, 0)
		Me.Field.Controls.SetChildIndex(Me.CBTypeface, 0)
		Me.Field.Controls.SetChildIndex(Me.CBTypeSize, 0)
		Me.Field.Controls.SetChildIndex(Me.cbBold, 0)
		Me.Field.Controls.SetChildIndex(Me.cbItalics, 0)
		Me.Field.Controls.SetChildIndex(Me.cbUnderline, 0)
		Me.Field.Controls.SetChildIndex(Me.cbStrikeOut, 0)
		Me.Field.Controls.SetChildIndex(Me.LBTypeColor, 0)
		Me.Field.Controls.SetChildIndex(Me.Label6, 0)
		Me.Field.Controls.SetChildIndex(Me.Label8, 0)
		Me.Field.Controls.SetChildIndex(Me.Label9, 0)
		'
		'CBLexicon
		'
		Me.CBLexicon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBLexicon.Items.AddRange(New Object() {"None", "Default", "Single Character", "Single Uppercase Character", "Single Digit", "Number", "Percent", "Currency", "Date", "Time", "ZIP Code", "Telephone", "E-mail", "URL", "Filename"})
		Me.CBLexicon.Location = New System.Drawing.Point(80, 297)
		Me.CBLexicon.Name = "CBLexicon"
		Me.CBLexicon.Size = New System.Drawing.Size(200, 21)
		Me.CBLexicon.TabIndex = 18
		'
		'LBLexicon
		'
		Me.LBLexicon.Location = New System.Drawing.Point(3, 297)
		Me.LBLexicon.Name = "LBLexicon"
		Me.LBLexicon.Size = New System.Drawing.Size(72, 16)
		Me.LBLexicon.TabIndex = 43
		Me.LBLexicon.Text = "Lexicon"
		'
		'cbSingleLine
		'
		Me.cbSingleLine.AutoSize = True
		Me.cbSingleLine.Location = New System.Drawing.Point(80, 190)
		Me.cbSingleLine.Name = "cbSingleLine"
		Me.cbSingleLine.Size = New System.Drawing.Size(102, 17)
		Me.cbSingleLine.TabIndex = 9
		Me.cbSingleLine.Text = "Single Line Only"
		Me.cbSingleLine.UseVisualStyleBackColor = True
		'
		'cbInkEnabled
		'
		Me.cbInkEnabled.AutoSize = True
		Me.cbInkEnabled.Location = New System.Drawing.Point(80, 213)
		Me.cbInkEnabled.Name = "cbInkEnabled"
		Me.cbInkEnabled.Size = New System.Drawing.Size(83, 17)
		Me.cbInkEnabled.TabIndex = 10
		Me.cbInkEnabled.Text = "Ink Enabled"
		Me.cbInkEnabled.UseVisualStyleBackColor = True
		'
		'CBTypeSize
		'
		Me.CBTypeSize.Items.AddRange(New Object() {"4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "16", "18", "20", "22", "24", "26", "28", "36", "48", "72", "96", "120"})
		Me.CBTypeSize.Location = New System.Drawing.Point(303, 236)
		Me.CBTypeSize.MaxDropDownItems = 25
		Me.CBTypeSize.Name = "CBTypeSize"
		Me.CBTypeSize.Size = New System.Drawing.Size(56, 21)
		Me.CBTypeSize.TabIndex = 12
		'
		'CBTypeface
		'
		Me.CBTypeface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBTypeface.Location = New System.Drawing.Point(80, 236)
		Me.CBTypeface.Name = "CBTypeface"
		Me.CBTypeface.Size = New System.Drawing.Size(184, 21)
		Me.CBTypeface.TabIndex = 11
		'
		'LBTypeColor
		'
		Me.LBTypeColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.LBTypeColor.Location = New System.Drawing.Point(80, 260)
		Me.LBTypeColor.Name = "LBTypeColor"
		Me.LBTypeColor.Size = New System.Drawing.Size(24, 24)
		Me.LBTypeColor.TabIndex = 13
		'
		'cbStrikeOut
		'
		Me.cbStrikeOut.AutoSize = True
		Me.cbStrikeOut.Location = New System.Drawing.Point(291, 263)
		Me.cbStrikeOut.Name = "cbStrikeOut"
		Me.cbStrikeOut.Size = New System.Drawing.Size(68, 17)
		Me.cbStrikeOut.TabIndex = 17
		Me.cbStrikeOut.Text = "Strikeout"
		Me.cbStrikeOut.UseVisualStyleBackColor = True
		'
		'cbUnderline
		'
		Me.cbUnderline.AutoSize = True
		Me.cbUnderline.Location = New System.Drawing.Point(221, 263)
		Me.cbUnderline.Name = "cbUnderline"
		Me.cbUnderline.Size = New System.Drawing.Size(71, 17)
		Me.cbUnderline.TabIndex = 16
		Me.cbUnderline.Text = "Underline"
		Me.cbUnderline.UseVisualStyleBackColor = True
		'
		'cbItalics
		'
		Me.cbItalics.AutoSize = True
		Me.cbItalics.Location = New System.Drawing.Point(168, 263)
		Me.cbItalics.Name = "cbItalics"
		Me.cbItalics.Size = New System.Drawing.Size(53, 17)
		Me.cbItalics.TabIndex = 15
		Me.cbItalics.Text = "Italics"
		Me.cbItalics.UseVisualStyleBackColor = True
		'
		'cbBold
		'
		Me.cbBold.AutoSize = True
		Me.cbBold.Location = New System.Drawing.Point(121, 263)
		Me.cbBold.Name = "cbBold"
		Me.cbBold.Size = New System.Drawing.Size(47, 17)
		Me.cbBold.TabIndex = 14
		Me.cbBold.Text = "Bold"
		Me.cbBold.UseVisualStyleBackColor = True
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(3, 239)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(72, 16)
		Me.Label6.TabIndex = 53
		Me.Label6.Text = "Typeface"
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(270, 239)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(30, 16)
		Me.Label8.TabIndex = 54
		Me.Label8.Text = "Size"
		'
		'Label9
		'
		Me.Label9.Location = New System.Drawing.Point(3, 264)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(72, 16)
		Me.Label9.TabIndex = 55
		Me.Label9.Text = "Color"
		'
		'MFInkEditProp
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(418, 509)
		Me.Name = "MFInkEditProp"
		Me.Field.ResumeLayout(False)
		Me.Field.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
End Class
