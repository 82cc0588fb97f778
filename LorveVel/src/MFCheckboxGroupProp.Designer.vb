<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MFCheckboxGroupProp
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents CBCarryover As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TBDescription As System.Windows.Forms.TextBox
    Friend WithEvents CBCreateCapLabel As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TBCaption As System.Windows.Forms.TextBox
    Friend WithEvents MEFieldName As LorveVel.UCMaskedEdit
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TPFeedback As System.Windows.Forms.TabPage
    Friend WithEvents TPBizrules As System.Windows.Forms.TabPage
    Friend WithEvents TPNotifications As System.Windows.Forms.TabPage
    Friend WithEvents TPLayout As System.Windows.Forms.TabPage
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CBStyle As System.Windows.Forms.ComboBox
    Friend WithEvents DGTSCheckboxes As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents DGCSValue As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DGTSCaption As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DGTSShowCaption As System.Windows.Forms.DataGridBoolColumn
    Friend WithEvents BtnDown As System.Windows.Forms.Button
    Friend WithEvents BtnUp As System.Windows.Forms.Button
    Friend WithEvents DGCheckboxes As System.Windows.Forms.DataGrid
    Friend WithEvents UcFeedback1 As LorveVel.UCFeedback
    Friend WithEvents UcBusinessRules1 As LorveVel.UCBusinessRules
    Friend WithEvents CBMutex As System.Windows.Forms.CheckBox
    Friend WithEvents TypeButton As System.Windows.Forms.Button
    Friend WithEvents TypeContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents AddCustomTypeButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TBInset As LorveVel.TextBoxNumeric
    Friend WithEvents TBSizeY As LorveVel.TextBoxNumeric
    Friend WithEvents TBSizeX As LorveVel.TextBoxNumeric
    Friend WithEvents units1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents units3 As System.Windows.Forms.Label
    Friend WithEvents TPGeneral As System.Windows.Forms.TabPage
    Friend WithEvents BtnCaptionEqual As System.Windows.Forms.Button
    Friend WithEvents cbRequired As System.Windows.Forms.CheckBox
    Friend WithEvents TBCols As System.Windows.Forms.TextBox
    Friend WithEvents TBRows As System.Windows.Forms.TextBox
    Friend WithEvents CBDownThenAcross As System.Windows.Forms.CheckBox
    Friend WithEvents LBRows As System.Windows.Forms.Label
    Friend WithEvents LBCols As System.Windows.Forms.Label
    Friend WithEvents TBXPath As System.Windows.Forms.TextBox
    Friend WithEvents CBResetLayout As System.Windows.Forms.CheckBox
    Friend WithEvents lblXPath As System.Windows.Forms.Label
    Friend WithEvents units4 As System.Windows.Forms.Label
    Friend WithEvents cbAutoGap As System.Windows.Forms.CheckBox
    Friend WithEvents lblGaps As System.Windows.Forms.Label
    Friend WithEvents tbRowsGap As System.Windows.Forms.TextBox
    Friend WithEvents tbColumnsGap As System.Windows.Forms.TextBox
    Friend WithEvents units2 As System.Windows.Forms.Label
    Friend WithEvents TPLock As System.Windows.Forms.TabPage
    Friend WithEvents cbLockDeleteThisField As System.Windows.Forms.CheckBox
    Friend WithEvents cbLockMoveThisField As System.Windows.Forms.CheckBox
    Friend WithEvents cbLockEditThisField As System.Windows.Forms.CheckBox
    Friend WithEvents btnConfirmPassword As System.Windows.Forms.Button
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents cbLockResizeThisField As System.Windows.Forms.CheckBox
    Friend WithEvents DGTSDefaultValue As System.Windows.Forms.DataGridBoolColumn
    Friend WithEvents TPWebLayout As System.Windows.Forms.TabPage
    Friend WithEvents cbInitialWebState As System.Windows.Forms.ComboBox
    Friend WithEvents lblInitialState As System.Windows.Forms.Label
    Friend WithEvents lblWebGroup As System.Windows.Forms.Label
    Friend WithEvents CBWebCaptionDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CBWebDescriptionDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TBWebDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CBWebGroup As System.Windows.Forms.ComboBox
    Friend WithEvents CBWebCollapseOnEntry As System.Windows.Forms.ComboBox
    Friend WithEvents lblCollapse As System.Windows.Forms.Label
    Friend WithEvents columnWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents columnNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents rowHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents rowNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MFCheckboxGroupProp))
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnOK = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TPGeneral = New System.Windows.Forms.TabPage
        Me.TBXPath = New System.Windows.Forms.TextBox
        Me.lblXPath = New System.Windows.Forms.Label
        Me.cbRequired = New System.Windows.Forms.CheckBox
        Me.CBCarryover = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.TBDescription = New System.Windows.Forms.TextBox
        Me.CBCreateCapLabel = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.TBCaption = New System.Windows.Forms.TextBox
        Me.MEFieldName = New LorveVel.UCMaskedEdit
        Me.Label4 = New System.Windows.Forms.Label
        Me.BtnCaptionEqual = New System.Windows.Forms.Button
        Me.TPLayout = New System.Windows.Forms.TabPage
        Me.units4 = New System.Windows.Forms.Label
        Me.cbAutoGap = New System.Windows.Forms.CheckBox
        Me.lblGaps = New System.Windows.Forms.Label
        Me.tbRowsGap = New System.Windows.Forms.TextBox
        Me.tbColumnsGap = New System.Windows.Forms.TextBox
        Me.units3 = New System.Windows.Forms.Label
        Me.CBResetLayout = New System.Windows.Forms.CheckBox
        Me.CBDownThenAcross = New System.Windows.Forms.CheckBox
        Me.LBRows = New System.Windows.Forms.Label
        Me.LBCols = New System.Windows.Forms.Label
        Me.TBRows = New System.Windows.Forms.TextBox
        Me.TBCols = New System.Windows.Forms.TextBox
        Me.AddCustomTypeButton = New System.Windows.Forms.Button
        Me.CBMutex = New System.Windows.Forms.CheckBox
        Me.BtnDown = New System.Windows.Forms.Button
        Me.BtnUp = New System.Windows.Forms.Button
        Me.DGCheckboxes = New System.Windows.Forms.DataGrid
        Me.DGTSCheckboxes = New System.Windows.Forms.DataGridTableStyle
        Me.DGCSValue = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DGTSCaption = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DGTSShowCaption = New System.Windows.Forms.DataGridBoolColumn
        Me.DGTSDefaultValue = New System.Windows.Forms.DataGridBoolColumn
        Me.Label7 = New System.Windows.Forms.Label
        Me.CBStyle = New System.Windows.Forms.ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.units2 = New System.Windows.Forms.Label
        Me.TBInset = New LorveVel.TextBoxNumeric
        Me.TBSizeY = New LorveVel.TextBoxNumeric
        Me.TBSizeX = New LorveVel.TextBoxNumeric
        Me.units1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TypeButton = New System.Windows.Forms.Button
        Me.TPWebLayout = New System.Windows.Forms.TabPage
        Me.columnWidth = New System.Windows.Forms.NumericUpDown
        Me.Label13 = New System.Windows.Forms.Label
        Me.columnNumber = New System.Windows.Forms.NumericUpDown
        Me.Label14 = New System.Windows.Forms.Label
        Me.rowHeight = New System.Windows.Forms.NumericUpDown
        Me.Label15 = New System.Windows.Forms.Label
        Me.rowNumber = New System.Windows.Forms.NumericUpDown
        Me.Label16 = New System.Windows.Forms.Label
        Me.CBWebCollapseOnEntry = New System.Windows.Forms.ComboBox
        Me.lblCollapse = New System.Windows.Forms.Label
        Me.CBWebGroup = New System.Windows.Forms.ComboBox
        Me.CBWebCaptionDisplay = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.CBWebDescriptionDisplay = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.TBWebDescription = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.cbInitialWebState = New System.Windows.Forms.ComboBox
        Me.lblInitialState = New System.Windows.Forms.Label
        Me.lblWebGroup = New System.Windows.Forms.Label
        Me.TPFeedback = New System.Windows.Forms.TabPage
        Me.UcFeedback1 = New LorveVel.UCFeedback
        Me.TPBizrules = New System.Windows.Forms.TabPage
        Me.UcBusinessRules1 = New LorveVel.UCBusinessRules
        Me.TPNotifications = New System.Windows.Forms.TabPage
        Me.TPLock = New System.Windows.Forms.TabPage
        Me.cbLockResizeThisField = New System.Windows.Forms.CheckBox
        Me.cbLockDeleteThisField = New System.Windows.Forms.CheckBox
        Me.cbLockMoveThisField = New System.Windows.Forms.CheckBox
        Me.cbLockEditThisField = New System.Windows.Forms.CheckBox
        Me.btnConfirmPassword = New System.Windows.Forms.Button
        Me.lblPassword = New System.Windows.Forms.Label
        Me.tbPassword = New System.Windows.Forms.TextBox
        Me.TypeContextMenu = New System.Windows.Forms.ContextMenu
        Me.TabControl1.SuspendLayout()
        Me.TPGeneral.SuspendLayout()
        Me.TPLayout.SuspendLayout()
        CType(Me.DGCheckboxes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TPWebLayout.SuspendLayout()
        CType(Me.columnWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.columnNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rowHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rowNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TPFeedback.SuspendLayout()
        Me.TPBizrules.SuspendLayout()
        Me.TPLock.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(316, 470)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(88, 32)
        Me.BtnCancel.TabIndex = 2
        Me.BtnCancel.Text = "&Cancel"
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(222, 470)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(88, 32)
        Me.BtnOK.TabIndex = 1
        Me.BtnOK.Text = "OK"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TPGeneral)
        Me.TabControl1.Controls.Add(Me.TPLayout)
        Me.TabControl1.Controls.Add(Me.TPWebLayout)
        Me.TabControl1.Controls.Add(Me.TPFeedback)
        Me.TabControl1.Controls.Add(Me.TPBizrules)
        Me.TabControl1.Controls.Add(Me.TPNotifications)
        Me.TabControl1.Controls.Add(Me.TPLock)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(400, 456)
        Me.TabControl1.TabIndex = 0
        '
        'TPGeneral
        '
        Me.TPGeneral.Controls.Add(Me.TBXPath)
        Me.TPGeneral.Controls.Add(Me.lblXPath)
        Me.TPGeneral.Controls.Add(Me.cbRequired)
        Me.TPGeneral.Controls.Add(Me.CBCarryover)
        Me.TPGeneral.Controls.Add(Me.Label11)
        Me.TPGeneral.Controls.Add(Me.TBDescription)
        Me.TPGeneral.Controls.Add(Me.CBCreateCapLabel)
        Me.TPGeneral.Controls.Add(Me.Label10)
        Me.TPGeneral.Controls.Add(Me.TBCaption)
        Me.TPGeneral.Controls.Add(Me.MEFieldName)
        Me.TPGeneral.Controls.Add(Me.Label4)
        Me.TPGeneral.Controls.Add(Me.BtnCaptionEqual)
        Me.TPGeneral.Location = New System.Drawing.Point(4, 22)
        Me.TPGeneral.Name = "TPGeneral"
        Me.TPGeneral.Size = New System.Drawing.Size(392, 430)
        Me.TPGeneral.TabIndex = 1
        Me.TPGeneral.Text = "Field"
        '
        'TBXPath
        '
        Me.TBXPath.Location = New System.Drawing.Point(88, 184)
        Me.TBXPath.Name = "TBXPath"
        Me.TBXPath.Size = New System.Drawing.Size(200, 20)
        Me.TBXPath.TabIndex = 8
        '
        'lblXPath
        '
        Me.lblXPath.Location = New System.Drawing.Point(8, 184)
        Me.lblXPath.Name = "lblXPath"
        Me.lblXPath.Size = New System.Drawing.Size(72, 16)
        Me.lblXPath.TabIndex = 45
        Me.lblXPath.Text = "XPath"
        '
        'cbRequired
        '
        Me.cbRequired.AutoSize = True
        Me.cbRequired.Location = New System.Drawing.Point(88, 136)
        Me.cbRequired.Name = "cbRequired"
        Me.cbRequired.Size = New System.Drawing.Size(128, 17)
        Me.cbRequired.TabIndex = 6
        Me.cbRequired.Text = "This Field Is Required"
        '
        'CBCarryover
        '
        Me.CBCarryover.AutoSize = True
        Me.CBCarryover.Location = New System.Drawing.Point(284, 142)
        Me.CBCarryover.Name = "CBCarryover"
        Me.CBCarryover.Size = New System.Drawing.Size(71, 17)
        Me.CBCarryover.TabIndex = 7
        Me.CBCarryover.Text = "Carryover"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 72)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 16)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "Description"
        '
        'TBDescription
        '
        Me.TBDescription.Location = New System.Drawing.Point(88, 72)
        Me.TBDescription.Multiline = True
        Me.TBDescription.Name = "TBDescription"
        Me.TBDescription.Size = New System.Drawing.Size(200, 58)
        Me.TBDescription.TabIndex = 4
        '
        'CBCreateCapLabel
        '
        Me.CBCreateCapLabel.Location = New System.Drawing.Point(294, 38)
        Me.CBCreateCapLabel.Name = "CBCreateCapLabel"
        Me.CBCreateCapLabel.Size = New System.Drawing.Size(88, 16)
        Me.CBCreateCapLabel.TabIndex = 3
        Me.CBCreateCapLabel.Text = "Create Label"
        Me.CBCreateCapLabel.Visible = False
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 40)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 16)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "Caption"
        '
        'TBCaption
        '
        Me.TBCaption.Location = New System.Drawing.Point(88, 40)
        Me.TBCaption.Name = "TBCaption"
        Me.TBCaption.Size = New System.Drawing.Size(200, 20)
        Me.TBCaption.TabIndex = 2
        '
        'MEFieldName
        '
        Me.MEFieldName.AllowExtended = False
        Me.MEFieldName.AllowSpaces = False
        Me.MEFieldName.Location = New System.Drawing.Point(88, 8)
        Me.MEFieldName.Name = "MEFieldName"
        Me.MEFieldName.Size = New System.Drawing.Size(198, 20)
        Me.MEFieldName.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "Field Name"
        '
        'BtnCaptionEqual
        '
        Me.BtnCaptionEqual.Location = New System.Drawing.Point(292, 8)
        Me.BtnCaptionEqual.Name = "BtnCaptionEqual"
        Me.BtnCaptionEqual.Size = New System.Drawing.Size(80, 24)
        Me.BtnCaptionEqual.TabIndex = 1
        Me.BtnCaptionEqual.Text = "Set Caption"
        '
        'TPLayout
        '
        Me.TPLayout.Controls.Add(Me.units4)
        Me.TPLayout.Controls.Add(Me.cbAutoGap)
        Me.TPLayout.Controls.Add(Me.lblGaps)
        Me.TPLayout.Controls.Add(Me.tbRowsGap)
        Me.TPLayout.Controls.Add(Me.tbColumnsGap)
        Me.TPLayout.Controls.Add(Me.units3)
        Me.TPLayout.Controls.Add(Me.CBResetLayout)
        Me.TPLayout.Controls.Add(Me.CBDownThenAcross)
        Me.TPLayout.Controls.Add(Me.LBRows)
        Me.TPLayout.Controls.Add(Me.LBCols)
        Me.TPLayout.Controls.Add(Me.TBRows)
        Me.TPLayout.Controls.Add(Me.TBCols)
        Me.TPLayout.Controls.Add(Me.AddCustomTypeButton)
        Me.TPLayout.Controls.Add(Me.CBMutex)
        Me.TPLayout.Controls.Add(Me.BtnDown)
        Me.TPLayout.Controls.Add(Me.BtnUp)
        Me.TPLayout.Controls.Add(Me.DGCheckboxes)
        Me.TPLayout.Controls.Add(Me.Label7)
        Me.TPLayout.Controls.Add(Me.CBStyle)
        Me.TPLayout.Controls.Add(Me.GroupBox1)
        Me.TPLayout.Location = New System.Drawing.Point(4, 22)
        Me.TPLayout.Name = "TPLayout"
        Me.TPLayout.Size = New System.Drawing.Size(392, 430)
        Me.TPLayout.TabIndex = 0
        Me.TPLayout.Text = "Layout"
        Me.TPLayout.Visible = False
        '
        'units4
        '
        Me.units4.Location = New System.Drawing.Point(234, 161)
        Me.units4.Name = "units4"
        Me.units4.Size = New System.Drawing.Size(38, 16)
        Me.units4.TabIndex = 13
        Me.units4.Text = "units"
        '
        'cbAutoGap
        '
        Me.cbAutoGap.Checked = True
        Me.cbAutoGap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbAutoGap.Location = New System.Drawing.Point(45, 161)
        Me.cbAutoGap.Name = "cbAutoGap"
        Me.cbAutoGap.Size = New System.Drawing.Size(49, 16)
        Me.cbAutoGap.TabIndex = 9
        Me.cbAutoGap.Text = "Auto"
        '
        'lblGaps
        '
        Me.lblGaps.Location = New System.Drawing.Point(8, 162)
        Me.lblGaps.Name = "lblGaps"
        Me.lblGaps.Size = New System.Drawing.Size(64, 16)
        Me.lblGaps.TabIndex = 8
        Me.lblGaps.Text = "Gaps"
        '
        'tbRowsGap
        '
        Me.tbRowsGap.Enabled = False
        Me.tbRowsGap.Location = New System.Drawing.Point(188, 162)
        Me.tbRowsGap.Name = "tbRowsGap"
        Me.tbRowsGap.Size = New System.Drawing.Size(40, 20)
        Me.tbRowsGap.TabIndex = 12
        '
        'tbColumnsGap
        '
        Me.tbColumnsGap.Enabled = False
        Me.tbColumnsGap.Location = New System.Drawing.Point(98, 162)
        Me.tbColumnsGap.Name = "tbColumnsGap"
        Me.tbColumnsGap.Size = New System.Drawing.Size(40, 20)
        Me.tbColumnsGap.TabIndex = 10
        '
        'units3
        '
        Me.units3.Location = New System.Drawing.Point(144, 161)
        Me.units3.Name = "units3"
        Me.units3.Size = New System.Drawing.Size(38, 16)
        Me.units3.TabIndex = 11
        Me.units3.Text = "units"
        '
        'CBResetLayout
        '
        Me.CBResetLayout.Location = New System.Drawing.Point(8, 114)
        Me.CBResetLayout.Name = "CBResetLayout"
        Me.CBResetLayout.Size = New System.Drawing.Size(152, 16)
        Me.CBResetLayout.TabIndex = 2
        Me.CBResetLayout.Text = "Reset current layout"
        '
        'CBDownThenAcross
        '
        Me.CBDownThenAcross.Checked = True
        Me.CBDownThenAcross.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBDownThenAcross.Location = New System.Drawing.Point(239, 135)
        Me.CBDownThenAcross.Name = "CBDownThenAcross"
        Me.CBDownThenAcross.Size = New System.Drawing.Size(120, 16)
        Me.CBDownThenAcross.TabIndex = 7
        Me.CBDownThenAcross.Text = "Down, then across"
        '
        'LBRows
        '
        Me.LBRows.Location = New System.Drawing.Point(147, 135)
        Me.LBRows.Name = "LBRows"
        Me.LBRows.Size = New System.Drawing.Size(42, 20)
        Me.LBRows.TabIndex = 5
        Me.LBRows.Text = "Rows"
        '
        'LBCols
        '
        Me.LBCols.Location = New System.Drawing.Point(40, 135)
        Me.LBCols.Name = "LBCols"
        Me.LBCols.Size = New System.Drawing.Size(55, 16)
        Me.LBCols.TabIndex = 3
        Me.LBCols.Text = "Columns"
        '
        'TBRows
        '
        Me.TBRows.Location = New System.Drawing.Point(188, 135)
        Me.TBRows.Name = "TBRows"
        Me.TBRows.Size = New System.Drawing.Size(40, 20)
        Me.TBRows.TabIndex = 6
        '
        'TBCols
        '
        Me.TBCols.Location = New System.Drawing.Point(97, 135)
        Me.TBCols.Name = "TBCols"
        Me.TBCols.Size = New System.Drawing.Size(40, 20)
        Me.TBCols.TabIndex = 4
        Me.TBCols.Text = "1"
        '
        'AddCustomTypeButton
        '
        Me.AddCustomTypeButton.Location = New System.Drawing.Point(96, 81)
        Me.AddCustomTypeButton.Name = "AddCustomTypeButton"
        Me.AddCustomTypeButton.Size = New System.Drawing.Size(120, 24)
        Me.AddCustomTypeButton.TabIndex = 1
        Me.AddCustomTypeButton.Text = "Add To Custom List"
        '
        'CBMutex
        '
        Me.CBMutex.Location = New System.Drawing.Point(264, 199)
        Me.CBMutex.Name = "CBMutex"
        Me.CBMutex.Size = New System.Drawing.Size(96, 19)
        Me.CBMutex.TabIndex = 16
        Me.CBMutex.Text = "Single Choice"
        '
        'BtnDown
        '
        Me.BtnDown.Enabled = False
        Me.BtnDown.Image = CType(resources.GetObject("BtnDown.Image"), System.Drawing.Image)
        Me.BtnDown.Location = New System.Drawing.Point(357, 262)
        Me.BtnDown.Name = "BtnDown"
        Me.BtnDown.Size = New System.Drawing.Size(32, 32)
        Me.BtnDown.TabIndex = 19
        '
        'BtnUp
        '
        Me.BtnUp.Enabled = False
        Me.BtnUp.Image = CType(resources.GetObject("BtnUp.Image"), System.Drawing.Image)
        Me.BtnUp.Location = New System.Drawing.Point(357, 224)
        Me.BtnUp.Name = "BtnUp"
        Me.BtnUp.Size = New System.Drawing.Size(32, 32)
        Me.BtnUp.TabIndex = 18
        '
        'DGCheckboxes
        '
        Me.DGCheckboxes.AllowSorting = False
        Me.DGCheckboxes.CaptionVisible = False
        Me.DGCheckboxes.DataMember = ""
        Me.DGCheckboxes.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGCheckboxes.Location = New System.Drawing.Point(8, 224)
        Me.DGCheckboxes.Name = "DGCheckboxes"
        Me.DGCheckboxes.Size = New System.Drawing.Size(343, 203)
        Me.DGCheckboxes.TabIndex = 17
        Me.DGCheckboxes.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DGTSCheckboxes})
        '
        'DGTSCheckboxes
        '
        Me.DGTSCheckboxes.AllowSorting = False
        Me.DGTSCheckboxes.DataGrid = Me.DGCheckboxes
        Me.DGTSCheckboxes.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DGCSValue, Me.DGTSCaption, Me.DGTSShowCaption, Me.DGTSDefaultValue})
        Me.DGTSCheckboxes.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGTSCheckboxes.MappingName = "Checkboxes"
        '
        'DGCSValue
        '
        Me.DGCSValue.Format = ""
        Me.DGCSValue.FormatInfo = Nothing
        Me.DGCSValue.HeaderText = "Value"
        Me.DGCSValue.MappingName = "Value"
        Me.DGCSValue.NullText = ""
        Me.DGCSValue.Width = 110
        '
        'DGTSCaption
        '
        Me.DGTSCaption.Format = ""
        Me.DGTSCaption.FormatInfo = Nothing
        Me.DGTSCaption.HeaderText = "Caption"
        Me.DGTSCaption.MappingName = "Caption"
        Me.DGTSCaption.NullText = ""
        Me.DGTSCaption.Width = 110
        '
        'DGTSShowCaption
        '
        Me.DGTSShowCaption.AllowNull = False
        Me.DGTSShowCaption.HeaderText = "Show?"
        Me.DGTSShowCaption.MappingName = "ShowCaption"
        Me.DGTSShowCaption.NullValue = "True"
        Me.DGTSShowCaption.Width = 41
        '
        'DGTSDefaultValue
        '
        Me.DGTSDefaultValue.AllowNull = False
        Me.DGTSDefaultValue.HeaderText = "Default?"
        Me.DGTSDefaultValue.MappingName = "DefaultValue"
        Me.DGTSDefaultValue.NullValue = "True"
        Me.DGTSDefaultValue.Width = 75
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 194)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 16)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Style"
        '
        'CBStyle
        '
        Me.CBStyle.Items.AddRange(New Object() {"Rectangles", "Circles", "Underlines", "Brackets", "Rounded Rectangles", "Triangles", "Pentagons", "Hexagons", "Octagons", "Stars"})
        Me.CBStyle.Location = New System.Drawing.Point(52, 194)
        Me.CBStyle.MaxDropDownItems = 10
        Me.CBStyle.Name = "CBStyle"
        Me.CBStyle.Size = New System.Drawing.Size(206, 21)
        Me.CBStyle.TabIndex = 15
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.units2)
        Me.GroupBox1.Controls.Add(Me.TBInset)
        Me.GroupBox1.Controls.Add(Me.TBSizeY)
        Me.GroupBox1.Controls.Add(Me.TBSizeX)
        Me.GroupBox1.Controls.Add(Me.units1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TypeButton)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 106)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Geometry"
        '
        'units2
        '
        Me.units2.Location = New System.Drawing.Point(142, 52)
        Me.units2.Name = "units2"
        Me.units2.Size = New System.Drawing.Size(38, 23)
        Me.units2.TabIndex = 7
        Me.units2.Text = "units"
        '
        'TBInset
        '
        Me.TBInset.Location = New System.Drawing.Point(88, 52)
        Me.TBInset.Name = "TBInset"
        Me.TBInset.Size = New System.Drawing.Size(48, 20)
        Me.TBInset.TabIndex = 6
        '
        'TBSizeY
        '
        Me.TBSizeY.Location = New System.Drawing.Point(160, 24)
        Me.TBSizeY.Name = "TBSizeY"
        Me.TBSizeY.Size = New System.Drawing.Size(48, 20)
        Me.TBSizeY.TabIndex = 2
        '
        'TBSizeX
        '
        Me.TBSizeX.Location = New System.Drawing.Point(88, 24)
        Me.TBSizeX.Name = "TBSizeX"
        Me.TBSizeX.Size = New System.Drawing.Size(48, 20)
        Me.TBSizeX.TabIndex = 1
        '
        'units1
        '
        Me.units1.Location = New System.Drawing.Point(216, 24)
        Me.units1.Name = "units1"
        Me.units1.Size = New System.Drawing.Size(64, 16)
        Me.units1.TabIndex = 3
        Me.units1.Text = "units"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Inset"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Size"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(144, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(8, 16)
        Me.Label1.TabIndex = 110
        Me.Label1.Text = "x"
        '
        'TypeButton
        '
        Me.TypeButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.TypeButton.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.TypeButton.Location = New System.Drawing.Point(288, 24)
        Me.TypeButton.Name = "TypeButton"
        Me.TypeButton.Size = New System.Drawing.Size(24, 24)
        Me.TypeButton.TabIndex = 4
        Me.TypeButton.Text = "►"
        '
        'TPWebLayout
        '
        Me.TPWebLayout.BackColor = System.Drawing.SystemColors.Control
        Me.TPWebLayout.Controls.Add(Me.columnWidth)
        Me.TPWebLayout.Controls.Add(Me.Label13)
        Me.TPWebLayout.Controls.Add(Me.columnNumber)
        Me.TPWebLayout.Controls.Add(Me.Label14)
        Me.TPWebLayout.Controls.Add(Me.rowHeight)
        Me.TPWebLayout.Controls.Add(Me.Label15)
        Me.TPWebLayout.Controls.Add(Me.rowNumber)
        Me.TPWebLayout.Controls.Add(Me.Label16)
        Me.TPWebLayout.Controls.Add(Me.CBWebCollapseOnEntry)
        Me.TPWebLayout.Controls.Add(Me.lblCollapse)
        Me.TPWebLayout.Controls.Add(Me.CBWebGroup)
        Me.TPWebLayout.Controls.Add(Me.CBWebCaptionDisplay)
        Me.TPWebLayout.Controls.Add(Me.Label8)
        Me.TPWebLayout.Controls.Add(Me.CBWebDescriptionDisplay)
        Me.TPWebLayout.Controls.Add(Me.Label9)
        Me.TPWebLayout.Controls.Add(Me.TBWebDescription)
        Me.TPWebLayout.Controls.Add(Me.Label12)
        Me.TPWebLayout.Controls.Add(Me.cbInitialWebState)
        Me.TPWebLayout.Controls.Add(Me.lblInitialState)
        Me.TPWebLayout.Controls.Add(Me.lblWebGroup)
        Me.TPWebLayout.Location = New System.Drawing.Point(4, 22)
        Me.TPWebLayout.Name = "TPWebLayout"
        Me.TPWebLayout.Padding = New System.Windows.Forms.Padding(3)
        Me.TPWebLayout.Size = New System.Drawing.Size(392, 430)
        Me.TPWebLayout.TabIndex = 6
        Me.TPWebLayout.Text = "Mobile Layout"
        '
        'columnWidth
        '
        Me.columnWidth.Location = New System.Drawing.Point(267, 59)
        Me.columnWidth.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.columnWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.columnWidth.Name = "columnWidth"
        Me.columnWidth.Size = New System.Drawing.Size(72, 20)
        Me.columnWidth.TabIndex = 9
        Me.columnWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(188, 59)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(73, 13)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "Column Width"
        '
        'columnNumber
        '
        Me.columnNumber.Location = New System.Drawing.Point(110, 59)
        Me.columnNumber.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.columnNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.columnNumber.Name = "columnNumber"
        Me.columnNumber.Size = New System.Drawing.Size(72, 20)
        Me.columnNumber.TabIndex = 7
        Me.columnNumber.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 59)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(42, 13)
        Me.Label14.TabIndex = 6
        Me.Label14.Text = "Column"
        '
        'rowHeight
        '
        Me.rowHeight.Location = New System.Drawing.Point(267, 33)
        Me.rowHeight.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.rowHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.rowHeight.Name = "rowHeight"
        Me.rowHeight.Size = New System.Drawing.Size(72, 20)
        Me.rowHeight.TabIndex = 5
        Me.rowHeight.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(188, 33)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 13)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "Row Height"
        '
        'rowNumber
        '
        Me.rowNumber.Location = New System.Drawing.Point(110, 33)
        Me.rowNumber.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.rowNumber.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.rowNumber.Name = "rowNumber"
        Me.rowNumber.Size = New System.Drawing.Size(72, 20)
        Me.rowNumber.TabIndex = 3
        Me.rowNumber.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 33)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(29, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Row"
        '
        'CBWebCollapseOnEntry
        '
        Me.CBWebCollapseOnEntry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBWebCollapseOnEntry.FormattingEnabled = True
        Me.CBWebCollapseOnEntry.Items.AddRange(New Object() {"Yes", "No"})
        Me.CBWebCollapseOnEntry.Location = New System.Drawing.Point(110, 256)
        Me.CBWebCollapseOnEntry.Name = "CBWebCollapseOnEntry"
        Me.CBWebCollapseOnEntry.Size = New System.Drawing.Size(138, 21)
        Me.CBWebCollapseOnEntry.TabIndex = 19
        '
        'lblCollapse
        '
        Me.lblCollapse.AutoSize = True
        Me.lblCollapse.Location = New System.Drawing.Point(6, 253)
        Me.lblCollapse.Name = "lblCollapse"
        Me.lblCollapse.Size = New System.Drawing.Size(89, 13)
        Me.lblCollapse.TabIndex = 18
        Me.lblCollapse.Text = "Collapse on Entry"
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
        Me.CBWebCaptionDisplay.Location = New System.Drawing.Point(110, 85)
        Me.CBWebCaptionDisplay.Name = "CBWebCaptionDisplay"
        Me.CBWebCaptionDisplay.Size = New System.Drawing.Size(138, 21)
        Me.CBWebCaptionDisplay.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 85)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 13)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Caption Display"
        '
        'CBWebDescriptionDisplay
        '
        Me.CBWebDescriptionDisplay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBWebDescriptionDisplay.FormattingEnabled = True
        Me.CBWebDescriptionDisplay.Items.AddRange(New Object() {"Above Field", "Below Field"})
        Me.CBWebDescriptionDisplay.Location = New System.Drawing.Point(110, 199)
        Me.CBWebDescriptionDisplay.Name = "CBWebDescriptionDisplay"
        Me.CBWebDescriptionDisplay.Size = New System.Drawing.Size(138, 21)
        Me.CBWebDescriptionDisplay.TabIndex = 15
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 199)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(98, 13)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Instructions Display"
        '
        'TBWebDescription
        '
        Me.TBWebDescription.Location = New System.Drawing.Point(110, 112)
        Me.TBWebDescription.Multiline = True
        Me.TBWebDescription.Name = "TBWebDescription"
        Me.TBWebDescription.Size = New System.Drawing.Size(268, 81)
        Me.TBWebDescription.TabIndex = 13
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 112)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(61, 13)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "Instructions"
        '
        'cbInitialWebState
        '
        Me.cbInitialWebState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbInitialWebState.FormattingEnabled = True
        Me.cbInitialWebState.Items.AddRange(New Object() {"Expanded When No Data", "Never Expanded", "Always Expanded"})
        Me.cbInitialWebState.Location = New System.Drawing.Point(110, 229)
        Me.cbInitialWebState.Name = "cbInitialWebState"
        Me.cbInitialWebState.Size = New System.Drawing.Size(184, 21)
        Me.cbInitialWebState.TabIndex = 17
        '
        'lblInitialState
        '
        Me.lblInitialState.AutoSize = True
        Me.lblInitialState.Location = New System.Drawing.Point(6, 229)
        Me.lblInitialState.Name = "lblInitialState"
        Me.lblInitialState.Size = New System.Drawing.Size(59, 13)
        Me.lblInitialState.TabIndex = 16
        Me.lblInitialState.Text = "Initial State"
        '
        'lblWebGroup
        '
        Me.lblWebGroup.AutoSize = True
        Me.lblWebGroup.Location = New System.Drawing.Point(6, 6)
        Me.lblWebGroup.Name = "lblWebGroup"
        Me.lblWebGroup.Size = New System.Drawing.Size(43, 13)
        Me.lblWebGroup.TabIndex = 0
        Me.lblWebGroup.Text = "Section"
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
        Me.UcFeedback1.Location = New System.Drawing.Point(24, 8)
        Me.UcFeedback1.Name = "UcFeedback1"
        Me.UcFeedback1.Size = New System.Drawing.Size(320, 392)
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
        Me.UcBusinessRules1.Location = New System.Drawing.Point(8, 8)
        Me.UcBusinessRules1.Name = "UcBusinessRules1"
        Me.UcBusinessRules1.Size = New System.Drawing.Size(352, 392)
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
        Me.TPLock.TabIndex = 5
        Me.TPLock.Text = "Lock"
        '
        'cbLockResizeThisField
        '
        Me.cbLockResizeThisField.AutoSize = True
        Me.cbLockResizeThisField.Location = New System.Drawing.Point(38, 121)
        Me.cbLockResizeThisField.Name = "cbLockResizeThisField"
        Me.cbLockResizeThisField.Size = New System.Drawing.Size(162, 17)
        Me.cbLockResizeThisField.TabIndex = 35
        Me.cbLockResizeThisField.Text = "Lock ability to resize this field"
        Me.cbLockResizeThisField.UseVisualStyleBackColor = True
        '
        'cbLockDeleteThisField
        '
        Me.cbLockDeleteThisField.AutoSize = True
        Me.cbLockDeleteThisField.Location = New System.Drawing.Point(38, 166)
        Me.cbLockDeleteThisField.Name = "cbLockDeleteThisField"
        Me.cbLockDeleteThisField.Size = New System.Drawing.Size(164, 17)
        Me.cbLockDeleteThisField.TabIndex = 34
        Me.cbLockDeleteThisField.Text = "Lock ability to delete this field"
        Me.cbLockDeleteThisField.UseVisualStyleBackColor = True
        '
        'cbLockMoveThisField
        '
        Me.cbLockMoveThisField.AutoSize = True
        Me.cbLockMoveThisField.Location = New System.Drawing.Point(38, 98)
        Me.cbLockMoveThisField.Name = "cbLockMoveThisField"
        Me.cbLockMoveThisField.Size = New System.Drawing.Size(161, 17)
        Me.cbLockMoveThisField.TabIndex = 32
        Me.cbLockMoveThisField.Text = "Lock ability to move this field"
        Me.cbLockMoveThisField.UseVisualStyleBackColor = True
        '
        'cbLockEditThisField
        '
        Me.cbLockEditThisField.AutoSize = True
        Me.cbLockEditThisField.Location = New System.Drawing.Point(38, 143)
        Me.cbLockEditThisField.Name = "cbLockEditThisField"
        Me.cbLockEditThisField.Size = New System.Drawing.Size(152, 17)
        Me.cbLockEditThisField.TabIndex = 33
        Me.cbLockEditThisField.Text = "Lock ability to edit this field"
        Me.cbLockEditThisField.UseVisualStyleBackColor = True
        '
        'btnConfirmPassword
        '
        Me.btnConfirmPassword.Location = New System.Drawing.Point(195, 52)
        Me.btnConfirmPassword.Name = "btnConfirmPassword"
        Me.btnConfirmPassword.Size = New System.Drawing.Size(108, 23)
        Me.btnConfirmPassword.TabIndex = 31
        Me.btnConfirmPassword.Text = "Confirm Password"
        Me.btnConfirmPassword.UseVisualStyleBackColor = True
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(35, 34)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(53, 13)
        Me.lblPassword.TabIndex = 30
        Me.lblPassword.Text = "Password"
        '
        'tbPassword
        '
        Me.tbPassword.Location = New System.Drawing.Point(38, 52)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(145, 20)
        Me.tbPassword.TabIndex = 29
        Me.tbPassword.UseSystemPasswordChar = True
        '
        'MFCheckboxGroupProp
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
        Me.MinimizeBox = False
        Me.Name = "MFCheckboxGroupProp"
        Me.ShowInTaskbar = False
        Me.Text = "Checkbox Group"
        Me.TabControl1.ResumeLayout(False)
        Me.TPGeneral.ResumeLayout(False)
        Me.TPGeneral.PerformLayout()
        Me.TPLayout.ResumeLayout(False)
        Me.TPLayout.PerformLayout()
        CType(Me.DGCheckboxes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TPWebLayout.ResumeLayout(False)
        Me.TPWebLayout.PerformLayout()
        CType(Me.columnWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.columnNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rowHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rowNumber, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TPFeedback.ResumeLayout(False)
        Me.TPBizrules.ResumeLayout(False)
        Me.TPLock.ResumeLayout(False)
        Me.TPLock.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
