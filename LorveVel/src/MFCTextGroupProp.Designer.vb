Partial Class MFCTextGroupProp
    Inherits System.Windows.Forms.Form

    Friend WithEvents units3 As System.Windows.Forms.Label
    Friend WithEvents tbRowGap As TextBoxNumeric
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents tbRows As TextBoxNumeric
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TPLock As System.Windows.Forms.TabPage
    Friend WithEvents cbLockDeleteThisField As System.Windows.Forms.CheckBox
    Friend WithEvents cbLockMoveThisField As System.Windows.Forms.CheckBox
    Friend WithEvents cbLockEditThisField As System.Windows.Forms.CheckBox
    Friend WithEvents btnConfirmPassword As System.Windows.Forms.Button
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents tbPassword As System.Windows.Forms.TextBox
    Friend WithEvents cbLockResizeThisField As System.Windows.Forms.CheckBox
    Friend WithEvents TPWebLayout As System.Windows.Forms.TabPage
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents CBWebCaptionDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents CBWebDescriptionDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TBWebDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents CBWebGroup As System.Windows.Forms.ComboBox
    Friend WithEvents CBWebCalendarMode As System.Windows.Forms.ComboBox
    Friend WithEvents lblCalendarMode As System.Windows.Forms.Label
    Friend WithEvents CBWebAutoCorrect As System.Windows.Forms.ComboBox
    Friend WithEvents lblAutoCorrect As System.Windows.Forms.Label
    Friend WithEvents CBWebAutoCaps As System.Windows.Forms.ComboBox
    Friend WithEvents lblAutoCaps As System.Windows.Forms.Label
    Friend WithEvents columnWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents columnNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents rowHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents rowNumber As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents cbCalendarType As System.Windows.Forms.ComboBox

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
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents MEFieldName As LorveVel.UCMaskedEdit
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TBCaption As System.Windows.Forms.TextBox
    Friend WithEvents CBCreateCapLabel As System.Windows.Forms.CheckBox
    Friend WithEvents TPLayout As System.Windows.Forms.TabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TBDescription As System.Windows.Forms.TextBox
    Friend WithEvents CBCarryover As System.Windows.Forms.CheckBox
    Friend WithEvents TPBizrules As System.Windows.Forms.TabPage
    Friend WithEvents TPFeedback As System.Windows.Forms.TabPage
    Friend WithEvents TPNotifications As System.Windows.Forms.TabPage
    Friend WithEvents UcFeedback1 As LorveVel.UCFeedback
    Friend WithEvents UcBusinessRules1 As LorveVel.UCBusinessRules
    Friend WithEvents TypeButton As System.Windows.Forms.Button
    Friend WithEvents TypeContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents TemplateContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents AddCustomTypeButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TBCombHeight As TextBoxNumeric
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CBStyle As System.Windows.Forms.ComboBox
    Friend WithEvents TBInset As TextBoxNumeric
    Friend WithEvents TBSizeY As TextBoxNumeric
    Friend WithEvents TBSizeX As TextBoxNumeric
    Friend WithEvents units2 As System.Windows.Forms.Label
    Friend WithEvents units1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnTemplate As System.Windows.Forms.Button
    Friend WithEvents TBCustomTemplate As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents BtnAddTemplate As System.Windows.Forms.Button
    Friend WithEvents MEDateFormat As LorveVel.UCMaskedEdit
    Friend WithEvents LBPrefill As System.Windows.Forms.Label
    Friend WithEvents TPGeneral As System.Windows.Forms.TabPage
    Friend WithEvents BtnCaptionEqual As System.Windows.Forms.Button
    Friend WithEvents CBTreatAsNumber As System.Windows.Forms.CheckBox
    Friend WithEvents CBIncludeTemplateChars As System.Windows.Forms.CheckBox
    Friend WithEvents MEPrefill As LorveVel.UCMaskedEdit
    Friend WithEvents cbRequired As System.Windows.Forms.CheckBox
    Friend WithEvents CBLexicon As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents CBCustomLexicon As System.Windows.Forms.ComboBox
    Friend WithEvents TBXPath As System.Windows.Forms.TextBox
    Friend WithEvents lblXPath As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TPGeneral = New System.Windows.Forms.TabPage()
        Me.TBXPath = New System.Windows.Forms.TextBox()
        Me.lblXPath = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.CBCustomLexicon = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CBLexicon = New System.Windows.Forms.ComboBox()
        Me.cbRequired = New System.Windows.Forms.CheckBox()
        Me.MEPrefill = New LorveVel.UCMaskedEdit()
        Me.LBPrefill = New System.Windows.Forms.Label()
        Me.CBCarryover = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TBDescription = New System.Windows.Forms.TextBox()
        Me.CBCreateCapLabel = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TBCaption = New System.Windows.Forms.TextBox()
        Me.MEFieldName = New LorveVel.UCMaskedEdit()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.BtnCaptionEqual = New System.Windows.Forms.Button()
        Me.TPLayout = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cbCalendarType = New System.Windows.Forms.ComboBox()
        Me.CBIncludeTemplateChars = New System.Windows.Forms.CheckBox()
        Me.CBTreatAsNumber = New System.Windows.Forms.CheckBox()
        Me.MEDateFormat = New LorveVel.UCMaskedEdit()
        Me.BtnTemplate = New System.Windows.Forms.Button()
        Me.TBCustomTemplate = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.BtnAddTemplate = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.units3 = New System.Windows.Forms.Label()
        Me.tbRowGap = New LorveVel.TextBoxNumeric()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.tbRows = New LorveVel.TextBoxNumeric()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TBCombHeight = New LorveVel.TextBoxNumeric()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CBStyle = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TBInset = New LorveVel.TextBoxNumeric()
        Me.TBSizeY = New LorveVel.TextBoxNumeric()
        Me.TBSizeX = New LorveVel.TextBoxNumeric()
        Me.units2 = New System.Windows.Forms.Label()
        Me.units1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AddCustomTypeButton = New System.Windows.Forms.Button()
        Me.TypeButton = New System.Windows.Forms.Button()
        Me.TPWebLayout = New System.Windows.Forms.TabPage()
        Me.columnWidth = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.columnNumber = New System.Windows.Forms.NumericUpDown()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.rowHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.rowNumber = New System.Windows.Forms.NumericUpDown()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.CBWebCalendarMode = New System.Windows.Forms.ComboBox()
        Me.lblCalendarMode = New System.Windows.Forms.Label()
        Me.CBWebAutoCorrect = New System.Windows.Forms.ComboBox()
        Me.lblAutoCorrect = New System.Windows.Forms.Label()
        Me.CBWebAutoCaps = New System.Windows.Forms.ComboBox()
        Me.lblAutoCaps = New System.Windows.Forms.Label()
        Me.CBWebGroup = New System.Windows.Forms.ComboBox()
        Me.CBWebCaptionDisplay = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.CBWebDescriptionDisplay = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TBWebDescription = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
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
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.TypeContextMenu = New System.Windows.Forms.ContextMenu()
        Me.TemplateContextMenu = New System.Windows.Forms.ContextMenu()
        Me.TabControl1.SuspendLayout()
        Me.TPGeneral.SuspendLayout()
        Me.TPLayout.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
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
        Me.TPGeneral.Controls.Add(Me.Label13)
        Me.TPGeneral.Controls.Add(Me.CBCustomLexicon)
        Me.TPGeneral.Controls.Add(Me.Label12)
        Me.TPGeneral.Controls.Add(Me.CBLexicon)
        Me.TPGeneral.Controls.Add(Me.cbRequired)
        Me.TPGeneral.Controls.Add(Me.MEPrefill)
        Me.TPGeneral.Controls.Add(Me.LBPrefill)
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
        Me.TBXPath.Location = New System.Drawing.Point(88, 255)
        Me.TBXPath.Name = "TBXPath"
        Me.TBXPath.Size = New System.Drawing.Size(200, 20)
        Me.TBXPath.TabIndex = 9
        '
        'lblXPath
        '
        Me.lblXPath.Location = New System.Drawing.Point(8, 255)
        Me.lblXPath.Name = "lblXPath"
        Me.lblXPath.Size = New System.Drawing.Size(72, 16)
        Me.lblXPath.TabIndex = 49
        Me.lblXPath.Text = "XPath"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 228)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(72, 16)
        Me.Label13.TabIndex = 47
        Me.Label13.Text = "Custom"
        '
        'CBCustomLexicon
        '
        Me.CBCustomLexicon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBCustomLexicon.Enabled = False
        Me.CBCustomLexicon.Location = New System.Drawing.Point(88, 228)
        Me.CBCustomLexicon.Name = "CBCustomLexicon"
        Me.CBCustomLexicon.Size = New System.Drawing.Size(184, 21)
        Me.CBCustomLexicon.TabIndex = 11
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 196)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(72, 16)
        Me.Label12.TabIndex = 45
        Me.Label12.Text = "Lexicon"
        '
        'CBLexicon
        '
        Me.CBLexicon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBLexicon.Items.AddRange(New Object() {"None", "City", "Country", "Date", "Email", "First Name", "Free", "Last Name", "Nationality", "Number", "Phone Number", "Price", "Time", "URL", "US State", "US State Abbreviation", "Zipcode", "Custom"})
        Me.CBLexicon.Location = New System.Drawing.Point(88, 196)
        Me.CBLexicon.MaxDropDownItems = 19
        Me.CBLexicon.Name = "CBLexicon"
        Me.CBLexicon.Size = New System.Drawing.Size(184, 21)
        Me.CBLexicon.TabIndex = 10
        '
        'cbRequired
        '
        Me.cbRequired.Location = New System.Drawing.Point(88, 161)
        Me.cbRequired.Name = "cbRequired"
        Me.cbRequired.Size = New System.Drawing.Size(136, 24)
        Me.cbRequired.TabIndex = 8
        Me.cbRequired.Text = "This Field Is Required"
        '
        'MEPrefill
        '
        Me.MEPrefill.AllowExtended = False
        Me.MEPrefill.AllowSpaces = False
        Me.MEPrefill.Location = New System.Drawing.Point(88, 136)
        Me.MEPrefill.Name = "MEPrefill"
        Me.MEPrefill.Size = New System.Drawing.Size(200, 24)
        Me.MEPrefill.TabIndex = 6
        '
        'LBPrefill
        '
        Me.LBPrefill.Location = New System.Drawing.Point(8, 136)
        Me.LBPrefill.Name = "LBPrefill"
        Me.LBPrefill.Size = New System.Drawing.Size(72, 16)
        Me.LBPrefill.TabIndex = 39
        Me.LBPrefill.Text = "Prefill"
        '
        'CBCarryover
        '
        Me.CBCarryover.Location = New System.Drawing.Point(294, 163)
        Me.CBCarryover.Name = "CBCarryover"
        Me.CBCarryover.Size = New System.Drawing.Size(82, 20)
        Me.CBCarryover.TabIndex = 7
        Me.CBCarryover.Text = "Carryover"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 66)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 16)
        Me.Label11.TabIndex = 37
        Me.Label11.Text = "Description"
        '
        'TBDescription
        '
        Me.TBDescription.Location = New System.Drawing.Point(88, 66)
        Me.TBDescription.Multiline = True
        Me.TBDescription.Name = "TBDescription"
        Me.TBDescription.Size = New System.Drawing.Size(200, 64)
        Me.TBDescription.TabIndex = 4
        '
        'CBCreateCapLabel
        '
        Me.CBCreateCapLabel.Location = New System.Drawing.Point(296, 40)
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
        Me.MEFieldName.Size = New System.Drawing.Size(200, 20)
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
        Me.BtnCaptionEqual.Location = New System.Drawing.Point(296, 8)
        Me.BtnCaptionEqual.Name = "BtnCaptionEqual"
        Me.BtnCaptionEqual.Size = New System.Drawing.Size(80, 24)
        Me.BtnCaptionEqual.TabIndex = 1
        Me.BtnCaptionEqual.Text = "Set Caption"
        '
        'TPLayout
        '
        Me.TPLayout.Controls.Add(Me.GroupBox3)
        Me.TPLayout.Controls.Add(Me.GroupBox2)
        Me.TPLayout.Controls.Add(Me.GroupBox1)
        Me.TPLayout.Location = New System.Drawing.Point(4, 22)
        Me.TPLayout.Name = "TPLayout"
        Me.TPLayout.Size = New System.Drawing.Size(392, 430)
        Me.TPLayout.TabIndex = 0
        Me.TPLayout.Text = "Layout"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbCalendarType)
        Me.GroupBox3.Controls.Add(Me.CBIncludeTemplateChars)
        Me.GroupBox3.Controls.Add(Me.CBTreatAsNumber)
        Me.GroupBox3.Controls.Add(Me.MEDateFormat)
        Me.GroupBox3.Controls.Add(Me.BtnTemplate)
        Me.GroupBox3.Controls.Add(Me.TBCustomTemplate)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.BtnAddTemplate)
        Me.GroupBox3.Location = New System.Drawing.Point(32, 241)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(320, 159)
        Me.GroupBox3.TabIndex = 41
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Template"
        '
        'cbCalendarType
        '
        Me.cbCalendarType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCalendarType.FormattingEnabled = True
        Me.cbCalendarType.Items.AddRange(New Object() {"Picker", "Drumroll"})
        Me.cbCalendarType.Location = New System.Drawing.Point(245, 52)
        Me.cbCalendarType.Name = "cbCalendarType"
        Me.cbCalendarType.Size = New System.Drawing.Size(69, 21)
        Me.cbCalendarType.TabIndex = 5
        Me.cbCalendarType.Visible = False
        '
        'CBIncludeTemplateChars
        '
        Me.CBIncludeTemplateChars.Enabled = False
        Me.CBIncludeTemplateChars.Location = New System.Drawing.Point(88, 108)
        Me.CBIncludeTemplateChars.Name = "CBIncludeTemplateChars"
        Me.CBIncludeTemplateChars.Size = New System.Drawing.Size(216, 16)
        Me.CBIncludeTemplateChars.TabIndex = 7
        Me.CBIncludeTemplateChars.Text = "Include Template Characters in Value"
        '
        'CBTreatAsNumber
        '
        Me.CBTreatAsNumber.Enabled = False
        Me.CBTreatAsNumber.Location = New System.Drawing.Point(88, 84)
        Me.CBTreatAsNumber.Name = "CBTreatAsNumber"
        Me.CBTreatAsNumber.Size = New System.Drawing.Size(160, 16)
        Me.CBTreatAsNumber.TabIndex = 6
        Me.CBTreatAsNumber.Text = "Treat as Number"
        '
        'MEDateFormat
        '
        Me.MEDateFormat.AllowExtended = False
        Me.MEDateFormat.AllowSpaces = False
        Me.MEDateFormat.Location = New System.Drawing.Point(88, 52)
        Me.MEDateFormat.Name = "MEDateFormat"
        Me.MEDateFormat.Size = New System.Drawing.Size(148, 24)
        Me.MEDateFormat.TabIndex = 4
        '
        'BtnTemplate
        '
        Me.BtnTemplate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnTemplate.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.BtnTemplate.Location = New System.Drawing.Point(280, 20)
        Me.BtnTemplate.Name = "BtnTemplate"
        Me.BtnTemplate.Size = New System.Drawing.Size(24, 24)
        Me.BtnTemplate.TabIndex = 2
        Me.BtnTemplate.Text = "►"
        '
        'TBCustomTemplate
        '
        Me.TBCustomTemplate.Location = New System.Drawing.Point(88, 20)
        Me.TBCustomTemplate.Name = "TBCustomTemplate"
        Me.TBCustomTemplate.Size = New System.Drawing.Size(184, 20)
        Me.TBCustomTemplate.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 52)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Date Format"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 16)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Template"
        '
        'BtnAddTemplate
        '
        Me.BtnAddTemplate.Location = New System.Drawing.Point(88, 129)
        Me.BtnAddTemplate.Name = "BtnAddTemplate"
        Me.BtnAddTemplate.Size = New System.Drawing.Size(120, 24)
        Me.BtnAddTemplate.TabIndex = 8
        Me.BtnAddTemplate.Text = "Add to Custom List"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.units3)
        Me.GroupBox2.Controls.Add(Me.tbRowGap)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.tbRows)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.TBCombHeight)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.CBStyle)
        Me.GroupBox2.Location = New System.Drawing.Point(32, 120)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(320, 115)
        Me.GroupBox2.TabIndex = 40
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Style"
        '
        'units3
        '
        Me.units3.Location = New System.Drawing.Point(242, 89)
        Me.units3.Name = "units3"
        Me.units3.Size = New System.Drawing.Size(56, 16)
        Me.units3.TabIndex = 20
        Me.units3.Text = "units"
        '
        'tbRowGap
        '
        Me.tbRowGap.Location = New System.Drawing.Point(188, 89)
        Me.tbRowGap.Name = "tbRowGap"
        Me.tbRowGap.Size = New System.Drawing.Size(48, 20)
        Me.tbRowGap.TabIndex = 26
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(152, 89)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(40, 16)
        Me.Label15.TabIndex = 27
        Me.Label15.Text = "Gap"
        '
        'tbRows
        '
        Me.tbRows.Location = New System.Drawing.Point(88, 89)
        Me.tbRows.Name = "tbRows"
        Me.tbRows.Size = New System.Drawing.Size(48, 20)
        Me.tbRows.TabIndex = 24
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(16, 89)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(72, 16)
        Me.Label14.TabIndex = 25
        Me.Label14.Text = "Rows"
        '
        'TBCombHeight
        '
        Me.TBCombHeight.Location = New System.Drawing.Point(88, 56)
        Me.TBCombHeight.Name = "TBCombHeight"
        Me.TBCombHeight.Size = New System.Drawing.Size(48, 20)
        Me.TBCombHeight.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(152, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 16)
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "%"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 56)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "Comb Height"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 16)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Style"
        '
        'CBStyle
        '
        Me.CBStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBStyle.Items.AddRange(New Object() {"Boxes", "Rounded Boxes", "Comb, lower", "Comb, upper and lower", "Ellipses"})
        Me.CBStyle.Location = New System.Drawing.Point(88, 24)
        Me.CBStyle.Name = "CBStyle"
        Me.CBStyle.Size = New System.Drawing.Size(184, 21)
        Me.CBStyle.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TBInset)
        Me.GroupBox1.Controls.Add(Me.TBSizeY)
        Me.GroupBox1.Controls.Add(Me.TBSizeX)
        Me.GroupBox1.Controls.Add(Me.units2)
        Me.GroupBox1.Controls.Add(Me.units1)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.AddCustomTypeButton)
        Me.GroupBox1.Controls.Add(Me.TypeButton)
        Me.GroupBox1.Location = New System.Drawing.Point(32, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 112)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Geometry"
        '
        'TBInset
        '
        Me.TBInset.Location = New System.Drawing.Point(88, 56)
        Me.TBInset.Name = "TBInset"
        Me.TBInset.Size = New System.Drawing.Size(48, 20)
        Me.TBInset.TabIndex = 3
        '
        'TBSizeY
        '
        Me.TBSizeY.Location = New System.Drawing.Point(160, 24)
        Me.TBSizeY.Name = "TBSizeY"
        Me.TBSizeY.Size = New System.Drawing.Size(48, 20)
        Me.TBSizeY.TabIndex = 1
        '
        'TBSizeX
        '
        Me.TBSizeX.Location = New System.Drawing.Point(88, 24)
        Me.TBSizeX.Name = "TBSizeX"
        Me.TBSizeX.Size = New System.Drawing.Size(48, 20)
        Me.TBSizeX.TabIndex = 0
        '
        'units2
        '
        Me.units2.Location = New System.Drawing.Point(144, 56)
        Me.units2.Name = "units2"
        Me.units2.Size = New System.Drawing.Size(48, 16)
        Me.units2.TabIndex = 19
        Me.units2.Text = "units"
        '
        'units1
        '
        Me.units1.Location = New System.Drawing.Point(216, 24)
        Me.units1.Name = "units1"
        Me.units1.Size = New System.Drawing.Size(56, 16)
        Me.units1.TabIndex = 18
        Me.units1.Text = "units"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Inset"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 16)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Size"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(144, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(8, 16)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "x"
        '
        'AddCustomTypeButton
        '
        Me.AddCustomTypeButton.Location = New System.Drawing.Point(88, 80)
        Me.AddCustomTypeButton.Name = "AddCustomTypeButton"
        Me.AddCustomTypeButton.Size = New System.Drawing.Size(120, 24)
        Me.AddCustomTypeButton.TabIndex = 4
        Me.AddCustomTypeButton.Text = "Add to Custom List"
        '
        'TypeButton
        '
        Me.TypeButton.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.TypeButton.Font = New System.Drawing.Font("Arial", 9.75!)
        Me.TypeButton.Location = New System.Drawing.Point(280, 24)
        Me.TypeButton.Name = "TypeButton"
        Me.TypeButton.Size = New System.Drawing.Size(24, 24)
        Me.TypeButton.TabIndex = 2
        Me.TypeButton.Text = "►"
        '
        'TPWebLayout
        '
        Me.TPWebLayout.BackColor = System.Drawing.SystemColors.Control
        Me.TPWebLayout.Controls.Add(Me.columnWidth)
        Me.TPWebLayout.Controls.Add(Me.Label20)
        Me.TPWebLayout.Controls.Add(Me.columnNumber)
        Me.TPWebLayout.Controls.Add(Me.Label21)
        Me.TPWebLayout.Controls.Add(Me.rowHeight)
        Me.TPWebLayout.Controls.Add(Me.Label24)
        Me.TPWebLayout.Controls.Add(Me.rowNumber)
        Me.TPWebLayout.Controls.Add(Me.Label25)
        Me.TPWebLayout.Controls.Add(Me.CBWebCalendarMode)
        Me.TPWebLayout.Controls.Add(Me.lblCalendarMode)
        Me.TPWebLayout.Controls.Add(Me.CBWebAutoCorrect)
        Me.TPWebLayout.Controls.Add(Me.lblAutoCorrect)
        Me.TPWebLayout.Controls.Add(Me.CBWebAutoCaps)
        Me.TPWebLayout.Controls.Add(Me.lblAutoCaps)
        Me.TPWebLayout.Controls.Add(Me.CBWebGroup)
        Me.TPWebLayout.Controls.Add(Me.CBWebCaptionDisplay)
        Me.TPWebLayout.Controls.Add(Me.Label17)
        Me.TPWebLayout.Controls.Add(Me.CBWebDescriptionDisplay)
        Me.TPWebLayout.Controls.Add(Me.Label18)
        Me.TPWebLayout.Controls.Add(Me.TBWebDescription)
        Me.TPWebLayout.Controls.Add(Me.Label19)
        Me.TPWebLayout.Controls.Add(Me.Label16)
        Me.TPWebLayout.Location = New System.Drawing.Point(4, 22)
        Me.TPWebLayout.Name = "TPWebLayout"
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
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(188, 59)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(73, 13)
        Me.Label20.TabIndex = 8
        Me.Label20.Text = "Column Width"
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
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(6, 59)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(42, 13)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "Column"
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
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(188, 33)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(63, 13)
        Me.Label24.TabIndex = 4
        Me.Label24.Text = "Row Height"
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
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(6, 33)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(29, 13)
        Me.Label25.TabIndex = 2
        Me.Label25.Text = "Row"
        '
        'CBWebCalendarMode
        '
        Me.CBWebCalendarMode.AutoCompleteCustomSource.AddRange(New String() {"Display Calendar Icon", "Hide Calendar Icon"})
        Me.CBWebCalendarMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBWebCalendarMode.FormattingEnabled = True
        Me.CBWebCalendarMode.Items.AddRange(New Object() {"Display Calendar Icon", "Hide Calendar Icon"})
        Me.CBWebCalendarMode.Location = New System.Drawing.Point(110, 289)
        Me.CBWebCalendarMode.Name = "CBWebCalendarMode"
        Me.CBWebCalendarMode.Size = New System.Drawing.Size(138, 21)
        Me.CBWebCalendarMode.TabIndex = 21
        '
        'lblCalendarMode
        '
        Me.lblCalendarMode.Location = New System.Drawing.Point(6, 289)
        Me.lblCalendarMode.Name = "lblCalendarMode"
        Me.lblCalendarMode.Size = New System.Drawing.Size(98, 30)
        Me.lblCalendarMode.TabIndex = 20
        Me.lblCalendarMode.Text = "Calendar Mode"
        '
        'CBWebAutoCorrect
        '
        Me.CBWebAutoCorrect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBWebAutoCorrect.FormattingEnabled = True
        Me.CBWebAutoCorrect.Items.AddRange(New Object() {"Yes", "No"})
        Me.CBWebAutoCorrect.Location = New System.Drawing.Point(110, 259)
        Me.CBWebAutoCorrect.Name = "CBWebAutoCorrect"
        Me.CBWebAutoCorrect.Size = New System.Drawing.Size(138, 21)
        Me.CBWebAutoCorrect.TabIndex = 19
        '
        'lblAutoCorrect
        '
        Me.lblAutoCorrect.Location = New System.Drawing.Point(6, 259)
        Me.lblAutoCorrect.Name = "lblAutoCorrect"
        Me.lblAutoCorrect.Size = New System.Drawing.Size(98, 30)
        Me.lblAutoCorrect.TabIndex = 18
        Me.lblAutoCorrect.Text = "Enable Auto Correction"
        '
        'CBWebAutoCaps
        '
        Me.CBWebAutoCaps.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBWebAutoCaps.FormattingEnabled = True
        Me.CBWebAutoCaps.Items.AddRange(New Object() {"Yes", "No"})
        Me.CBWebAutoCaps.Location = New System.Drawing.Point(110, 229)
        Me.CBWebAutoCaps.Name = "CBWebAutoCaps"
        Me.CBWebAutoCaps.Size = New System.Drawing.Size(138, 21)
        Me.CBWebAutoCaps.TabIndex = 17
        '
        'lblAutoCaps
        '
        Me.lblAutoCaps.Location = New System.Drawing.Point(6, 229)
        Me.lblAutoCaps.Name = "lblAutoCaps"
        Me.lblAutoCaps.Size = New System.Drawing.Size(98, 30)
        Me.lblAutoCaps.TabIndex = 16
        Me.lblAutoCaps.Text = "Enable Auto Capitalization"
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
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(6, 85)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(98, 18)
        Me.Label17.TabIndex = 10
        Me.Label17.Text = "Caption Display"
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
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 199)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(98, 13)
        Me.Label18.TabIndex = 14
        Me.Label18.Text = "Instructions Display"
        '
        'TBWebDescription
        '
        Me.TBWebDescription.Location = New System.Drawing.Point(110, 112)
        Me.TBWebDescription.Multiline = True
        Me.TBWebDescription.Name = "TBWebDescription"
        Me.TBWebDescription.Size = New System.Drawing.Size(268, 81)
        Me.TBWebDescription.TabIndex = 13
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 112)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(61, 13)
        Me.Label19.TabIndex = 12
        Me.Label19.Text = "Instructions"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 6)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(43, 13)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "Section"
        '
        'TPFeedback
        '
        Me.TPFeedback.Controls.Add(Me.UcFeedback1)
        Me.TPFeedback.Location = New System.Drawing.Point(4, 22)
        Me.TPFeedback.Name = "TPFeedback"
        Me.TPFeedback.Size = New System.Drawing.Size(392, 430)
        Me.TPFeedback.TabIndex = 3
        Me.TPFeedback.Text = "Feedback"
        '
        'UcFeedback1
        '
        Me.UcFeedback1.Location = New System.Drawing.Point(32, 8)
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
        '
        'UcBusinessRules1
        '
        Me.UcBusinessRules1.Location = New System.Drawing.Point(16, 8)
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
        Me.cbLockResizeThisField.Location = New System.Drawing.Point(44, 137)
        Me.cbLockResizeThisField.Name = "cbLockResizeThisField"
        Me.cbLockResizeThisField.Size = New System.Drawing.Size(162, 17)
        Me.cbLockResizeThisField.TabIndex = 29
        Me.cbLockResizeThisField.Text = "Lock ability to resize this field"
        Me.cbLockResizeThisField.UseVisualStyleBackColor = True
        '
        'cbLockDeleteThisField
        '
        Me.cbLockDeleteThisField.AutoSize = True
        Me.cbLockDeleteThisField.Location = New System.Drawing.Point(44, 183)
        Me.cbLockDeleteThisField.Name = "cbLockDeleteThisField"
        Me.cbLockDeleteThisField.Size = New System.Drawing.Size(164, 17)
        Me.cbLockDeleteThisField.TabIndex = 28
        Me.cbLockDeleteThisField.Text = "Lock ability to delete this field"
        Me.cbLockDeleteThisField.UseVisualStyleBackColor = True
        '
        'cbLockMoveThisField
        '
        Me.cbLockMoveThisField.AutoSize = True
        Me.cbLockMoveThisField.Location = New System.Drawing.Point(44, 114)
        Me.cbLockMoveThisField.Name = "cbLockMoveThisField"
        Me.cbLockMoveThisField.Size = New System.Drawing.Size(161, 17)
        Me.cbLockMoveThisField.TabIndex = 26
        Me.cbLockMoveThisField.Text = "Lock ability to move this field"
        Me.cbLockMoveThisField.UseVisualStyleBackColor = True
        '
        'cbLockEditThisField
        '
        Me.cbLockEditThisField.AutoSize = True
        Me.cbLockEditThisField.Location = New System.Drawing.Point(44, 160)
        Me.cbLockEditThisField.Name = "cbLockEditThisField"
        Me.cbLockEditThisField.Size = New System.Drawing.Size(152, 17)
        Me.cbLockEditThisField.TabIndex = 27
        Me.cbLockEditThisField.Text = "Lock ability to edit this field"
        Me.cbLockEditThisField.UseVisualStyleBackColor = True
        '
        'btnConfirmPassword
        '
        Me.btnConfirmPassword.Location = New System.Drawing.Point(201, 46)
        Me.btnConfirmPassword.Name = "btnConfirmPassword"
        Me.btnConfirmPassword.Size = New System.Drawing.Size(108, 23)
        Me.btnConfirmPassword.TabIndex = 25
        Me.btnConfirmPassword.Text = "Confirm Password"
        Me.btnConfirmPassword.UseVisualStyleBackColor = True
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(41, 28)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(53, 13)
        Me.lblPassword.TabIndex = 24
        Me.lblPassword.Text = "Password"
        '
        'tbPassword
        '
        Me.tbPassword.Location = New System.Drawing.Point(44, 46)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(145, 20)
        Me.tbPassword.TabIndex = 23
        Me.tbPassword.UseSystemPasswordChar = True
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(226, 470)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(88, 32)
        Me.BtnOK.TabIndex = 1
        Me.BtnOK.Text = "OK"
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(320, 470)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(88, 32)
        Me.BtnCancel.TabIndex = 2
        Me.BtnCancel.Text = "&Cancel"
        '
        'MFCTextGroupProp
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
        Me.Name = "MFCTextGroupProp"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Text Field"
        Me.TabControl1.ResumeLayout(False)
        Me.TPGeneral.ResumeLayout(False)
        Me.TPGeneral.PerformLayout()
        Me.TPLayout.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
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
