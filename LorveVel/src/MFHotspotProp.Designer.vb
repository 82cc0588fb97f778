Imports TalroVel.ElroVel.Designer.Utilities

Partial Class MFHotspotProp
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

	Friend WithEvents CBType As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents CBCalibration As System.Windows.Forms.CheckBox
	Friend WithEvents CBExtension As System.Windows.Forms.ComboBox
    Friend WithEvents LBExtension As System.Windows.Forms.Label
    Friend WithEvents BNAddExtension As System.Windows.Forms.Button
	Friend WithEvents LBPageNum As System.Windows.Forms.Label
	Friend WithEvents CBPageNum As System.Windows.Forms.ComboBox
	Friend WithEvents CBAudioAnnotation As System.Windows.Forms.ComboBox
	Friend WithEvents LBAudioAnnotation As System.Windows.Forms.Label
	Friend WithEvents TBPenWidth As TextBoxNumeric
	Friend WithEvents TBPenTransparency As TextBoxNumeric
	Friend WithEvents LBPenColor As System.Windows.Forms.Label
	Friend WithEvents LabelPenColor As System.Windows.Forms.Label
	Friend WithEvents LabelPenWidth As System.Windows.Forms.Label
	Friend WithEvents LabelPenTransparency As System.Windows.Forms.Label
	Friend WithEvents LabelPenWidthUnits As System.Windows.Forms.Label
    Friend WithEvents lblSection As System.Windows.Forms.Label
    Friend WithEvents CBSection As System.Windows.Forms.ComboBox

    Private Sub InitializeComponent()
        Me.CBType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CBCalibration = New System.Windows.Forms.CheckBox()
        Me.CBExtension = New System.Windows.Forms.ComboBox()
        Me.LBExtension = New System.Windows.Forms.Label()
        Me.BNAddExtension = New System.Windows.Forms.Button()
        Me.LBPageNum = New System.Windows.Forms.Label()
        Me.CBPageNum = New System.Windows.Forms.ComboBox()
        Me.CBAudioAnnotation = New System.Windows.Forms.ComboBox()
        Me.LBAudioAnnotation = New System.Windows.Forms.Label()
        Me.LabelPenColor = New System.Windows.Forms.Label()
        Me.LBPenColor = New System.Windows.Forms.Label()
        Me.LabelPenWidthUnits = New System.Windows.Forms.Label()
        Me.LabelPenWidth = New System.Windows.Forms.Label()
        Me.TBPenWidth = New TextBoxNumeric()
        Me.LabelPenTransparency = New System.Windows.Forms.Label()
        Me.TBPenTransparency = New TextBoxNumeric()
        Me.CBSection = New System.Windows.Forms.ComboBox()
        Me.lblSection = New System.Windows.Forms.Label()
        Me.Field.SuspendLayout()
        Me.SuspendLayout()
        '
        'Field
        '
        Me.Field.Controls.Add(Me.lblSection)
        Me.Field.Controls.Add(Me.CBSection)
        Me.Field.Controls.Add(Me.LabelPenTransparency)
        Me.Field.Controls.Add(Me.TBPenTransparency)
        Me.Field.Controls.Add(Me.LabelPenColor)
        Me.Field.Controls.Add(Me.LBPenColor)
        Me.Field.Controls.Add(Me.LabelPenWidthUnits)
        Me.Field.Controls.Add(Me.LabelPenWidth)
        Me.Field.Controls.Add(Me.TBPenWidth)
        Me.Field.Controls.Add(Me.LBAudioAnnotation)
        Me.Field.Controls.Add(Me.CBAudioAnnotation)
        Me.Field.Controls.Add(Me.CBPageNum)
        Me.Field.Controls.Add(Me.LBPageNum)
        Me.Field.Controls.Add(Me.BNAddExtension)
        Me.Field.Controls.Add(Me.LBExtension)
        Me.Field.Controls.Add(Me.CBExtension)
        Me.Field.Controls.Add(Me.CBCalibration)
        Me.Field.Controls.Add(Me.Label1)
        Me.Field.Controls.Add(Me.CBType)
        Me.Field.Controls.SetChildIndex(Me.CBType, 0)
        Me.Field.Controls.SetChildIndex(Me.Label1, 0)
        Me.Field.Controls.SetChildIndex(Me.CBCalibration, 0)
        Me.Field.Controls.SetChildIndex(Me.CBExtension, 0)
        Me.Field.Controls.SetChildIndex(Me.LBExtension, 0)
        Me.Field.Controls.SetChildIndex(Me.BNAddExtension, 0)
        Me.Field.Controls.SetChildIndex(Me.LBPageNum, 0)
        Me.Field.Controls.SetChildIndex(Me.CBPageNum, 0)
        Me.Field.Controls.SetChildIndex(Me.CBAudioAnnotation, 0)
        Me.Field.Controls.SetChildIndex(Me.LBAudioAnnotation, 0)
        Me.Field.Controls.SetChildIndex(Me.TBPenWidth, 0)
        Me.Field.Controls.SetChildIndex(Me.LabelPenWidth, 0)
        Me.Field.Controls.SetChildIndex(Me.LabelPenWidthUnits, 0)
        Me.Field.Controls.SetChildIndex(Me.LBPenColor, 0)
        Me.Field.Controls.SetChildIndex(Me.LabelPenColor, 0)
        Me.Field.Controls.SetChildIndex(Me.TBPenTransparency, 0)
        Me.Field.Controls.SetChildIndex(Me.LabelPenTransparency, 0)
        Me.Field.Controls.SetChildIndex(Me.CBSection, 0)
        Me.Field.Controls.SetChildIndex(Me.lblSection, 0)
        '
        'CBType
        '
        Me.CBType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBType.Location = New System.Drawing.Point(80, 144)
        Me.CBType.MaxDropDownItems = 13
        Me.CBType.Name = "CBType"
        Me.CBType.Size = New System.Drawing.Size(200, 21)
        Me.CBType.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 144)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "Type"
        '
        'CBCalibration
        '
        Me.CBCalibration.Location = New System.Drawing.Point(288, 144)
        Me.CBCalibration.Name = "CBCalibration"
        Me.CBCalibration.Size = New System.Drawing.Size(80, 24)
        Me.CBCalibration.TabIndex = 8
        Me.CBCalibration.Text = "Calibration"
        Me.CBCalibration.Visible = False
        '
        'CBExtension
        '
        Me.CBExtension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBExtension.Items.AddRange(New Object() {"Form ID", "Page", "Form ID/Page", "Save", "Finish", "Continue", "Extension", "IR Send", "Audio Annotation Record", "Audio Annotation Stop", "Audio Annotation Play"})
        Me.CBExtension.Location = New System.Drawing.Point(80, 176)
        Me.CBExtension.MaxDropDownItems = 20
        Me.CBExtension.Name = "CBExtension"
        Me.CBExtension.Size = New System.Drawing.Size(192, 21)
        Me.CBExtension.TabIndex = 42
        Me.CBExtension.Visible = False
        '
        'LBExtension
        '
        Me.LBExtension.Location = New System.Drawing.Point(8, 176)
        Me.LBExtension.Name = "LBExtension"
        Me.LBExtension.Size = New System.Drawing.Size(72, 16)
        Me.LBExtension.TabIndex = 43
        Me.LBExtension.Text = "Extension"
        Me.LBExtension.Visible = False
        '
        'BNAddExtension
        '
        Me.BNAddExtension.Location = New System.Drawing.Point(288, 176)
        Me.BNAddExtension.Name = "BNAddExtension"
        Me.BNAddExtension.Size = New System.Drawing.Size(24, 24)
        Me.BNAddExtension.TabIndex = 9
        Me.BNAddExtension.Text = "..."
        Me.BNAddExtension.Visible = False
        '
        'LBPageNum
        '
        Me.LBPageNum.Location = New System.Drawing.Point(8, 176)
        Me.LBPageNum.Name = "LBPageNum"
        Me.LBPageNum.Size = New System.Drawing.Size(40, 16)
        Me.LBPageNum.TabIndex = 46
        Me.LBPageNum.Text = "Page"
        Me.LBPageNum.Visible = False
        '
        'CBPageNum
        '
        Me.CBPageNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBPageNum.Location = New System.Drawing.Point(80, 176)
        Me.CBPageNum.MaxDropDownItems = 20
        Me.CBPageNum.Name = "CBPageNum"
        Me.CBPageNum.Size = New System.Drawing.Size(56, 21)
        Me.CBPageNum.TabIndex = 47
        Me.CBPageNum.Visible = False
        '
        'CBAudioAnnotation
        '
        Me.CBAudioAnnotation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBAudioAnnotation.Items.AddRange(New Object() {"Form ID", "Page", "Form ID/Page", "Save", "Finish", "Continue", "Extension", "IR Send", "Audio Annotation Record", "Audio Annotation Stop", "Audio Annotation Play"})
        Me.CBAudioAnnotation.Location = New System.Drawing.Point(78, 176)
        Me.CBAudioAnnotation.MaxDropDownItems = 20
        Me.CBAudioAnnotation.Name = "CBAudioAnnotation"
        Me.CBAudioAnnotation.Size = New System.Drawing.Size(200, 21)
        Me.CBAudioAnnotation.TabIndex = 8
        Me.CBAudioAnnotation.Visible = False
        '
        'LBAudioAnnotation
        '
        Me.LBAudioAnnotation.Location = New System.Drawing.Point(8, 176)
        Me.LBAudioAnnotation.Name = "LBAudioAnnotation"
        Me.LBAudioAnnotation.Size = New System.Drawing.Size(64, 16)
        Me.LBAudioAnnotation.TabIndex = 49
        Me.LBAudioAnnotation.Text = "Aud. Ann."
        Me.LBAudioAnnotation.Visible = False
        '
        'LabelPenColor
        '
        Me.LabelPenColor.Location = New System.Drawing.Point(8, 208)
        Me.LabelPenColor.Name = "LabelPenColor"
        Me.LabelPenColor.Size = New System.Drawing.Size(64, 16)
        Me.LabelPenColor.TabIndex = 54
        Me.LabelPenColor.Text = "Pen Color"
        '
        'LBPenColor
        '
        Me.LBPenColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBPenColor.Location = New System.Drawing.Point(80, 208)
        Me.LBPenColor.Name = "LBPenColor"
        Me.LBPenColor.Size = New System.Drawing.Size(24, 24)
        Me.LBPenColor.TabIndex = 10
        '
        'LabelPenWidthUnits
        '
        Me.LabelPenWidthUnits.Location = New System.Drawing.Point(304, 208)
        Me.LabelPenWidthUnits.Name = "LabelPenWidthUnits"
        Me.LabelPenWidthUnits.Size = New System.Drawing.Size(44, 16)
        Me.LabelPenWidthUnits.TabIndex = 13
        Me.LabelPenWidthUnits.Text = "units"
        '
        'LabelPenWidth
        '
        Me.LabelPenWidth.Location = New System.Drawing.Point(160, 208)
        Me.LabelPenWidth.Name = "LabelPenWidth"
        Me.LabelPenWidth.Size = New System.Drawing.Size(64, 16)
        Me.LabelPenWidth.TabIndex = 11
        Me.LabelPenWidth.Text = "Pen Width"
        '
        'TBPenWidth
        '
        Me.TBPenWidth.Location = New System.Drawing.Point(240, 208)
        Me.TBPenWidth.Name = "TBPenWidth"
        Me.TBPenWidth.Size = New System.Drawing.Size(56, 20)
        Me.TBPenWidth.TabIndex = 12
        '
        'LabelPenTransparency
        '
        Me.LabelPenTransparency.Location = New System.Drawing.Point(128, 240)
        Me.LabelPenTransparency.Name = "LabelPenTransparency"
        Me.LabelPenTransparency.Size = New System.Drawing.Size(104, 16)
        Me.LabelPenTransparency.TabIndex = 14
        Me.LabelPenTransparency.Text = "Pen Transparency"
        '
        'TBPenTransparency
        '
        Me.TBPenTransparency.Location = New System.Drawing.Point(240, 240)
        Me.TBPenTransparency.Name = "TBPenTransparency"
        Me.TBPenTransparency.Size = New System.Drawing.Size(56, 20)
        Me.TBPenTransparency.TabIndex = 15
        '
        'CBSection
        '
        Me.CBSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBSection.Location = New System.Drawing.Point(80, 176)
        Me.CBSection.MaxDropDownItems = 20
        Me.CBSection.Name = "CBSection"
        Me.CBSection.Size = New System.Drawing.Size(200, 21)
        Me.CBSection.TabIndex = 55
        Me.CBSection.Visible = False
        '
        'lblSection
        '
        Me.lblSection.AutoSize = True
        Me.lblSection.Location = New System.Drawing.Point(8, 176)
        Me.lblSection.Name = "lblSection"
        Me.lblSection.Size = New System.Drawing.Size(43, 13)
        Me.lblSection.TabIndex = 56
        Me.lblSection.Text = "Section"
        Me.lblSection.Visible = False
        '
        'MFHotspotProp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 509)
        Me.Name = "MFHotspotProp"
        Me.Field.ResumeLayout(False)
        Me.Field.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
