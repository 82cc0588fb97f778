<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MFPicklistProp
    Inherits MFFormControlProp

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MFPicklistProp))
        Me.DGValueTuples = New LorveVel.UCSingleSelectDataGrid()
        Me.LBValueTuples = New System.Windows.Forms.Label()
        Me.CBKeepAlive = New System.Windows.Forms.CheckBox()
        Me.TBTTL = New LorveVel.TextBoxNumeric()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PNHider = New System.Windows.Forms.Panel()
        Me.btnStaticDown = New System.Windows.Forms.Button()
        Me.btnStaticUp = New System.Windows.Forms.Button()
        Me.cbStrikeOut = New System.Windows.Forms.CheckBox()
        Me.cbUnderline = New System.Windows.Forms.CheckBox()
        Me.cbItalics = New System.Windows.Forms.CheckBox()
        Me.cbBold = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CBTypeSize = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CBTypeface = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LBTypeColor = New System.Windows.Forms.Label()
        Me.Field.SuspendLayout()
        CType(Me.DGValueTuples, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Field
        '
        Me.Field.Controls.Add(Me.Label5)
        Me.Field.Controls.Add(Me.LBTypeColor)
        Me.Field.Controls.Add(Me.cbStrikeOut)
        Me.Field.Controls.Add(Me.cbUnderline)
        Me.Field.Controls.Add(Me.cbItalics)
        Me.Field.Controls.Add(Me.cbBold)
        Me.Field.Controls.Add(Me.Label3)
        Me.Field.Controls.Add(Me.CBTypeSize)
        Me.Field.Controls.Add(Me.Label4)
        Me.Field.Controls.Add(Me.CBTypeface)
        Me.Field.Controls.Add(Me.PNHider)
        Me.Field.Controls.Add(Me.Label2)
        Me.Field.Controls.Add(Me.Label1)
        Me.Field.Controls.Add(Me.TBTTL)
        Me.Field.Controls.Add(Me.CBKeepAlive)
        Me.Field.Controls.Add(Me.LBValueTuples)
        Me.Field.Controls.Add(Me.DGValueTuples)
        Me.Field.Controls.Add(Me.btnStaticUp)
        Me.Field.Controls.Add(Me.btnStaticDown)
        Me.Field.Controls.SetChildIndex(Me.btnStaticDown, 0)
        Me.Field.Controls.SetChildIndex(Me.btnStaticUp, 0)
        Me.Field.Controls.SetChildIndex(Me.DGValueTuples, 0)
        Me.Field.Controls.SetChildIndex(Me.LBValueTuples, 0)
        Me.Field.Controls.SetChildIndex(Me.CBKeepAlive, 0)
        Me.Field.Controls.SetChildIndex(Me.TBTTL, 0)
        Me.Field.Controls.SetChildIndex(Me.Label1, 0)
        Me.Field.Controls.SetChildIndex(Me.Label2, 0)
        Me.Field.Controls.SetChildIndex(Me.PNHider, 0)
        Me.Field.Controls.SetChildIndex(Me.CBTypeface, 0)
        Me.Field.Controls.SetChildIndex(Me.Label4, 0)
        Me.Field.Controls.SetChildIndex(Me.CBTypeSize, 0)
        Me.Field.Controls.SetChildIndex(Me.Label3, 0)
        Me.Field.Controls.SetChildIndex(Me.cbBold, 0)
        Me.Field.Controls.SetChildIndex(Me.cbItalics, 0)
        Me.Field.Controls.SetChildIndex(Me.cbUnderline, 0)
        Me.Field.Controls.SetChildIndex(Me.cbStrikeOut, 0)
        Me.Field.Controls.SetChildIndex(Me.LBTypeColor, 0)
        Me.Field.Controls.SetChildIndex(Me.Label5, 0)
        '
        'DGValueTuples
        '
        Me.DGValueTuples.CaptionVisible = False
        Me.DGValueTuples.DataMember = ""
        Me.DGValueTuples.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGValueTuples.Location = New System.Drawing.Point(80, 267)
        Me.DGValueTuples.Name = "DGValueTuples"
        Me.DGValueTuples.Size = New System.Drawing.Size(296, 160)
        Me.DGValueTuples.TabIndex = 18
        Me.DGValueTuples.Visible = False
        '
        'LBValueTuples
        '
        Me.LBValueTuples.Location = New System.Drawing.Point(8, 267)
        Me.LBValueTuples.Name = "LBValueTuples"
        Me.LBValueTuples.Size = New System.Drawing.Size(72, 32)
        Me.LBValueTuples.TabIndex = 43
        Me.LBValueTuples.Text = "Static values"
        Me.LBValueTuples.Visible = False
        '
        'CBKeepAlive
        '
        Me.CBKeepAlive.Location = New System.Drawing.Point(80, 136)
        Me.CBKeepAlive.Name = "CBKeepAlive"
        Me.CBKeepAlive.Size = New System.Drawing.Size(80, 24)
        Me.CBKeepAlive.TabIndex = 6
        Me.CBKeepAlive.Text = "Keep Alive"
        '
        'TBTTL
        '
        Me.TBTTL.Location = New System.Drawing.Point(256, 136)
        Me.TBTTL.Name = "TBTTL"
        Me.TBTTL.Size = New System.Drawing.Size(64, 20)
        Me.TBTTL.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(184, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 24)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Time to Live"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(328, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "seconds"
        '
        'PNHider
        '
        Me.PNHider.Location = New System.Drawing.Point(11, 267)
        Me.PNHider.Name = "PNHider"
        Me.PNHider.Size = New System.Drawing.Size(368, 160)
        Me.PNHider.TabIndex = 17
        '
        'btnStaticDown
        '
        Me.btnStaticDown.Image = CType(resources.GetObject("btnStaticDown.Image"), System.Drawing.Image)
        Me.btnStaticDown.Location = New System.Drawing.Point(40, 347)
        Me.btnStaticDown.Name = "btnStaticDown"
        Me.btnStaticDown.Size = New System.Drawing.Size(32, 32)
        Me.btnStaticDown.TabIndex = 51
        '
        'btnStaticUp
        '
        Me.btnStaticUp.Image = CType(resources.GetObject("btnStaticUp.Image"), System.Drawing.Image)
        Me.btnStaticUp.Location = New System.Drawing.Point(40, 307)
        Me.btnStaticUp.Name = "btnStaticUp"
        Me.btnStaticUp.Size = New System.Drawing.Size(32, 32)
        Me.btnStaticUp.TabIndex = 50
        '
        'cbStrikeOut
        '
        Me.cbStrikeOut.AutoSize = True
        Me.cbStrikeOut.Location = New System.Drawing.Point(310, 224)
        Me.cbStrikeOut.Name = "cbStrikeOut"
        Me.cbStrikeOut.Size = New System.Drawing.Size(68, 17)
        Me.cbStrikeOut.TabIndex = 16
        Me.cbStrikeOut.Text = "Strikeout"
        Me.cbStrikeOut.UseVisualStyleBackColor = True
        '
        'cbUnderline
        '
        Me.cbUnderline.AutoSize = True
        Me.cbUnderline.Location = New System.Drawing.Point(240, 224)
        Me.cbUnderline.Name = "cbUnderline"
        Me.cbUnderline.Size = New System.Drawing.Size(71, 17)
        Me.cbUnderline.TabIndex = 15
        Me.cbUnderline.Text = "Underline"
        Me.cbUnderline.UseVisualStyleBackColor = True
        '
        'cbItalics
        '
        Me.cbItalics.AutoSize = True
        Me.cbItalics.Location = New System.Drawing.Point(187, 224)
        Me.cbItalics.Name = "cbItalics"
        Me.cbItalics.Size = New System.Drawing.Size(53, 17)
        Me.cbItalics.TabIndex = 14
        Me.cbItalics.Text = "Italics"
        Me.cbItalics.UseVisualStyleBackColor = True
        '
        'cbBold
        '
        Me.cbBold.AutoSize = True
        Me.cbBold.Location = New System.Drawing.Point(140, 224)
        Me.cbBold.Name = "cbBold"
        Me.cbBold.Size = New System.Drawing.Size(47, 17)
        Me.cbBold.TabIndex = 13
        Me.cbBold.Text = "Bold"
        Me.cbBold.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(270, 190)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(27, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Size"
        '
        'CBTypeSize
        '
        Me.CBTypeSize.Items.AddRange(New Object() {"4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "16", "18", "20", "22", "24", "26", "28", "36", "48", "72", "96", "120"})
        Me.CBTypeSize.Location = New System.Drawing.Point(303, 190)
        Me.CBTypeSize.MaxDropDownItems = 25
        Me.CBTypeSize.Name = "CBTypeSize"
        Me.CBTypeSize.Size = New System.Drawing.Size(56, 21)
        Me.CBTypeSize.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 190)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 16)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "Typeface"
        '
        'CBTypeface
        '
        Me.CBTypeface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBTypeface.Location = New System.Drawing.Point(80, 190)
        Me.CBTypeface.Name = "CBTypeface"
        Me.CBTypeface.Size = New System.Drawing.Size(184, 21)
        Me.CBTypeface.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 224)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(31, 13)
        Me.Label5.TabIndex = 61
        Me.Label5.Text = "Color"
        '
        'LBTypeColor
        '
        Me.LBTypeColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBTypeColor.Location = New System.Drawing.Point(80, 217)
        Me.LBTypeColor.Name = "LBTypeColor"
        Me.LBTypeColor.Size = New System.Drawing.Size(24, 24)
        Me.LBTypeColor.TabIndex = 12
        '
        'MFPicklistProp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 509)
        Me.Name = "MFPicklistProp"
        Me.Field.ResumeLayout(False)
        Me.Field.PerformLayout()
        CType(Me.DGValueTuples, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cbStrikeOut As System.Windows.Forms.CheckBox
    Friend WithEvents cbUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents cbItalics As System.Windows.Forms.CheckBox
    Friend WithEvents cbBold As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CBTypeSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CBTypeface As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LBTypeColor As System.Windows.Forms.Label
    Friend WithEvents DGValueTuples As LorveVel.UCSingleSelectDataGrid
    Friend WithEvents LBValueTuples As System.Windows.Forms.Label
    Friend WithEvents CBKeepAlive As System.Windows.Forms.CheckBox
    Friend WithEvents TBTTL As LorveVel.TextBoxNumeric
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PNHider As System.Windows.Forms.Panel
    Friend WithEvents btnStaticDown As System.Windows.Forms.Button
    Friend WithEvents btnStaticUp As System.Windows.Forms.Button
End Class
