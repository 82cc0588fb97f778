Partial Class MFFormControlProp
	Inherits System.Windows.Forms.Form

	Friend WithEvents TPLock As System.Windows.Forms.TabPage
	Friend WithEvents btnConfirmPassword As System.Windows.Forms.Button
	Friend WithEvents lblPassword As System.Windows.Forms.Label
	Friend WithEvents tbPassword As System.Windows.Forms.TextBox
	Friend WithEvents cbLockDeleteThisField As System.Windows.Forms.CheckBox
	Friend WithEvents cbLockMoveThisField As System.Windows.Forms.CheckBox
	Friend WithEvents cbLockEditThisField As System.Windows.Forms.CheckBox
	Friend WithEvents cbLockResizeThisField As System.Windows.Forms.CheckBox
	Friend WithEvents TPWebLayout As System.Windows.Forms.TabPage
	Friend WithEvents CBWebCaptionDisplay As System.Windows.Forms.ComboBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents CBWebDescriptionDisplay As System.Windows.Forms.ComboBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents TBWebDescription As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents lblWebGroup As System.Windows.Forms.Label
	Friend WithEvents CBWebGroup As System.Windows.Forms.ComboBox
	Friend WithEvents CBWebAutoExpand As System.Windows.Forms.ComboBox
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents CBWebAutoCorrect As System.Windows.Forms.ComboBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents CBWebAutoCaps As System.Windows.Forms.ComboBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents PNLWebKeys As System.Windows.Forms.Panel
	Friend WithEvents CBWebDisplayInkingCanvas As System.Windows.Forms.ComboBox
	Friend WithEvents lblDisplayInkingCanvas As System.Windows.Forms.Label
	Friend WithEvents CBWebDisplayTextBox As System.Windows.Forms.ComboBox
	Friend WithEvents lblWebDisplayTextBox As System.Windows.Forms.Label
	Friend WithEvents columnWidth As System.Windows.Forms.NumericUpDown
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents columnNumber As System.Windows.Forms.NumericUpDown
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents rowHeight As System.Windows.Forms.NumericUpDown
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents rowNumber As System.Windows.Forms.NumericUpDown
	Friend WithEvents Label6 As System.Windows.Forms.Label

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

    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents CBCarryover As System.Windows.Forms.CheckBox
    Friend WithEvents TBDescription As System.Windows.Forms.TextBox
    Friend WithEvents CBCreateCapLabel As System.Windows.Forms.CheckBox
    Friend WithEvents TPFeedback As System.Windows.Forms.TabPage
    Friend WithEvents UcFeedback1 As LorveVel.UCFeedback
    Friend WithEvents TPBizrules As System.Windows.Forms.TabPage
    Friend WithEvents UcBusinessRules1 As LorveVel.UCBusinessRules
    Friend WithEvents TPNotifications As System.Windows.Forms.TabPage
    Protected WithEvents Field As System.Windows.Forms.TabPage
    Friend WithEvents TPDatapath As System.Windows.Forms.TabPage
    Friend WithEvents UcDatapath1 As UCDatapath
    Friend WithEvents MEFieldName As LorveVel.UCMaskedEdit
    Friend WithEvents LBDescription As System.Windows.Forms.Label
    Friend WithEvents LBCaption As System.Windows.Forms.Label
    Friend WithEvents LBName As System.Windows.Forms.Label
    Friend WithEvents LBPrefill As System.Windows.Forms.Label
    Friend WithEvents TBPrefill As System.Windows.Forms.TextBox
    Friend WithEvents BtnCaptionEqual As System.Windows.Forms.Button
    Friend WithEvents cbRequired As System.Windows.Forms.CheckBox
    Friend WithEvents TBCaption As PolarSpellChecker.SpellCheckRichText
    Friend WithEvents TBXPath As System.Windows.Forms.TextBox
    Friend WithEvents lblXPath As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Field = New System.Windows.Forms.TabPage()
        Me.TBXPath = New System.Windows.Forms.TextBox()
        Me.lblXPath = New System.Windows.Forms.Label()
        Me.TBCaption = New PolarSpellChecker.SpellCheckRichText()
        Me.cbRequired = New System.Windows.Forms.CheckBox()
        Me.BtnCaptionEqual = New System.Windows.Forms.Button()
        Me.TBPrefill = New System.Windows.Forms.TextBox()
        Me.LBPrefill = New System.Windows.Forms.Label()
        Me.MEFieldName = New LorveVel.UCMaskedEdit()
        Me.CBCarryover = New System.Windows.Forms.CheckBox()
        Me.LBDescription = New System.Windows.Forms.Label()
        Me.TBDescription = New System.Windows.Forms.TextBox()
        Me.CBCreateCapLabel = New System.Windows.Forms.CheckBox()
        Me.LBCaption = New System.Windows.Forms.Label()
        Me.LBName = New System.Windows.Forms.Label()
        Me.TPWebLayout = New System.Windows.Forms.TabPage()
        Me.columnWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.columnNumber = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.rowHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.rowNumber = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PNLWebKeys = New System.Windows.Forms.Panel()
        Me.CBWebDisplayTextBox = New System.Windows.Forms.ComboBox()
        Me.lblWebDisplayTextBox = New System.Windows.Forms.Label()
        Me.CBWebDisplayInkingCanvas = New System.Windows.Forms.ComboBox()
        Me.lblDisplayInkingCanvas = New System.Windows.Forms.Label()
        Me.CBWebAutoCaps = New System.Windows.Forms.ComboBox()
        Me.CBWebAutoExpand = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CBWebAutoCorrect = New System.Windows.Forms.ComboBox()
        Me.CBWebGroup = New System.Windows.Forms.ComboBox()
        Me.CBWebCaptionDisplay = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CBWebDescriptionDisplay = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TBWebDescription = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblWebGroup = New System.Windows.Forms.Label()
        Me.TPDatapath = New System.Windows.Forms.TabPage()
        Me.UcDatapath1 = New LorveVel.UCDatapath()
        Me.TPFeedback = New System.Windows.Forms.TabPage()
        Me.UcFeedback1 = New LorveVel.UCFeedback()
        Me.TPBizrules = New System.Windows.Forms.TabPage()
        Me.UcBusinessRules1 = New LorveVel.UCBusinessRules()
        Me.TPNotifications = New System.Windows.Forms.TabPage()
        Me.TPLock = New System.Windows.Forms.TabPage()
        Me.cbLockResizeThisField = New System.Windows.Forms.CheckBox()
        Me.cbLockDeleteThisField = New System.Windows.Forms.CheckBox()
        Me.cbLockMoveThisField = New System.Windows.Forms.CheckBox()
        Me.cbLockEditThisField = New System.Windows.Forms.CheckBox()
        Me.btnConfirmPassword = New System.Windows.Forms.Button()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.tbPassword = New System.Windows.Forms.TextBox()
        Me.TabControl1.SuspendLayout()
        Me.Field.SuspendLayout()
        Me.TPWebLayout.SuspendLayout()
        CType(Me.columnWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.columnNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rowHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rowNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PNLWebKeys.SuspendLayout()
        Me.TPDatapath.SuspendLayout()
        Me.TPFeedback.SuspendLayout()
        Me.TPBizrules.SuspendLayout()
        Me.TPLock.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(320, 472)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(88, 32)
        Me.BtnCancel.TabIndex = 9
        Me.BtnCancel.Text = "&Cancel"
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(224, 472)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(88, 32)
        Me.BtnOK.TabIndex = 8
        Me.BtnOK.Text = "OK"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Field)
        Me.TabControl1.Controls.Add(Me.TPWebLayout)
        Me.TabControl1.Controls.Add(Me.TPDatapath)
        Me.TabControl1.Controls.Add(Me.TPFeedback)
        Me.TabControl1.Controls.Add(Me.TPBizrules)
        Me.TabControl1.Controls.Add(Me.TPNotifications)
        Me.TabControl1.Controls.Add(Me.TPLock)
        Me.TabControl1.Location = New System.Drawing.Point(8, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(400, 456)
        Me.TabControl1.TabIndex = 0
        '
        'Field
        '
        Me.Field.Controls.Add(Me.TBXPath)
        Me.Field.Controls.Add(Me.lblXPath)
        Me.Field.Controls.Add(Me.TBCaption)
        Me.Field.Controls.Add(Me.cbRequired)
        Me.Field.Controls.Add(Me.BtnCaptionEqual)
        Me.Field.Controls.Add(Me.TBPrefill)
        Me.Field.Controls.Add(Me.LBPrefill)
        Me.Field.Controls.Add(Me.MEFieldName)
        Me.Field.Controls.Add(Me.CBCarryover)
        Me.Field.Controls.Add(Me.LBDescription)
        Me.Field.Controls.Add(Me.TBDescription)
        Me.Field.Controls.Add(Me.CBCreateCapLabel)
        Me.Field.Controls.Add(Me.LBCaption)
        Me.Field.Controls.Add(Me.LBName)
        Me.Field.Location = New System.Drawing.Point(4, 22)
        Me.Field.Name = "Field"
        Me.Field.Size = New System.Drawing.Size(392, 430)
        Me.Field.TabIndex = 1
        Me.Field.Text = "Field"
        '
        'TBXPath
        '
        Me.TBXPath.Location = New System.Drawing.Point(80, 384)
        Me.TBXPath.Name = "TBXPath"
        Me.TBXPath.Size = New System.Drawing.Size(200, 20)
        Me.TBXPath.TabIndex = 9
        '
        'lblXPath
        '
        Me.lblXPath.Location = New System.Drawing.Point(8, 384)
        Me.lblXPath.Name = "lblXPath"
        Me.lblXPath.Size = New System.Drawing.Size(72, 16)
        Me.lblXPath.TabIndex = 43
        Me.lblXPath.Text = "XPath"
        '
        'TBCaption
        '
        Me.TBCaption.Location = New System.Drawing.Point(80, 40)
        Me.TBCaption.Multiline = False
        Me.TBCaption.Name = "TBCaption"
        Me.TBCaption.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.TBCaption.Size = New System.Drawing.Size(200, 20)
        Me.TBCaption.TabIndex = 2
        Me.TBCaption.Text = ""
        '
        'cbRequired
        '
        Me.cbRequired.AutoSize = True
        Me.cbRequired.Location = New System.Drawing.Point(80, 167)
        Me.cbRequired.Name = "cbRequired"
        Me.cbRequired.Size = New System.Drawing.Size(128, 17)
        Me.cbRequired.TabIndex = 7
        Me.cbRequired.Text = "This Field Is Required"
        '
        'BtnCaptionEqual
        '
        Me.BtnCaptionEqual.Location = New System.Drawing.Point(288, 8)
        Me.BtnCaptionEqual.Name = "BtnCaptionEqual"
        Me.BtnCaptionEqual.Size = New System.Drawing.Size(80, 24)
        Me.BtnCaptionEqual.TabIndex = 1
        Me.BtnCaptionEqual.Text = "Set Caption"
        '
        'TBPrefill
        '
        Me.TBPrefill.Location = New System.Drawing.Point(80, 136)
        Me.TBPrefill.Name = "TBPrefill"
        Me.TBPrefill.Size = New System.Drawing.Size(200, 20)
        Me.TBPrefill.TabIndex = 6
        '
        'LBPrefill
        '
        Me.LBPrefill.Location = New System.Drawing.Point(8, 136)
        Me.LBPrefill.Name = "LBPrefill"
        Me.LBPrefill.Size = New System.Drawing.Size(72, 16)
        Me.LBPrefill.TabIndex = 41
        Me.LBPrefill.Text = "Prefill"
        '
        'MEFieldName
        '
        Me.MEFieldName.AllowExtended = False
        Me.MEFieldName.AllowSpaces = False
        Me.MEFieldName.Location = New System.Drawing.Point(80, 8)
        Me.MEFieldName.Name = "MEFieldName"
        Me.MEFieldName.Size = New System.Drawing.Size(200, 24)
        Me.MEFieldName.TabIndex = 0
        '
        'CBCarryover
        '
        Me.CBCarryover.AutoSize = True
        Me.CBCarryover.Location = New System.Drawing.Point(288, 167)
        Me.CBCarryover.Name = "CBCarryover"
        Me.CBCarryover.Size = New System.Drawing.Size(71, 17)
        Me.CBCarryover.TabIndex = 8
        Me.CBCarryover.Text = "Carryover"
        '
        'LBDescription
        '
        Me.LBDescription.Location = New System.Drawing.Point(8, 72)
        Me.LBDescription.Name = "LBDescription"
        Me.LBDescription.Size = New System.Drawing.Size(72, 16)
        Me.LBDescription.TabIndex = 6
        Me.LBDescription.Text = "Description"
        '
        'TBDescription
        '
        Me.TBDescription.Location = New System.Drawing.Point(80, 72)
        Me.TBDescription.Multiline = True
        Me.TBDescription.Name = "TBDescription"
        Me.TBDescription.Size = New System.Drawing.Size(200, 58)
        Me.TBDescription.TabIndex = 4
        '
        'CBCreateCapLabel
        '
        Me.CBCreateCapLabel.Location = New System.Drawing.Point(288, 40)
        Me.CBCreateCapLabel.Name = "CBCreateCapLabel"
        Me.CBCreateCapLabel.Size = New System.Drawing.Size(88, 24)
        Me.CBCreateCapLabel.TabIndex = 3
        Me.CBCreateCapLabel.Text = "Create Label"
        Me.CBCreateCapLabel.Visible = False
        '
        'LBCaption
        '
        Me.LBCaption.Location = New System.Drawing.Point(8, 40)
        Me.LBCaption.Name = "LBCaption"
        Me.LBCaption.Size = New System.Drawing.Size(72, 16)
        Me.LBCaption.TabIndex = 3
        Me.LBCaption.Text = "Caption"
        '
        'LBName
        '
        Me.LBName.Location = New System.Drawing.Point(8, 8)
        Me.LBName.Name = "LBName"
        Me.LBName.Size = New System.Drawing.Size(72, 16)
        Me.LBName.TabIndex = 0
        Me.LBName.Text = "Field Name"
        '
        'TPWebLayout
        '
        Me.TPWebLayout.BackColor = System.Drawing.SystemColors.Control
        Me.TPWebLayout.Controls.Add(Me.columnWidth)
        Me.TPWebLayout.Controls.Add(Me.Label9)
        Me.TPWebLayout.Controls.Add(Me.columnNumber)
        Me.TPWebLayout.Controls.Add(Me.Label10)
        Me.TPWebLayout.Controls.Add(Me.rowHeight)
        Me.TPWebLayout.Controls.Add(Me.Label8)
        Me.TPWebLayout.Controls.Add(Me.rowNumber)
        Me.TPWebLayout.Controls.Add(Me.Label6)
        Me.TPWebLayout.Controls.Add(Me.PNLWebKeys)
        Me.TPWebLayout.Controls.Add(Me.CBWebGroup)
        Me.TPWebLayout.Controls.Add(Me.CBWebCaptionDisplay)
        Me.TPWebLayout.Controls.Add(Me.Label3)
        Me.TPWebLayout.Controls.Add(Me.CBWebDescriptionDisplay)
        Me.TPWebLayout.Controls.Add(Me.Label2)
        Me.TPWebLayout.Controls.Add(Me.TBWebDescription)
        Me.TPWebLayout.Controls.Add(Me.Label1)
        Me.TPWebLayout.Controls.Add(Me.lblWebGroup)
        Me.TPWebLayout.Location = New System.Drawing.Point(4, 22)
        Me.TPWebLayout.Name = "TPWebLayout"
        Me.TPWebLayout.Padding = New System.Windows.Forms.Padding(3)
        Me.TPWebLayout.Size = New System.Drawing.Size(392, 430)
        Me.TPWebLayout.TabIndex = 7
        Me.TPWebLayout.Text = "Mobile Layout"
        '
        'columnWidth
        '
        Me.columnWidth.Location = New System.Drawing.Point(267, 63)
        Me.columnWidth.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.columnWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.columnWidth.Name = "columnWidth"
        Me.columnWidth.Size = New System.Drawing.Size(72, 20)
        Me.columnWidth.TabIndex = 9
        Me.columnWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(188, 63)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(73, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Column Width"
        '
        'columnNumber
        '
        Me.columnNumber.Location = New System.Drawing.Point(110, 63)
        Me.columnNumber.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.columnNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.columnNumber.Name = "columnNumber"
        Me.columnNumber.Size = New System.Drawing.Size(72, 20)
        Me.columnNumber.TabIndex = 7
        Me.columnNumber.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 63)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(42, 13)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Column"
        '
        'rowHeight
        '
        Me.rowHeight.Location = New System.Drawing.Point(267, 37)
        Me.rowHeight.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.rowHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.rowHeight.Name = "rowHeight"
        Me.rowHeight.Size = New System.Drawing.Size(72, 20)
        Me.rowHeight.TabIndex = 5
        Me.rowHeight.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(188, 37)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Row Height"
        '
        'rowNumber
        '
        Me.rowNumber.Location = New System.Drawing.Point(110, 37)
        Me.rowNumber.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.rowNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.rowNumber.Name = "rowNumber"
        Me.rowNumber.Size = New System.Drawing.Size(72, 20)
        Me.rowNumber.TabIndex = 3
        Me.rowNumber.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Row"
        '
        'PNLWebKeys
        '
        Me.PNLWebKeys.Controls.Add(Me.CBWebDisplayTextBox)
        Me.PNLWebKeys.Controls.Add(Me.lblWebDisplayTextBox)
        Me.PNLWebKeys.Controls.Add(Me.CBWebDisplayInkingCanvas)
        Me.PNLWebKeys.Controls.Add(Me.lblDisplayInkingCanvas)
        Me.PNLWebKeys.Controls.Add(Me.CBWebAutoCaps)
        Me.PNLWebKeys.Controls.Add(Me.CBWebAutoExpand)
        Me.PNLWebKeys.Controls.Add(Me.Label4)
        Me.PNLWebKeys.Controls.Add(Me.Label7)
        Me.PNLWebKeys.Controls.Add(Me.Label5)
        Me.PNLWebKeys.Controls.Add(Me.CBWebAutoCorrect)
        Me.PNLWebKeys.Location = New System.Drawing.Point(3, 237)
        Me.PNLWebKeys.Name = "PNLWebKeys"
        Me.PNLWebKeys.Size = New System.Drawing.Size(375, 150)
        Me.PNLWebKeys.TabIndex = 16
        '
        'CBWebDisplayTextBox
        '
        Me.CBWebDisplayTextBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBWebDisplayTextBox.Enabled = False
        Me.CBWebDisplayTextBox.FormattingEnabled = True
        Me.CBWebDisplayTextBox.Items.AddRange(New Object() {"Yes", "No"})
        Me.CBWebDisplayTextBox.Location = New System.Drawing.Point(106, 4)
        Me.CBWebDisplayTextBox.Name = "CBWebDisplayTextBox"
        Me.CBWebDisplayTextBox.Size = New System.Drawing.Size(138, 21)
        Me.CBWebDisplayTextBox.TabIndex = 1
        '
        'lblWebDisplayTextBox
        '
        Me.lblWebDisplayTextBox.Enabled = False
        Me.lblWebDisplayTextBox.Location = New System.Drawing.Point(2, 4)
        Me.lblWebDisplayTextBox.Name = "lblWebDisplayTextBox"
        Me.lblWebDisplayTextBox.Size = New System.Drawing.Size(98, 21)
        Me.lblWebDisplayTextBox.TabIndex = 0
        Me.lblWebDisplayTextBox.Text = "Display Text Box"
        '
        'CBWebDisplayInkingCanvas
        '
        Me.CBWebDisplayInkingCanvas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBWebDisplayInkingCanvas.FormattingEnabled = True
        Me.CBWebDisplayInkingCanvas.Items.AddRange(New Object() {"Yes", "No"})
        Me.CBWebDisplayInkingCanvas.Location = New System.Drawing.Point(106, 118)
        Me.CBWebDisplayInkingCanvas.Name = "CBWebDisplayInkingCanvas"
        Me.CBWebDisplayInkingCanvas.Size = New System.Drawing.Size(138, 21)
        Me.CBWebDisplayInkingCanvas.TabIndex = 9
        Me.CBWebDisplayInkingCanvas.Visible = False
        '
        'lblDisplayInkingCanvas
        '
        Me.lblDisplayInkingCanvas.Location = New System.Drawing.Point(3, 118)
        Me.lblDisplayInkingCanvas.Name = "lblDisplayInkingCanvas"
        Me.lblDisplayInkingCanvas.Size = New System.Drawing.Size(98, 30)
        Me.lblDisplayInkingCanvas.TabIndex = 8
        Me.lblDisplayInkingCanvas.Text = "Display Inking Canvas"
        Me.lblDisplayInkingCanvas.Visible = False
        '
        'CBWebAutoCaps
        '
        Me.CBWebAutoCaps.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBWebAutoCaps.FormattingEnabled = True
        Me.CBWebAutoCaps.Items.AddRange(New Object() {"Yes", "No"})
        Me.CBWebAutoCaps.Location = New System.Drawing.Point(106, 34)
        Me.CBWebAutoCaps.Name = "CBWebAutoCaps"
        Me.CBWebAutoCaps.Size = New System.Drawing.Size(138, 21)
        Me.CBWebAutoCaps.TabIndex = 3
        '
        'CBWebAutoExpand
        '
        Me.CBWebAutoExpand.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBWebAutoExpand.FormattingEnabled = True
        Me.CBWebAutoExpand.Items.AddRange(New Object() {"Yes", "No"})
        Me.CBWebAutoExpand.Location = New System.Drawing.Point(106, 91)
        Me.CBWebAutoExpand.Name = "CBWebAutoExpand"
        Me.CBWebAutoExpand.Size = New System.Drawing.Size(138, 21)
        Me.CBWebAutoExpand.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(3, 34)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 30)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Enable Auto Capitalization"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(3, 94)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(98, 30)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Expand on Focus"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(3, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 30)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Enable Auto Correction"
        '
        'CBWebAutoCorrect
        '
        Me.CBWebAutoCorrect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBWebAutoCorrect.FormattingEnabled = True
        Me.CBWebAutoCorrect.Items.AddRange(New Object() {"Yes", "No"})
        Me.CBWebAutoCorrect.Location = New System.Drawing.Point(106, 64)
        Me.CBWebAutoCorrect.Name = "CBWebAutoCorrect"
        Me.CBWebAutoCorrect.Size = New System.Drawing.Size(138, 21)
        Me.CBWebAutoCorrect.TabIndex = 5
        '
        'CBWebGroup
        '
        Me.CBWebGroup.FormattingEnabled = True
        Me.CBWebGroup.Location = New System.Drawing.Point(110, 6)
        Me.CBWebGroup.Name = "CBWebGroup"
        Me.CBWebGroup.Size = New System.Drawing.Size(268, 21)
        Me.CBWebGroup.TabIndex = 1
        '
        'CBWebCaptionDisplay
        '
        Me.CBWebCaptionDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBWebCaptionDisplay.FormattingEnabled = True
        Me.CBWebCaptionDisplay.Items.AddRange(New Object() {"Display Caption", "Hide Caption"})
        Me.CBWebCaptionDisplay.Location = New System.Drawing.Point(110, 90)
        Me.CBWebCaptionDisplay.Name = "CBWebCaptionDisplay"
        Me.CBWebCaptionDisplay.Size = New System.Drawing.Size(138, 21)
        Me.CBWebCaptionDisplay.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 90)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 18)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Caption Display"
        '
        'CBWebDescriptionDisplay
        '
        Me.CBWebDescriptionDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBWebDescriptionDisplay.FormattingEnabled = True
        Me.CBWebDescriptionDisplay.Items.AddRange(New Object() {"Above Field", "Below Field"})
        Me.CBWebDescriptionDisplay.Location = New System.Drawing.Point(110, 204)
        Me.CBWebDescriptionDisplay.Name = "CBWebDescriptionDisplay"
        Me.CBWebDescriptionDisplay.Size = New System.Drawing.Size(138, 21)
        Me.CBWebDescriptionDisplay.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 204)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 30)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Instructions Display"
        '
        'TBWebDescription
        '
        Me.TBWebDescription.Location = New System.Drawing.Point(110, 117)
        Me.TBWebDescription.Multiline = True
        Me.TBWebDescription.Name = "TBWebDescription"
        Me.TBWebDescription.Size = New System.Drawing.Size(268, 81)
        Me.TBWebDescription.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(98, 30)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Instructions"
        '
        'lblWebGroup
        '
        Me.lblWebGroup.Location = New System.Drawing.Point(6, 6)
        Me.lblWebGroup.Name = "lblWebGroup"
        Me.lblWebGroup.Size = New System.Drawing.Size(72, 16)
        Me.lblWebGroup.TabIndex = 0
        Me.lblWebGroup.Text = "Section"
        '
        'TPDatapath
        '
        Me.TPDatapath.Controls.Add(Me.UcDatapath1)
        Me.TPDatapath.Location = New System.Drawing.Point(4, 22)
        Me.TPDatapath.Name = "TPDatapath"
        Me.TPDatapath.Size = New System.Drawing.Size(392, 430)
        Me.TPDatapath.TabIndex = 5
        Me.TPDatapath.Text = "Datapath"
        '
        'UcDatapath1
        '
        Me.UcDatapath1.Location = New System.Drawing.Point(16, 8)
        Me.UcDatapath1.Name = "UcDatapath1"
        Me.UcDatapath1.PicklistMode = False
        Me.UcDatapath1.PicklistName = ""
        Me.UcDatapath1.PicklistOrigName = ""
        Me.UcDatapath1.Size = New System.Drawing.Size(368, 416)
        Me.UcDatapath1.TabIndex = 0
        '
        'TPFeedback
        '
        Me.TPFeedback.Controls.Add(Me.UcFeedback1)
        Me.TPFeedback.Location = New System.Drawing.Point(4, 22)
        Me.TPFeedback.Name = "TPFeedback"
        Me.TPFeedback.Size = New System.Drawing.Size(392, 430)
        Me.TPFeedback.TabIndex = 3
        Me.TPFeedback.Text = "Feedback"
        Me.TPFeedback.Visible = False
        '
        'UcFeedback1
        '
        Me.UcFeedback1.Location = New System.Drawing.Point(32, 8)
        Me.UcFeedback1.Name = "UcFeedback1"
        Me.UcFeedback1.Size = New System.Drawing.Size(320, 360)
        Me.UcFeedback1.TabIndex = 0
        '
        'TPBizrules
        '
        Me.TPBizrules.Controls.Add(Me.UcBusinessRules1)
        Me.TPBizrules.Location = New System.Drawing.Point(4, 22)
        Me.TPBizrules.Name = "TPBizrules"
        Me.TPBizrules.Size = New System.Drawing.Size(392, 430)
        Me.TPBizrules.TabIndex = 2
        Me.TPBizrules.Text = "Business Rules"
        Me.TPBizrules.Visible = False
        '
        'UcBusinessRules1
        '
        Me.UcBusinessRules1.Location = New System.Drawing.Point(16, 8)
        Me.UcBusinessRules1.Name = "UcBusinessRules1"
        Me.UcBusinessRules1.Size = New System.Drawing.Size(360, 384)
        Me.UcBusinessRules1.TabIndex = 0
        '
        'TPNotifications
        '
        Me.TPNotifications.Location = New System.Drawing.Point(4, 22)
        Me.TPNotifications.Name = "TPNotifications"
        Me.TPNotifications.Size = New System.Drawing.Size(392, 430)
        Me.TPNotifications.TabIndex = 4
        Me.TPNotifications.Text = "Notifications"
        Me.TPNotifications.Visible = False
        '
        'TPLock
        '
        Me.TPLock.BackColor = System.Drawing.SystemColors.Control
        Me.TPLock.Controls.Add(Me.cbLockResizeThisField)
        Me.TPLock.Controls.Add(Me.cbLockDeleteThisField)
        Me.TPLock.Controls.Add(Me.cbLockMoveThisField)
        Me.TPLock.Controls.Add(Me.cbLockEditThisField)
        Me.TPLock.Controls.Add(Me.btnConfirmPassword)
        Me.TPLock.Controls.Add(Me.lblPassword)
        Me.TPLock.Controls.Add(Me.tbPassword)
        Me.TPLock.Location = New System.Drawing.Point(4, 22)
        Me.TPLock.Name = "TPLock"
        Me.TPLock.Padding = New System.Windows.Forms.Padding(3)
        Me.TPLock.Size = New System.Drawing.Size(392, 430)
        Me.TPLock.TabIndex = 6
        Me.TPLock.Text = "Lock"
        '
        'cbLockResizeThisField
        '
        Me.cbLockResizeThisField.AutoSize = True
        Me.cbLockResizeThisField.Location = New System.Drawing.Point(43, 126)
        Me.cbLockResizeThisField.Name = "cbLockResizeThisField"
        Me.cbLockResizeThisField.Size = New System.Drawing.Size(162, 17)
        Me.cbLockResizeThisField.TabIndex = 23
        Me.cbLockResizeThisField.Text = "Lock ability to resize this field"
        Me.cbLockResizeThisField.UseVisualStyleBackColor = True
        '
        'cbLockDeleteThisField
        '
        Me.cbLockDeleteThisField.AutoSize = True
        Me.cbLockDeleteThisField.Location = New System.Drawing.Point(43, 172)
        Me.cbLockDeleteThisField.Name = "cbLockDeleteThisField"
        Me.cbLockDeleteThisField.Size = New System.Drawing.Size(164, 17)
        Me.cbLockDeleteThisField.TabIndex = 22
        Me.cbLockDeleteThisField.Text = "Lock ability to delete this field"
        Me.cbLockDeleteThisField.UseVisualStyleBackColor = True
        '
        'cbLockMoveThisField
        '
        Me.cbLockMoveThisField.AutoSize = True
        Me.cbLockMoveThisField.Location = New System.Drawing.Point(43, 103)
        Me.cbLockMoveThisField.Name = "cbLockMoveThisField"
        Me.cbLockMoveThisField.Size = New System.Drawing.Size(161, 17)
        Me.cbLockMoveThisField.TabIndex = 20
        Me.cbLockMoveThisField.Text = "Lock ability to move this field"
        Me.cbLockMoveThisField.UseVisualStyleBackColor = True
        '
        'cbLockEditThisField
        '
        Me.cbLockEditThisField.AutoSize = True
        Me.cbLockEditThisField.Location = New System.Drawing.Point(43, 149)
        Me.cbLockEditThisField.Name = "cbLockEditThisField"
        Me.cbLockEditThisField.Size = New System.Drawing.Size(152, 17)
        Me.cbLockEditThisField.TabIndex = 21
        Me.cbLockEditThisField.Text = "Lock ability to edit this field"
        Me.cbLockEditThisField.UseVisualStyleBackColor = True
        '
        'btnConfirmPassword
        '
        Me.btnConfirmPassword.Location = New System.Drawing.Point(200, 35)
        Me.btnConfirmPassword.Name = "btnConfirmPassword"
        Me.btnConfirmPassword.Size = New System.Drawing.Size(108, 23)
        Me.btnConfirmPassword.TabIndex = 16
        Me.btnConfirmPassword.Text = "Confirm Password"
        Me.btnConfirmPassword.UseVisualStyleBackColor = True
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(40, 17)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(53, 13)
        Me.lblPassword.TabIndex = 15
        Me.lblPassword.Text = "Password"
        '
        'tbPassword
        '
        Me.tbPassword.Location = New System.Drawing.Point(43, 35)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(145, 20)
        Me.tbPassword.TabIndex = 14
        Me.tbPassword.UseSystemPasswordChar = True
        '
        'MFFormControlProp
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(418, 509)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MFFormControlProp"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Form Control"
        Me.TabControl1.ResumeLayout(False)
        Me.Field.ResumeLayout(False)
        Me.Field.PerformLayout()
        Me.TPWebLayout.ResumeLayout(False)
        Me.TPWebLayout.PerformLayout()
        CType(Me.columnWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.columnNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rowHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rowNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PNLWebKeys.ResumeLayout(False)
        Me.TPDatapath.ResumeLayout(False)
        Me.TPFeedback.ResumeLayout(False)
        Me.TPBizrules.ResumeLayout(False)
        Me.TPLock.ResumeLayout(False)
        Me.TPLock.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
