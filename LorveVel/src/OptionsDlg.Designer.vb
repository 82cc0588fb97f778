<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OptionsDlg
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

	Friend WithEvents BtnCancel As System.Windows.Forms.Button
	Friend WithEvents BtnOK As System.Windows.Forms.Button
	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
	Friend WithEvents CBBGRes72 As System.Windows.Forms.CheckBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents CBBGRes96 As System.Windows.Forms.CheckBox
	Friend WithEvents CBBGRes125 As System.Windows.Forms.CheckBox
	Friend WithEvents CBBGRes200 As System.Windows.Forms.CheckBox
	Friend WithEvents CBBGRes300 As System.Windows.Forms.CheckBox
	Friend WithEvents CBBGRes600 As System.Windows.Forms.CheckBox
	Friend WithEvents CBBGRes150 As System.Windows.Forms.CheckBox
	Friend WithEvents CBBracketHighlighting As System.Windows.Forms.CheckBox
	Friend WithEvents CBLineMod As System.Windows.Forms.CheckBox
	Friend WithEvents CBWSTabs As System.Windows.Forms.CheckBox
	Friend WithEvents CBWSSpaces As System.Windows.Forms.CheckBox
	Friend WithEvents LBWhitespace As System.Windows.Forms.Label
	Friend WithEvents CBWSLineEnds As System.Windows.Forms.CheckBox
	Friend WithEvents CBIndentationGuides As System.Windows.Forms.CheckBox
	Friend WithEvents CBLineNumbers As System.Windows.Forms.CheckBox
	Friend WithEvents CBEmptyPDFs As System.Windows.Forms.CheckBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents CBDebug As System.Windows.Forms.CheckBox
	Friend WithEvents TBHTMLFormAction As System.Windows.Forms.TextBox
	Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents CBAutoExceptions As System.Windows.Forms.CheckBox
	Friend WithEvents CBAutoCorrect As System.Windows.Forms.CheckBox
	Friend WithEvents CBCorrectCapsLock As System.Windows.Forms.CheckBox
	Friend WithEvents CBCapitalizeFirstLetter As System.Windows.Forms.CheckBox
	Friend WithEvents CBCorrect2InitialCaps As System.Windows.Forms.CheckBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents CBIgnoreNumbers As System.Windows.Forms.CheckBox
	Friend WithEvents CBIgnoreInternet As System.Windows.Forms.CheckBox
	Friend WithEvents CBIgnoreUppercase As System.Windows.Forms.CheckBox
	Friend WithEvents cbAutoSave As System.Windows.Forms.CheckBox
	Friend WithEvents tbAutoSaveInterval As LorveVel.TextBoxNumeric
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents rbVSNet As System.Windows.Forms.RadioButton
	Friend WithEvents rbInternal As System.Windows.Forms.RadioButton
	Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
	Friend WithEvents btnChangePODPrinter As System.Windows.Forms.Button
	Friend WithEvents lblPODPrinter As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbAutoSaveInterval = New LorveVel.TextBoxNumeric()
        Me.cbAutoSave = New System.Windows.Forms.CheckBox()
        Me.CBDebug = New System.Windows.Forms.CheckBox()
        Me.CBBGRes150 = New System.Windows.Forms.CheckBox()
        Me.CBBGRes600 = New System.Windows.Forms.CheckBox()
        Me.CBBGRes300 = New System.Windows.Forms.CheckBox()
        Me.CBBGRes200 = New System.Windows.Forms.CheckBox()
        Me.CBBGRes125 = New System.Windows.Forms.CheckBox()
        Me.CBBGRes96 = New System.Windows.Forms.CheckBox()
        Me.CBBGRes72 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.rbVSNet = New System.Windows.Forms.RadioButton()
        Me.rbInternal = New System.Windows.Forms.RadioButton()
        Me.CBBracketHighlighting = New System.Windows.Forms.CheckBox()
        Me.CBLineMod = New System.Windows.Forms.CheckBox()
        Me.CBWSTabs = New System.Windows.Forms.CheckBox()
        Me.CBWSSpaces = New System.Windows.Forms.CheckBox()
        Me.LBWhitespace = New System.Windows.Forms.Label()
        Me.CBWSLineEnds = New System.Windows.Forms.CheckBox()
        Me.CBIndentationGuides = New System.Windows.Forms.CheckBox()
        Me.CBLineNumbers = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TBHTMLFormAction = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CBEmptyPDFs = New System.Windows.Forms.CheckBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CBIgnoreNumbers = New System.Windows.Forms.CheckBox()
        Me.CBIgnoreInternet = New System.Windows.Forms.CheckBox()
        Me.CBIgnoreUppercase = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CBAutoExceptions = New System.Windows.Forms.CheckBox()
        Me.CBAutoCorrect = New System.Windows.Forms.CheckBox()
        Me.CBCorrectCapsLock = New System.Windows.Forms.CheckBox()
        Me.CBCapitalizeFirstLetter = New System.Windows.Forms.CheckBox()
        Me.CBCorrect2InitialCaps = New System.Windows.Forms.CheckBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.btnChangePODPrinter = New System.Windows.Forms.Button()
        Me.lblPODPrinter = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(344, 336)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(64, 32)
        Me.BtnCancel.TabIndex = 5
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnOK
        '
        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.Location = New System.Drawing.Point(272, 336)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(64, 32)
        Me.BtnOK.TabIndex = 4
        Me.BtnOK.Text = "OK"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(400, 320)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.tbAutoSaveInterval)
        Me.TabPage1.Controls.Add(Me.cbAutoSave)
        Me.TabPage1.Controls.Add(Me.CBDebug)
        Me.TabPage1.Controls.Add(Me.CBBGRes150)
        Me.TabPage1.Controls.Add(Me.CBBGRes600)
        Me.TabPage1.Controls.Add(Me.CBBGRes300)
        Me.TabPage1.Controls.Add(Me.CBBGRes200)
        Me.TabPage1.Controls.Add(Me.CBBGRes125)
        Me.TabPage1.Controls.Add(Me.CBBGRes96)
        Me.TabPage1.Controls.Add(Me.CBBGRes72)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(392, 294)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(168, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "minutes"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(48, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Save every"
        '
        'tbAutoSaveInterval
        '
        Me.tbAutoSaveInterval.Enabled = False
        Me.tbAutoSaveInterval.Location = New System.Drawing.Point(120, 120)
        Me.tbAutoSaveInterval.Name = "tbAutoSaveInterval"
        Me.tbAutoSaveInterval.Size = New System.Drawing.Size(32, 20)
        Me.tbAutoSaveInterval.TabIndex = 9
        '
        'cbAutoSave
        '
        Me.cbAutoSave.Location = New System.Drawing.Point(16, 96)
        Me.cbAutoSave.Name = "cbAutoSave"
        Me.cbAutoSave.Size = New System.Drawing.Size(160, 24)
        Me.cbAutoSave.TabIndex = 8
        Me.cbAutoSave.Text = "Enable auto-save"
        '
        'CBDebug
        '
        Me.CBDebug.Location = New System.Drawing.Point(24, 160)
        Me.CBDebug.Name = "CBDebug"
        Me.CBDebug.Size = New System.Drawing.Size(160, 24)
        Me.CBDebug.TabIndex = 7
        Me.CBDebug.Text = "Enable debugging console"
        Me.CBDebug.Visible = False
        '
        'CBBGRes150
        '
        Me.CBBGRes150.Location = New System.Drawing.Point(248, 32)
        Me.CBBGRes150.Name = "CBBGRes150"
        Me.CBBGRes150.Size = New System.Drawing.Size(72, 24)
        Me.CBBGRes150.TabIndex = 3
        Me.CBBGRes150.Text = "150 dpi"
        '
        'CBBGRes600
        '
        Me.CBBGRes600.Location = New System.Drawing.Point(168, 56)
        Me.CBBGRes600.Name = "CBBGRes600"
        Me.CBBGRes600.Size = New System.Drawing.Size(72, 24)
        Me.CBBGRes600.TabIndex = 6
        Me.CBBGRes600.Text = "600 dpi"
        '
        'CBBGRes300
        '
        Me.CBBGRes300.Location = New System.Drawing.Point(96, 56)
        Me.CBBGRes300.Name = "CBBGRes300"
        Me.CBBGRes300.Size = New System.Drawing.Size(72, 24)
        Me.CBBGRes300.TabIndex = 5
        Me.CBBGRes300.Text = "300 dpi"
        '
        'CBBGRes200
        '
        Me.CBBGRes200.Location = New System.Drawing.Point(24, 56)
        Me.CBBGRes200.Name = "CBBGRes200"
        Me.CBBGRes200.Size = New System.Drawing.Size(72, 24)
        Me.CBBGRes200.TabIndex = 4
        Me.CBBGRes200.Text = "200 dpi"
        '
        'CBBGRes125
        '
        Me.CBBGRes125.Location = New System.Drawing.Point(168, 32)
        Me.CBBGRes125.Name = "CBBGRes125"
        Me.CBBGRes125.Size = New System.Drawing.Size(72, 24)
        Me.CBBGRes125.TabIndex = 2
        Me.CBBGRes125.Text = "125 dpi"
        '
        'CBBGRes96
        '
        Me.CBBGRes96.Location = New System.Drawing.Point(96, 32)
        Me.CBBGRes96.Name = "CBBGRes96"
        Me.CBBGRes96.Size = New System.Drawing.Size(72, 24)
        Me.CBBGRes96.TabIndex = 1
        Me.CBBGRes96.Text = "96 dpi"
        '
        'CBBGRes72
        '
        Me.CBBGRes72.Location = New System.Drawing.Point(24, 32)
        Me.CBBGRes72.Name = "CBBGRes72"
        Me.CBBGRes72.Size = New System.Drawing.Size(72, 24)
        Me.CBBGRes72.TabIndex = 0
        Me.CBBGRes72.Text = "72 dpi"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(256, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Default Background Image Resolutions"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.rbVSNet)
        Me.TabPage3.Controls.Add(Me.rbInternal)
        Me.TabPage3.Controls.Add(Me.CBBracketHighlighting)
        Me.TabPage3.Controls.Add(Me.CBLineMod)
        Me.TabPage3.Controls.Add(Me.CBWSTabs)
        Me.TabPage3.Controls.Add(Me.CBWSSpaces)
        Me.TabPage3.Controls.Add(Me.LBWhitespace)
        Me.TabPage3.Controls.Add(Me.CBWSLineEnds)
        Me.TabPage3.Controls.Add(Me.CBIndentationGuides)
        Me.TabPage3.Controls.Add(Me.CBLineNumbers)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(392, 294)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Script Editor"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'rbVSNet
        '
        Me.rbVSNet.AutoSize = True
        Me.rbVSNet.Location = New System.Drawing.Point(9, 45)
        Me.rbVSNet.Name = "rbVSNet"
        Me.rbVSNet.Size = New System.Drawing.Size(135, 17)
        Me.rbVSNet.TabIndex = 19
        Me.rbVSNet.TabStop = True
        Me.rbVSNet.Text = "Use Visual Studio 2015 or 2013"
        Me.rbVSNet.UseVisualStyleBackColor = True
        '
        'rbInternal
        '
        Me.rbInternal.AutoSize = True
        Me.rbInternal.Location = New System.Drawing.Point(9, 10)
        Me.rbInternal.Name = "rbInternal"
        Me.rbInternal.Size = New System.Drawing.Size(142, 17)
        Me.rbInternal.TabIndex = 18
        Me.rbInternal.TabStop = True
        Me.rbInternal.Text = "Use Internal Script Editor"
        Me.rbInternal.UseVisualStyleBackColor = True
        '
        'CBBracketHighlighting
        '
        Me.CBBracketHighlighting.Location = New System.Drawing.Point(30, 201)
        Me.CBBracketHighlighting.Name = "CBBracketHighlighting"
        Me.CBBracketHighlighting.Size = New System.Drawing.Size(208, 19)
        Me.CBBracketHighlighting.TabIndex = 17
        Me.CBBracketHighlighting.Text = "Bracket highlighting"
        Me.CBBracketHighlighting.Visible = False
        '
        'CBLineMod
        '
        Me.CBLineMod.Location = New System.Drawing.Point(30, 177)
        Me.CBLineMod.Name = "CBLineMod"
        Me.CBLineMod.Size = New System.Drawing.Size(208, 25)
        Me.CBLineMod.TabIndex = 16
        Me.CBLineMod.Text = "Line modification marking"
        Me.CBLineMod.Visible = False
        '
        'CBWSTabs
        '
        Me.CBWSTabs.Location = New System.Drawing.Point(54, 153)
        Me.CBWSTabs.Name = "CBWSTabs"
        Me.CBWSTabs.Size = New System.Drawing.Size(208, 16)
        Me.CBWSTabs.TabIndex = 15
        Me.CBWSTabs.Text = "Tabs"
        Me.CBWSTabs.Visible = False
        '
        'CBWSSpaces
        '
        Me.CBWSSpaces.Location = New System.Drawing.Point(54, 129)
        Me.CBWSSpaces.Name = "CBWSSpaces"
        Me.CBWSSpaces.Size = New System.Drawing.Size(208, 16)
        Me.CBWSSpaces.TabIndex = 14
        Me.CBWSSpaces.Text = "Spaces"
        Me.CBWSSpaces.Visible = False
        '
        'LBWhitespace
        '
        Me.LBWhitespace.Location = New System.Drawing.Point(46, 81)
        Me.LBWhitespace.Name = "LBWhitespace"
        Me.LBWhitespace.Size = New System.Drawing.Size(160, 24)
        Me.LBWhitespace.TabIndex = 13
        Me.LBWhitespace.Text = "Whitespace visible:"
        Me.LBWhitespace.Visible = False
        '
        'CBWSLineEnds
        '
        Me.CBWSLineEnds.Location = New System.Drawing.Point(54, 105)
        Me.CBWSLineEnds.Name = "CBWSLineEnds"
        Me.CBWSLineEnds.Size = New System.Drawing.Size(208, 16)
        Me.CBWSLineEnds.TabIndex = 12
        Me.CBWSLineEnds.Text = "Line ends"
        Me.CBWSLineEnds.Visible = False
        '
        'CBIndentationGuides
        '
        Me.CBIndentationGuides.Location = New System.Drawing.Point(30, 57)
        Me.CBIndentationGuides.Name = "CBIndentationGuides"
        Me.CBIndentationGuides.Size = New System.Drawing.Size(208, 16)
        Me.CBIndentationGuides.TabIndex = 11
        Me.CBIndentationGuides.Text = "Indentation guides"
        Me.CBIndentationGuides.Visible = False
        '
        'CBLineNumbers
        '
        Me.CBLineNumbers.Location = New System.Drawing.Point(30, 33)
        Me.CBLineNumbers.Name = "CBLineNumbers"
        Me.CBLineNumbers.Size = New System.Drawing.Size(208, 16)
        Me.CBLineNumbers.TabIndex = 10
        Me.CBLineNumbers.Text = "Line numbers"
        Me.CBLineNumbers.Visible = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.TBHTMLFormAction)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.CBEmptyPDFs)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(392, 294)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Export"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TBHTMLFormAction
        '
        Me.TBHTMLFormAction.Location = New System.Drawing.Point(24, 72)
        Me.TBHTMLFormAction.Name = "TBHTMLFormAction"
        Me.TBHTMLFormAction.Size = New System.Drawing.Size(352, 20)
        Me.TBHTMLFormAction.TabIndex = 13
        Me.TBHTMLFormAction.Text = "TBHTMLFormAction"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 23)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "HTML form action URL"
        '
        'CBEmptyPDFs
        '
        Me.CBEmptyPDFs.Location = New System.Drawing.Point(24, 24)
        Me.CBEmptyPDFs.Name = "CBEmptyPDFs"
        Me.CBEmptyPDFs.Size = New System.Drawing.Size(208, 16)
        Me.CBEmptyPDFs.TabIndex = 11
        Me.CBEmptyPDFs.Text = "Generate PDFs with no background"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        Me.TabPage4.Controls.Add(Me.GroupBox1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(392, 294)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Spell Checking"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CBIgnoreNumbers)
        Me.GroupBox2.Controls.Add(Me.CBIgnoreInternet)
        Me.GroupBox2.Controls.Add(Me.CBIgnoreUppercase)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(360, 104)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Spell Checking"
        '
        'CBIgnoreNumbers
        '
        Me.CBIgnoreNumbers.Location = New System.Drawing.Point(16, 68)
        Me.CBIgnoreNumbers.Name = "CBIgnoreNumbers"
        Me.CBIgnoreNumbers.Size = New System.Drawing.Size(208, 16)
        Me.CBIgnoreNumbers.TabIndex = 2
        Me.CBIgnoreNumbers.Text = "Ignore words with numbers"
        '
        'CBIgnoreInternet
        '
        Me.CBIgnoreInternet.Location = New System.Drawing.Point(16, 44)
        Me.CBIgnoreInternet.Name = "CBIgnoreInternet"
        Me.CBIgnoreInternet.Size = New System.Drawing.Size(208, 16)
        Me.CBIgnoreInternet.TabIndex = 1
        Me.CBIgnoreInternet.Text = "Ignore internet addresses"
        '
        'CBIgnoreUppercase
        '
        Me.CBIgnoreUppercase.Location = New System.Drawing.Point(16, 20)
        Me.CBIgnoreUppercase.Name = "CBIgnoreUppercase"
        Me.CBIgnoreUppercase.Size = New System.Drawing.Size(208, 16)
        Me.CBIgnoreUppercase.TabIndex = 0
        Me.CBIgnoreUppercase.Text = "Ignore words in uppercase"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CBAutoExceptions)
        Me.GroupBox1.Controls.Add(Me.CBAutoCorrect)
        Me.GroupBox1.Controls.Add(Me.CBCorrectCapsLock)
        Me.GroupBox1.Controls.Add(Me.CBCapitalizeFirstLetter)
        Me.GroupBox1.Controls.Add(Me.CBCorrect2InitialCaps)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(360, 152)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Auto Correction"
        '
        'CBAutoExceptions
        '
        Me.CBAutoExceptions.Location = New System.Drawing.Point(16, 120)
        Me.CBAutoExceptions.Name = "CBAutoExceptions"
        Me.CBAutoExceptions.Size = New System.Drawing.Size(208, 16)
        Me.CBAutoExceptions.TabIndex = 4
        Me.CBAutoExceptions.Text = "Automatically add to exceptions list"
        '
        'CBAutoCorrect
        '
        Me.CBAutoCorrect.Location = New System.Drawing.Point(16, 24)
        Me.CBAutoCorrect.Name = "CBAutoCorrect"
        Me.CBAutoCorrect.Size = New System.Drawing.Size(208, 16)
        Me.CBAutoCorrect.TabIndex = 0
        Me.CBAutoCorrect.Text = "Auto correction on"
        '
        'CBCorrectCapsLock
        '
        Me.CBCorrectCapsLock.Location = New System.Drawing.Point(16, 96)
        Me.CBCorrectCapsLock.Name = "CBCorrectCapsLock"
        Me.CBCorrectCapsLock.Size = New System.Drawing.Size(208, 16)
        Me.CBCorrectCapsLock.TabIndex = 3
        Me.CBCorrectCapsLock.Text = "Correct accidental use of caps lock"
        '
        'CBCapitalizeFirstLetter
        '
        Me.CBCapitalizeFirstLetter.Location = New System.Drawing.Point(16, 72)
        Me.CBCapitalizeFirstLetter.Name = "CBCapitalizeFirstLetter"
        Me.CBCapitalizeFirstLetter.Size = New System.Drawing.Size(208, 16)
        Me.CBCapitalizeFirstLetter.TabIndex = 2
        Me.CBCapitalizeFirstLetter.Text = "Capitalize first letter of sentences"
        '
        'CBCorrect2InitialCaps
        '
        Me.CBCorrect2InitialCaps.Location = New System.Drawing.Point(16, 48)
        Me.CBCorrect2InitialCaps.Name = "CBCorrect2InitialCaps"
        Me.CBCorrect2InitialCaps.Size = New System.Drawing.Size(208, 16)
        Me.CBCorrect2InitialCaps.TabIndex = 1
        Me.CBCorrect2InitialCaps.Text = "Correct TWo INitial CApitals"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.btnChangePODPrinter)
        Me.TabPage5.Controls.Add(Me.lblPODPrinter)
        Me.TabPage5.Controls.Add(Me.Label5)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(392, 294)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Print on Demand"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'btnChangePODPrinter
        '
        Me.btnChangePODPrinter.Location = New System.Drawing.Point(6, 52)
        Me.btnChangePODPrinter.Name = "btnChangePODPrinter"
        Me.btnChangePODPrinter.Size = New System.Drawing.Size(75, 23)
        Me.btnChangePODPrinter.TabIndex = 4
        Me.btnChangePODPrinter.Text = "Change "
        Me.btnChangePODPrinter.UseVisualStyleBackColor = True
        '
        'lblPODPrinter
        '
        Me.lblPODPrinter.Location = New System.Drawing.Point(18, 28)
        Me.lblPODPrinter.Name = "lblPODPrinter"
        Me.lblPODPrinter.Size = New System.Drawing.Size(371, 18)
        Me.lblPODPrinter.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(3, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(153, 18)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Print on Demand EPS Printer"
        '
        'OptionsDlg
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(418, 376)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "OptionsDlg"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
