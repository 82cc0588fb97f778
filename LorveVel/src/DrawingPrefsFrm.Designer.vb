<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DrawingPrefsFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TPGeneral As System.Windows.Forms.TabPage
    Friend WithEvents TPCheckboxes As System.Windows.Forms.TabPage
    Friend WithEvents TPTextFields As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LBLineColor As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TBLineWidth As LorveVel.TextBoxNumeric
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LBFontColor As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CBItalic As System.Windows.Forms.CheckBox
    Friend WithEvents CBBold As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CBFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CBTypeface As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents LBCBLineColor As System.Windows.Forms.Label
    Friend WithEvents TBCBLineWidth As LorveVel.TextBoxNumeric
    Friend WithEvents LBCBFontColor As System.Windows.Forms.Label
    Friend WithEvents CBCBItalic As System.Windows.Forms.CheckBox
    Friend WithEvents CBCBBold As System.Windows.Forms.CheckBox
    Friend WithEvents CBCBFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents CBCBTypeface As System.Windows.Forms.ComboBox
    Friend WithEvents LBCTLineColor As System.Windows.Forms.Label
    Friend WithEvents TBCTLineWidth As LorveVel.TextBoxNumeric
    Friend WithEvents LBCTFontColor As System.Windows.Forms.Label
    Friend WithEvents CBCTItalic As System.Windows.Forms.CheckBox
    Friend WithEvents CBCTBold As System.Windows.Forms.CheckBox
    Friend WithEvents CBCTTypeface As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CBCBGeometry As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents CBCBStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents CBCTGeometry As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents CBCTStyle As System.Windows.Forms.ComboBox
    Friend WithEvents CBStyle As System.Windows.Forms.ComboBox
    Friend WithEvents BtnLoad As System.Windows.Forms.Button
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents Label24 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnOK = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TPGeneral = New System.Windows.Forms.TabPage
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.LBLineColor = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.LBFontColor = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.CBItalic = New System.Windows.Forms.CheckBox
        Me.CBBold = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.CBFontSize = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.CBTypeface = New System.Windows.Forms.ComboBox
        Me.TPCheckboxes = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.CBCBStyle = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.CBCBGeometry = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.LBCBLineColor = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.LBCBFontColor = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.CBCBItalic = New System.Windows.Forms.CheckBox
        Me.CBCBBold = New System.Windows.Forms.CheckBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.CBCBFontSize = New System.Windows.Forms.ComboBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.CBCBTypeface = New System.Windows.Forms.ComboBox
        Me.TPTextFields = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.CBCTGeometry = New System.Windows.Forms.ComboBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.CBCTStyle = New System.Windows.Forms.ComboBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.LBCTLineColor = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.LBCTFontColor = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.CBCTItalic = New System.Windows.Forms.CheckBox
        Me.CBCTBold = New System.Windows.Forms.CheckBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.CBCTTypeface = New System.Windows.Forms.ComboBox
        Me.CBStyle = New System.Windows.Forms.ComboBox
        Me.BtnLoad = New System.Windows.Forms.Button
        Me.BtnSave = New System.Windows.Forms.Button
        Me.BtnDelete = New System.Windows.Forms.Button
        Me.Label24 = New System.Windows.Forms.Label
        Me.TBLineWidth = New LorveVel.TextBoxNumeric
        Me.TBCBLineWidth = New LorveVel.TextBoxNumeric
        Me.TBCTLineWidth = New LorveVel.TextBoxNumeric
        Me.TabControl1.SuspendLayout()
        Me.TPGeneral.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TPCheckboxes.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TPTextFields.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(272, 416)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(64, 32)
        Me.BtnCancel.TabIndex = 3
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(200, 416)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(64, 32)
        Me.BtnOK.TabIndex = 2
        Me.BtnOK.Text = "OK"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TPGeneral)
        Me.TabControl1.Controls.Add(Me.TPCheckboxes)
        Me.TabControl1.Controls.Add(Me.TPTextFields)
        Me.TabControl1.Location = New System.Drawing.Point(8, 56)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(328, 352)
        Me.TabControl1.TabIndex = 2
        '
        'TPGeneral
        '
        Me.TPGeneral.Controls.Add(Me.GroupBox2)
        Me.TPGeneral.Controls.Add(Me.GroupBox1)
        Me.TPGeneral.Location = New System.Drawing.Point(4, 22)
        Me.TPGeneral.Name = "TPGeneral"
        Me.TPGeneral.Size = New System.Drawing.Size(320, 326)
        Me.TPGeneral.TabIndex = 0
        Me.TPGeneral.Text = "General"
        Me.TPGeneral.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.LBLineColor)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.TBLineWidth)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 161)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(314, 88)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Lines"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(44, 16)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Color"
        '
        'LBLineColor
        '
        Me.LBLineColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBLineColor.Location = New System.Drawing.Point(88, 56)
        Me.LBLineColor.Name = "LBLineColor"
        Me.LBLineColor.Size = New System.Drawing.Size(24, 24)
        Me.LBLineColor.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(152, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(44, 16)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "points"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 16)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Width"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.LBFontColor)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.CBItalic)
        Me.GroupBox1.Controls.Add(Me.CBBold)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.CBFontSize)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.CBTypeface)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(314, 152)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Labels"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 16)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Color"
        '
        'LBFontColor
        '
        Me.LBFontColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBFontColor.Location = New System.Drawing.Point(88, 120)
        Me.LBFontColor.Name = "LBFontColor"
        Me.LBFontColor.Size = New System.Drawing.Size(24, 24)
        Me.LBFontColor.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 16)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Style"
        '
        'CBItalic
        '
        Me.CBItalic.Location = New System.Drawing.Point(152, 56)
        Me.CBItalic.Name = "CBItalic"
        Me.CBItalic.Size = New System.Drawing.Size(48, 16)
        Me.CBItalic.TabIndex = 2
        Me.CBItalic.Text = "Italic"
        '
        'CBBold
        '
        Me.CBBold.Location = New System.Drawing.Point(88, 56)
        Me.CBBold.Name = "CBBold"
        Me.CBBold.Size = New System.Drawing.Size(48, 16)
        Me.CBBold.TabIndex = 1
        Me.CBBold.Text = "Bold"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Size"
        '
        'CBFontSize
        '
        Me.CBFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBFontSize.Items.AddRange(New Object() {"8", "9", "10", "11", "12", "13", "14", "16", "18", "20", "22", "24", "26", "28", "36", "48", "72", "96", "120"})
        Me.CBFontSize.Location = New System.Drawing.Point(88, 88)
        Me.CBFontSize.Name = "CBFontSize"
        Me.CBFontSize.Size = New System.Drawing.Size(56, 21)
        Me.CBFontSize.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Typeface"
        '
        'CBTypeface
        '
        Me.CBTypeface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBTypeface.Location = New System.Drawing.Point(88, 24)
        Me.CBTypeface.Name = "CBTypeface"
        Me.CBTypeface.Size = New System.Drawing.Size(176, 21)
        Me.CBTypeface.TabIndex = 0
        '
        'TPCheckboxes
        '
        Me.TPCheckboxes.Controls.Add(Me.GroupBox3)
        Me.TPCheckboxes.Controls.Add(Me.GroupBox4)
        Me.TPCheckboxes.Location = New System.Drawing.Point(4, 22)
        Me.TPCheckboxes.Name = "TPCheckboxes"
        Me.TPCheckboxes.Size = New System.Drawing.Size(320, 326)
        Me.TPCheckboxes.TabIndex = 1
        Me.TPCheckboxes.Text = "Checkboxes"
        Me.TPCheckboxes.UseVisualStyleBackColor = True
        Me.TPCheckboxes.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.CBCBStyle)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.CBCBGeometry)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.LBCBLineColor)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.TBCBLineWidth)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 161)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(314, 152)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Boxes"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(16, 56)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(60, 16)
        Me.Label13.TabIndex = 25
        Me.Label13.Text = "Style"
        '
        'CBCBStyle
        '
        Me.CBCBStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBCBStyle.Items.AddRange(New Object() {"Rectangles", "Circles", "Underlines", "Brackets", "Rounded Rectangles", "Triangles", "Pentagons", "Hexagons", "Octagons", "Stars"})
        Me.CBCBStyle.Location = New System.Drawing.Point(88, 56)
        Me.CBCBStyle.Name = "CBCBStyle"
        Me.CBCBStyle.Size = New System.Drawing.Size(176, 21)
        Me.CBCBStyle.TabIndex = 24
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(16, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 16)
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "Geometry"
        '
        'CBCBGeometry
        '
        Me.CBCBGeometry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBCBGeometry.Location = New System.Drawing.Point(88, 24)
        Me.CBCBGeometry.Name = "CBCBGeometry"
        Me.CBCBGeometry.Size = New System.Drawing.Size(176, 21)
        Me.CBCBGeometry.TabIndex = 22
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 120)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(44, 16)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Color"
        '
        'LBCBLineColor
        '
        Me.LBCBLineColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBCBLineColor.Location = New System.Drawing.Point(88, 120)
        Me.LBCBLineColor.Name = "LBCBLineColor"
        Me.LBCBLineColor.Size = New System.Drawing.Size(24, 24)
        Me.LBCBLineColor.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(152, 88)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(44, 16)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "points"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 16)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "Line Width"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.LBCBFontColor)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.CBCBItalic)
        Me.GroupBox4.Controls.Add(Me.CBCBBold)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.CBCBFontSize)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.CBCBTypeface)
        Me.GroupBox4.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(314, 152)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Labels"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(12, 120)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(44, 16)
        Me.Label12.TabIndex = 17
        Me.Label12.Text = "Color"
        '
        'LBCBFontColor
        '
        Me.LBCBFontColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBCBFontColor.Location = New System.Drawing.Point(88, 120)
        Me.LBCBFontColor.Name = "LBCBFontColor"
        Me.LBCBFontColor.Size = New System.Drawing.Size(24, 24)
        Me.LBCBFontColor.TabIndex = 3
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(12, 56)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(52, 16)
        Me.Label14.TabIndex = 15
        Me.Label14.Text = "Style"
        '
        'CBCBItalic
        '
        Me.CBCBItalic.Location = New System.Drawing.Point(152, 56)
        Me.CBCBItalic.Name = "CBCBItalic"
        Me.CBCBItalic.Size = New System.Drawing.Size(48, 16)
        Me.CBCBItalic.TabIndex = 2
        Me.CBCBItalic.Text = "Italic"
        '
        'CBCBBold
        '
        Me.CBCBBold.Location = New System.Drawing.Point(88, 56)
        Me.CBCBBold.Name = "CBCBBold"
        Me.CBCBBold.Size = New System.Drawing.Size(48, 16)
        Me.CBCBBold.TabIndex = 1
        Me.CBCBBold.Text = "Bold"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(12, 88)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(52, 16)
        Me.Label15.TabIndex = 12
        Me.Label15.Text = "Size"
        '
        'CBCBFontSize
        '
        Me.CBCBFontSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBCBFontSize.Items.AddRange(New Object() {"8", "9", "10", "11", "12", "13", "14", "16", "18", "20", "22", "24", "26", "28", "36", "48", "72", "96", "120"})
        Me.CBCBFontSize.Location = New System.Drawing.Point(88, 88)
        Me.CBCBFontSize.Name = "CBCBFontSize"
        Me.CBCBFontSize.Size = New System.Drawing.Size(56, 21)
        Me.CBCBFontSize.TabIndex = 2
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(12, 24)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(60, 16)
        Me.Label16.TabIndex = 10
        Me.Label16.Text = "Typeface"
        '
        'CBCBTypeface
        '
        Me.CBCBTypeface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBCBTypeface.Location = New System.Drawing.Point(88, 24)
        Me.CBCBTypeface.Name = "CBCBTypeface"
        Me.CBCBTypeface.Size = New System.Drawing.Size(176, 21)
        Me.CBCBTypeface.TabIndex = 0
        '
        'TPTextFields
        '
        Me.TPTextFields.Controls.Add(Me.GroupBox5)
        Me.TPTextFields.Controls.Add(Me.GroupBox6)
        Me.TPTextFields.Location = New System.Drawing.Point(4, 22)
        Me.TPTextFields.Name = "TPTextFields"
        Me.TPTextFields.Size = New System.Drawing.Size(320, 326)
        Me.TPTextFields.TabIndex = 2
        Me.TPTextFields.Text = "Text Fields"
        Me.TPTextFields.UseVisualStyleBackColor = True
        Me.TPTextFields.Visible = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label18)
        Me.GroupBox5.Controls.Add(Me.CBCTGeometry)
        Me.GroupBox5.Controls.Add(Me.Label22)
        Me.GroupBox5.Controls.Add(Me.CBCTStyle)
        Me.GroupBox5.Controls.Add(Me.Label17)
        Me.GroupBox5.Controls.Add(Me.LBCTLineColor)
        Me.GroupBox5.Controls.Add(Me.Label19)
        Me.GroupBox5.Controls.Add(Me.Label20)
        Me.GroupBox5.Controls.Add(Me.TBCTLineWidth)
        Me.GroupBox5.Location = New System.Drawing.Point(3, 161)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(314, 152)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Boxes/Lines"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(16, 56)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(60, 16)
        Me.Label18.TabIndex = 29
        Me.Label18.Text = "Style"
        '
        'CBCTGeometry
        '
        Me.CBCTGeometry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBCTGeometry.Location = New System.Drawing.Point(88, 24)
        Me.CBCTGeometry.Name = "CBCTGeometry"
        Me.CBCTGeometry.Size = New System.Drawing.Size(176, 21)
        Me.CBCTGeometry.TabIndex = 28
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(16, 24)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(60, 16)
        Me.Label22.TabIndex = 27
        Me.Label22.Text = "Geometry"
        '
        'CBCTStyle
        '
        Me.CBCTStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBCTStyle.Items.AddRange(New Object() {"Boxes", "Rounded Boxes", "Comb, lower", "Comb, upper and lower", "Ellipses"})
        Me.CBCTStyle.Location = New System.Drawing.Point(88, 56)
        Me.CBCTStyle.Name = "CBCTStyle"
        Me.CBCTStyle.Size = New System.Drawing.Size(176, 21)
        Me.CBCTStyle.TabIndex = 26
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(16, 120)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(44, 16)
        Me.Label17.TabIndex = 21
        Me.Label17.Text = "Color"
        '
        'LBCTLineColor
        '
        Me.LBCTLineColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBCTLineColor.Location = New System.Drawing.Point(88, 120)
        Me.LBCTLineColor.Name = "LBCTLineColor"
        Me.LBCTLineColor.Size = New System.Drawing.Size(24, 24)
        Me.LBCTLineColor.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(152, 88)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(44, 16)
        Me.Label19.TabIndex = 19
        Me.Label19.Text = "points"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(16, 88)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(64, 16)
        Me.Label20.TabIndex = 18
        Me.Label20.Text = "Line Width"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label21)
        Me.GroupBox6.Controls.Add(Me.LBCTFontColor)
        Me.GroupBox6.Controls.Add(Me.Label23)
        Me.GroupBox6.Controls.Add(Me.CBCTItalic)
        Me.GroupBox6.Controls.Add(Me.CBCTBold)
        Me.GroupBox6.Controls.Add(Me.Label25)
        Me.GroupBox6.Controls.Add(Me.CBCTTypeface)
        Me.GroupBox6.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(314, 152)
        Me.GroupBox6.TabIndex = 4
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Template Characters"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(12, 120)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(44, 16)
        Me.Label21.TabIndex = 17
        Me.Label21.Text = "Color"
        '
        'LBCTFontColor
        '
        Me.LBCTFontColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBCTFontColor.Location = New System.Drawing.Point(88, 120)
        Me.LBCTFontColor.Name = "LBCTFontColor"
        Me.LBCTFontColor.Size = New System.Drawing.Size(24, 24)
        Me.LBCTFontColor.TabIndex = 2
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(12, 56)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(52, 16)
        Me.Label23.TabIndex = 15
        Me.Label23.Text = "Style"
        '
        'CBCTItalic
        '
        Me.CBCTItalic.Location = New System.Drawing.Point(152, 56)
        Me.CBCTItalic.Name = "CBCTItalic"
        Me.CBCTItalic.Size = New System.Drawing.Size(48, 16)
        Me.CBCTItalic.TabIndex = 2
        Me.CBCTItalic.Text = "Italic"
        '
        'CBCTBold
        '
        Me.CBCTBold.Location = New System.Drawing.Point(88, 56)
        Me.CBCTBold.Name = "CBCTBold"
        Me.CBCTBold.Size = New System.Drawing.Size(48, 16)
        Me.CBCTBold.TabIndex = 1
        Me.CBCTBold.Text = "Bold"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(12, 24)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(60, 16)
        Me.Label25.TabIndex = 10
        Me.Label25.Text = "Typeface"
        '
        'CBCTTypeface
        '
        Me.CBCTTypeface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBCTTypeface.Location = New System.Drawing.Point(88, 24)
        Me.CBCTTypeface.Name = "CBCTTypeface"
        Me.CBCTTypeface.Size = New System.Drawing.Size(176, 21)
        Me.CBCTTypeface.TabIndex = 0
        '
        'CBStyle
        '
        Me.CBStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBStyle.Location = New System.Drawing.Point(8, 24)
        Me.CBStyle.Name = "CBStyle"
        Me.CBStyle.Size = New System.Drawing.Size(160, 21)
        Me.CBStyle.TabIndex = 4
        '
        'BtnLoad
        '
        Me.BtnLoad.Location = New System.Drawing.Point(176, 24)
        Me.BtnLoad.Name = "BtnLoad"
        Me.BtnLoad.Size = New System.Drawing.Size(48, 24)
        Me.BtnLoad.TabIndex = 5
        Me.BtnLoad.Text = "&Load"
        '
        'BtnSave
        '
        Me.BtnSave.Location = New System.Drawing.Point(232, 24)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(48, 24)
        Me.BtnSave.TabIndex = 6
        Me.BtnSave.Text = "&Save"
        '
        'BtnDelete
        '
        Me.BtnDelete.Location = New System.Drawing.Point(288, 24)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(48, 24)
        Me.BtnDelete.TabIndex = 7
        Me.BtnDelete.Text = "&Delete"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(8, 8)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(60, 16)
        Me.Label24.TabIndex = 11
        Me.Label24.Text = "Style"
        '
        'TBLineWidth
        '
        Me.TBLineWidth.Location = New System.Drawing.Point(88, 24)
        Me.TBLineWidth.Name = "TBLineWidth"
        Me.TBLineWidth.Size = New System.Drawing.Size(56, 20)
        Me.TBLineWidth.TabIndex = 0
        '
        'TBCBLineWidth
        '
        Me.TBCBLineWidth.Location = New System.Drawing.Point(88, 88)
        Me.TBCBLineWidth.Name = "TBCBLineWidth"
        Me.TBCBLineWidth.Size = New System.Drawing.Size(56, 20)
        Me.TBCBLineWidth.TabIndex = 0
        '
        'TBCTLineWidth
        '
        Me.TBCTLineWidth.Location = New System.Drawing.Point(88, 88)
        Me.TBCTLineWidth.Name = "TBCTLineWidth"
        Me.TBCTLineWidth.Size = New System.Drawing.Size(56, 20)
        Me.TBCTLineWidth.TabIndex = 0
        '
        'DrawingPrefsFrm
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(346, 456)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.BtnDelete)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.BtnLoad)
        Me.Controls.Add(Me.CBStyle)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DrawingPrefsFrm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Drawing Preferences"
        Me.TabControl1.ResumeLayout(False)
        Me.TPGeneral.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.TPCheckboxes.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.TPTextFields.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
