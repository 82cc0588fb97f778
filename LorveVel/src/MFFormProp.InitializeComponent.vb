Imports System.ComponentModel
Imports System.IO
Imports System.Resources
Imports System.Threading
Imports System.Runtime.InteropServices

Imports LorveVel.Utilities
Imports TalroVel.ElroVel.Server

Partial Public Class MFFormProp
	Inherits System.Windows.Forms.Form

	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MFFormProp))
		Me.BtnCancel = New System.Windows.Forms.Button()
		Me.BtnOK = New System.Windows.Forms.Button()
		Me.TPGeneral = New System.Windows.Forms.TabPage()
		Me.cbWebSVG = New System.Windows.Forms.CheckBox()
		Me.CBBGRes150 = New System.Windows.Forms.CheckBox()
		Me.CBBGRes600 = New System.Windows.Forms.CheckBox()
		Me.CBBGRes300 = New System.Windows.Forms.CheckBox()
		Me.CBBGRes200 = New System.Windows.Forms.CheckBox()
		Me.CBBGRes125 = New System.Windows.Forms.CheckBox()
		Me.CBBGRes96 = New System.Windows.Forms.CheckBox()
		Me.CBBGRes72 = New System.Windows.Forms.CheckBox()
		Me.Label12 = New System.Windows.Forms.Label()
		Me.CBSystemVersion = New System.Windows.Forms.ComboBox()
		Me.LBSystemVersion = New System.Windows.Forms.Label()
		Me.LBCustomSizeX = New System.Windows.Forms.Label()
		Me.LBCustomSizeUnits = New System.Windows.Forms.Label()
		Me.CBCustomSize = New System.Windows.Forms.CheckBox()
		Me.CBDescriptor = New System.Windows.Forms.ComboBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.TBDescription = New System.Windows.Forms.TextBox()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.TBName = New System.Windows.Forms.TextBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.TPDatapath = New System.Windows.Forms.TabPage()
		Me.TPBusinessRule = New System.Windows.Forms.TabPage()
		Me.TPAnoto = New System.Windows.Forms.TabPage()
		Me.cbPOD = New System.Windows.Forms.CheckBox()
		Me.LBAnotoEndOct4 = New System.Windows.Forms.Label()
		Me.LBAnotoEndOct3 = New System.Windows.Forms.Label()
		Me.LBAnotoEndOct2 = New System.Windows.Forms.Label()
		Me.LBAnotoEndOct1 = New System.Windows.Forms.Label()
		Me.LBAnotoBeginOct3 = New System.Windows.Forms.Label()
		Me.LBAnotoBeginOct2 = New System.Windows.Forms.Label()
		Me.LBAnotoBeginOct1 = New System.Windows.Forms.Label()
		Me.GBAnotoCache = New System.Windows.Forms.GroupBox()
		Me.CBFlushPattern = New System.Windows.Forms.ComboBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.TBCacheName = New System.Windows.Forms.TextBox()
		Me.CBCacheAnotoInk = New System.Windows.Forms.CheckBox()
		Me.BtnGeneratePS = New System.Windows.Forms.Button()
		Me.btnAddOALFile = New System.Windows.Forms.Button()
		Me.BtnAddLicenseFile = New System.Windows.Forms.Button()
		Me.CBNotebookMode = New System.Windows.Forms.CheckBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.BtnDelete = New System.Windows.Forms.Button()
		Me.BtnAddPadFile = New System.Windows.Forms.Button()
		Me.LBAnotoInfo = New System.Windows.Forms.ListBox()
		Me.Label32 = New System.Windows.Forms.Label()
		Me.Label31 = New System.Windows.Forms.Label()
		Me.TPSecurity = New System.Windows.Forms.TabPage()
		Me.CBAllowErase = New System.Windows.Forms.CheckBox()
		Me.CBAuthOnFinish = New System.Windows.Forms.CheckBox()
		Me.CBAuthOnStart = New System.Windows.Forms.CheckBox()
		Me.CBAuthType = New System.Windows.Forms.ComboBox()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.CBHTTPS = New System.Windows.Forms.ComboBox()
		Me.Label20 = New System.Windows.Forms.Label()
		Me.TPSessions = New System.Windows.Forms.TabPage()
		Me.CBPicklistExpired = New System.Windows.Forms.ComboBox()
		Me.lblPicklistExpired = New System.Windows.Forms.Label()
		Me.CBAutoAnotoInk = New System.Windows.Forms.ComboBox()
		Me.lblAutoAnotoInk = New System.Windows.Forms.Label()
		Me.CBSharedSessions = New System.Windows.Forms.CheckBox()
		Me.TabControl1 = New System.Windows.Forms.TabControl()
		Me.tpSubforms = New System.Windows.Forms.TabPage()
		Me.TPAttachments = New System.Windows.Forms.TabPage()
		Me.TPLexica = New System.Windows.Forms.TabPage()
		Me.LBLexiconType = New System.Windows.Forms.Label()
		Me.LBLexiconName = New System.Windows.Forms.Label()
		Me.TBLexiconName = New System.Windows.Forms.TextBox()
		Me.CBLexiconType = New System.Windows.Forms.ComboBox()
		Me.LBLexicon = New System.Windows.Forms.Label()
		Me.TBLexicon = New System.Windows.Forms.TextBox()
		Me.BtnDelLexicon = New System.Windows.Forms.Button()
		Me.BtnAddLexicon = New System.Windows.Forms.Button()
		Me.LBLexica = New System.Windows.Forms.ListBox()
		Me.TPAdvanced = New System.Windows.Forms.TabPage()
		Me.cbPrecompile = New System.Windows.Forms.CheckBox()
		Me.lblScriptAssembliesPath = New System.Windows.Forms.Label()
		Me.TBScriptAssemblyPath = New System.Windows.Forms.TextBox()
		Me.lblCompilerOptions = New System.Windows.Forms.Label()
		Me.TBCompilerOptions = New System.Windows.Forms.TextBox()
		Me.CBBarcodeStopChar = New System.Windows.Forms.ComboBox()
		Me.LBBarcode = New System.Windows.Forms.Label()
		Me.CBBarcodeStartChar = New System.Windows.Forms.ComboBox()
		Me.LBRecoThreshold = New System.Windows.Forms.Label()
		Me.CBRelease = New System.Windows.Forms.CheckBox()
		Me.lblRelease = New System.Windows.Forms.Label()
		Me.DTRelease = New System.Windows.Forms.DateTimePicker()
		Me.TPExtensions = New System.Windows.Forms.TabPage()
		Me.tpFormLock = New System.Windows.Forms.TabPage()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.tcFormLock = New System.Windows.Forms.TabControl()
		Me.tpFormGeneral = New System.Windows.Forms.TabPage()
		Me.cbLockBGImageResolutions = New System.Windows.Forms.CheckBox()
		Me.cbLockCustomPageSize = New System.Windows.Forms.CheckBox()
		Me.cbLockFormDescriptor = New System.Windows.Forms.CheckBox()
		Me.cbLockFormRevision = New System.Windows.Forms.CheckBox()
		Me.cbLockFormName = New System.Windows.Forms.CheckBox()
		Me.cbLockFormID = New System.Windows.Forms.CheckBox()
		Me.cbLockFormDescription = New System.Windows.Forms.CheckBox()
		Me.tpFormDatapath = New System.Windows.Forms.TabPage()
		Me.cbLockEditCurrentDatapaths = New System.Windows.Forms.CheckBox()
		Me.cbLockRemoveDatapath = New System.Windows.Forms.CheckBox()
		Me.cbLockAddDatapath = New System.Windows.Forms.CheckBox()
		Me.tpFormAnoto = New System.Windows.Forms.TabPage()
		Me.cbLockPrintOnDemandFunctionality = New System.Windows.Forms.CheckBox()
		Me.cbLockEditCurrentPatternRanges = New System.Windows.Forms.CheckBox()
		Me.cbLockDeletePatternRange = New System.Windows.Forms.CheckBox()
		Me.cbLockAddPADFile = New System.Windows.Forms.CheckBox()
		Me.tpFormOther = New System.Windows.Forms.TabPage()
		Me.cbLockSubFormsTab = New System.Windows.Forms.CheckBox()
		Me.cbLockAdvancedTab = New System.Windows.Forms.CheckBox()
		Me.cbLockLexicaTab = New System.Windows.Forms.CheckBox()
		Me.cbLockAttachmentsTab = New System.Windows.Forms.CheckBox()
		Me.cbLockSessionsTab = New System.Windows.Forms.CheckBox()
		Me.cbLockSecurityTab = New System.Windows.Forms.CheckBox()
		Me.tpPage = New System.Windows.Forms.TabPage()
		Me.cbLockEditCurrentPages = New System.Windows.Forms.CheckBox()
		Me.cbLockDeleteCurrentPages = New System.Windows.Forms.CheckBox()
		Me.cbLockAddNewPage = New System.Windows.Forms.CheckBox()
		Me.cbLockCurrentPageOrder = New System.Windows.Forms.CheckBox()
		Me.tpFields = New System.Windows.Forms.TabPage()
		Me.cbLockResizeCurrentFields = New System.Windows.Forms.CheckBox()
		Me.cbLockAddNewFields = New System.Windows.Forms.CheckBox()
		Me.cbLockCurrentTabOrder = New System.Windows.Forms.CheckBox()
		Me.cbLockDeleteCurrentFields = New System.Windows.Forms.CheckBox()
		Me.cbLockMoveCurrentFields = New System.Windows.Forms.CheckBox()
		Me.cbLockEditCurrentFields = New System.Windows.Forms.CheckBox()
		Me.tpScripting = New System.Windows.Forms.TabPage()
		Me.cbLockScriptingModify = New System.Windows.Forms.CheckBox()
		Me.tpValidation = New System.Windows.Forms.TabPage()
		Me.cbLockValidationModify = New System.Windows.Forms.CheckBox()
		Me.btnEditPassword = New System.Windows.Forms.Button()
		Me.cbLockForm = New System.Windows.Forms.CheckBox()
		Me.btnConfirmPassword = New System.Windows.Forms.Button()
		Me.lblPassword = New System.Windows.Forms.Label()
		Me.tbPassword = New System.Windows.Forms.TextBox()
		Me.pbFormLock = New System.Windows.Forms.PictureBox()
		Me.tbFormLock = New System.Windows.Forms.TextBox()
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.TBCustomHeight = New TextBoxNumeric()
		Me.TBCustomWidth = New TextBoxNumeric()
		Me.MEFormID = New LorveVel.UCMaskedEdit()
		Me.TBVersion = New TextBoxNumeric()
		Me.ucSubForms = New LorveVel.UCSubForms()
		Me.ucd = New LorveVel.UCDatapath()
		Me.TBInstances = New TextBoxNumeric()
		Me.MEAnotoBeginOct4 = New LorveVel.UCMaskedEdit()
		Me.ucatt = New LorveVel.UCAttachments()
		Me.TBRecoThreshold = New TextBoxNumeric()
		Me.ucbr = New LorveVel.UCBusinessRules()
		Me.ucext = New LorveVel.UCExtensions()
		Me.TPGeneral.SuspendLayout
		Me.TPDatapath.SuspendLayout
		Me.TPBusinessRule.SuspendLayout
		Me.TPAnoto.SuspendLayout
		Me.GBAnotoCache.SuspendLayout
		Me.TPSecurity.SuspendLayout
		Me.TPSessions.SuspendLayout
		Me.TabControl1.SuspendLayout
		Me.tpSubforms.SuspendLayout
		Me.TPAttachments.SuspendLayout
		Me.TPLexica.SuspendLayout
		Me.TPAdvanced.SuspendLayout
		Me.TPExtensions.SuspendLayout
		Me.tpFormLock.SuspendLayout
		Me.tcFormLock.SuspendLayout
		Me.tpFormGeneral.SuspendLayout
		Me.tpFormDatapath.SuspendLayout
		Me.tpFormAnoto.SuspendLayout
		Me.tpFormOther.SuspendLayout
		Me.tpPage.SuspendLayout
		Me.tpFields.SuspendLayout
		Me.tpScripting.SuspendLayout
		Me.tpValidation.SuspendLayout
		CType(Me.pbFormLock, System.ComponentModel.ISupportInitialize).BeginInit
		Me.SuspendLayout
		'
		'BtnCancel
		'
		Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.BtnCancel.Location = New System.Drawing.Point(421, 581)
		Me.BtnCancel.Name = "BtnCancel"
		Me.BtnCancel.Size = New System.Drawing.Size(88, 32)
		Me.BtnCancel.TabIndex = 2
		Me.BtnCancel.Text = "&Cancel"
		'
		'BtnOK
		'
		Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
		Me.BtnOK.Location = New System.Drawing.Point(325, 581)
		Me.BtnOK.Name = "BtnOK"
		Me.BtnOK.Size = New System.Drawing.Size(89, 32)
		Me.BtnOK.TabIndex = 1
		Me.BtnOK.Text = "OK"
		'
		'TPGeneral
		'
		Me.TPGeneral.Controls.Add(Me.cbWebSVG)
		Me.TPGeneral.Controls.Add(Me.CBBGRes150)
		Me.TPGeneral.Controls.Add(Me.CBBGRes600)
		Me.TPGeneral.Controls.Add(Me.CBBGRes300)
		Me.TPGeneral.Controls.Add(Me.CBBGRes200)
		Me.TPGeneral.Controls.Add(Me.CBBGRes125)
		Me.TPGeneral.Controls.Add(Me.CBBGRes96)
		Me.TPGeneral.Controls.Add(Me.CBBGRes72)
		Me.TPGeneral.Controls.Add(Me.Label12)
		Me.TPGeneral.Controls.Add(Me.CBSystemVersion)
		Me.TPGeneral.Controls.Add(Me.LBSystemVersion)
		Me.TPGeneral.Controls.Add(Me.LBCustomSizeX)
		Me.TPGeneral.Controls.Add(Me.LBCustomSizeUnits)
		Me.TPGeneral.Controls.Add(Me.TBCustomHeight)
		Me.TPGeneral.Controls.Add(Me.TBCustomWidth)
		Me.TPGeneral.Controls.Add(Me.CBCustomSize)
		Me.TPGeneral.Controls.Add(Me.CBDescriptor)
		Me.TPGeneral.Controls.Add(Me.Label2)
		Me.TPGeneral.Controls.Add(Me.MEFormID)
		Me.TPGeneral.Controls.Add(Me.Label1)
		Me.TPGeneral.Controls.Add(Me.TBVersion)
		Me.TPGeneral.Controls.Add(Me.Label11)
		Me.TPGeneral.Controls.Add(Me.TBDescription)
		Me.TPGeneral.Controls.Add(Me.Label10)
		Me.TPGeneral.Controls.Add(Me.TBName)
		Me.TPGeneral.Controls.Add(Me.Label4)
		Me.TPGeneral.Location = New System.Drawing.Point(4, 22)
		Me.TPGeneral.Name = "TPGeneral"
		Me.TPGeneral.Size = New System.Drawing.Size(493, 541)
		Me.TPGeneral.TabIndex = 0
		Me.TPGeneral.Text = "General"
		Me.TPGeneral.UseVisualStyleBackColor = true
		'
		'cbWebSVG
		'
		Me.cbWebSVG.Location = New System.Drawing.Point(40, 326)
		Me.cbWebSVG.Name = "cbWebSVG"
		Me.cbWebSVG.Size = New System.Drawing.Size(320, 24)
		Me.cbWebSVG.TabIndex = 104
		Me.cbWebSVG.Text = "Enable paper like layout and phone view for form"
		'
		'CBBGRes150
		'
		Me.CBBGRes150.Location = New System.Drawing.Point(320, 272)
		Me.CBBGRes150.Name = "CBBGRes150"
		Me.CBBGRes150.Size = New System.Drawing.Size(72, 24)
		Me.CBBGRes150.TabIndex = 100
		Me.CBBGRes150.Text = "150 dpi"
		'
		'CBBGRes600
		'
		Me.CBBGRes600.Location = New System.Drawing.Point(240, 296)
		Me.CBBGRes600.Name = "CBBGRes600"
		Me.CBBGRes600.Size = New System.Drawing.Size(72, 24)
		Me.CBBGRes600.TabIndex = 103
		Me.CBBGRes600.Text = "600 dpi"
		'
		'CBBGRes300
		'
		Me.CBBGRes300.Location = New System.Drawing.Point(168, 296)
		Me.CBBGRes300.Name = "CBBGRes300"
		Me.CBBGRes300.Size = New System.Drawing.Size(72, 24)
		Me.CBBGRes300.TabIndex = 102
		Me.CBBGRes300.Text = "300 dpi"
		'
		'CBBGRes200
		'
		Me.CBBGRes200.Location = New System.Drawing.Point(96, 296)
		Me.CBBGRes200.Name = "CBBGRes200"
		Me.CBBGRes200.Size = New System.Drawing.Size(72, 24)
		Me.CBBGRes200.TabIndex = 101
		Me.CBBGRes200.Text = "200 dpi"
		'
		'CBBGRes125
		'
		Me.CBBGRes125.Location = New System.Drawing.Point(240, 272)
		Me.CBBGRes125.Name = "CBBGRes125"
		Me.CBBGRes125.Size = New System.Drawing.Size(72, 24)
		Me.CBBGRes125.TabIndex = 99
		Me.CBBGRes125.Text = "125 dpi"
		'
		'CBBGRes96
		'
		Me.CBBGRes96.Location = New System.Drawing.Point(168, 272)
		Me.CBBGRes96.Name = "CBBGRes96"
		Me.CBBGRes96.Size = New System.Drawing.Size(72, 24)
		Me.CBBGRes96.TabIndex = 97
		Me.CBBGRes96.Text = "96 dpi"
		'
		'CBBGRes72
		'
		Me.CBBGRes72.Location = New System.Drawing.Point(96, 272)
		Me.CBBGRes72.Name = "CBBGRes72"
		Me.CBBGRes72.Size = New System.Drawing.Size(72, 24)
		Me.CBBGRes72.TabIndex = 96
		Me.CBBGRes72.Text = "72 dpi"
		'
		'Label12
		'
		Me.Label12.Location = New System.Drawing.Point(24, 256)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(256, 16)
		Me.Label12.TabIndex = 98
		Me.Label12.Text = "Background Image Resolutions"
		'
		'CBSystemVersion
		'
		Me.CBSystemVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBSystemVersion.ItemHeight = 13
		Me.CBSystemVersion.Items.AddRange(New Object() {"4.x", "5.0", "6.0", "7.0", "8.0", "8.5", "8.6", "9.0", "9.5", "10.0"})
		Me.CBSystemVersion.Location = New System.Drawing.Point(129, 413)
		Me.CBSystemVersion.Name = "CBSystemVersion"
		Me.CBSystemVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CBSystemVersion.Size = New System.Drawing.Size(64, 21)
		Me.CBSystemVersion.TabIndex = 94
		'
		'LBSystemVersion
		'
		Me.LBSystemVersion.Location = New System.Drawing.Point(24, 416)
		Me.LBSystemVersion.Name = "LBSystemVersion"
		Me.LBSystemVersion.Size = New System.Drawing.Size(111, 24)
		Me.LBSystemVersion.TabIndex = 95
		Me.LBSystemVersion.Text = "ElroVel Version"
		'
		'LBCustomSizeX
		'
		Me.LBCustomSizeX.Location = New System.Drawing.Point(168, 224)
		Me.LBCustomSizeX.Name = "LBCustomSizeX"
		Me.LBCustomSizeX.Size = New System.Drawing.Size(16, 16)
		Me.LBCustomSizeX.TabIndex = 93
		Me.LBCustomSizeX.Text = "x"
		'
		'LBCustomSizeUnits
		'
		Me.LBCustomSizeUnits.Location = New System.Drawing.Point(264, 224)
		Me.LBCustomSizeUnits.Name = "LBCustomSizeUnits"
		Me.LBCustomSizeUnits.Size = New System.Drawing.Size(56, 16)
		Me.LBCustomSizeUnits.TabIndex = 92
		Me.LBCustomSizeUnits.Text = "units"
		'
		'CBCustomSize
		'
		Me.CBCustomSize.Location = New System.Drawing.Point(96, 184)
		Me.CBCustomSize.Name = "CBCustomSize"
		Me.CBCustomSize.Size = New System.Drawing.Size(280, 24)
		Me.CBCustomSize.TabIndex = 5
		Me.CBCustomSize.Text = "Use Custom Page Size (override Page Setup)"
		'
		'CBDescriptor
		'
		Me.CBDescriptor.ItemHeight = 13
		Me.CBDescriptor.Location = New System.Drawing.Point(96, 144)
		Me.CBDescriptor.Name = "CBDescriptor"
		Me.CBDescriptor.Size = New System.Drawing.Size(248, 21)
		Me.CBDescriptor.TabIndex = 4
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(24, 144)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(72, 16)
		Me.Label2.TabIndex = 65
		Me.Label2.Text = "Descriptor"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(24, 112)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(72, 16)
		Me.Label1.TabIndex = 55
		Me.Label1.Text = "Revision"
		'
		'Label11
		'
		Me.Label11.Location = New System.Drawing.Point(24, 80)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(72, 16)
		Me.Label11.TabIndex = 53
		Me.Label11.Text = "Description"
		'
		'TBDescription
		'
		Me.TBDescription.Location = New System.Drawing.Point(96, 80)
		Me.TBDescription.Name = "TBDescription"
		Me.TBDescription.Size = New System.Drawing.Size(248, 20)
		Me.TBDescription.TabIndex = 2
		'
		'Label10
		'
		Me.Label10.Location = New System.Drawing.Point(24, 48)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(72, 16)
		Me.Label10.TabIndex = 52
		Me.Label10.Text = "Name"
		'
		'TBName
		'
		Me.TBName.Location = New System.Drawing.Point(96, 48)
		Me.TBName.Name = "TBName"
		Me.TBName.Size = New System.Drawing.Size(176, 20)
		Me.TBName.TabIndex = 1
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(24, 16)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(72, 16)
		Me.Label4.TabIndex = 51
		Me.Label4.Text = "Form ID"
		'
		'TPDatapath
		'
		Me.TPDatapath.Controls.Add(Me.ucd)
		Me.TPDatapath.Location = New System.Drawing.Point(4, 22)
		Me.TPDatapath.Name = "TPDatapath"
		Me.TPDatapath.Size = New System.Drawing.Size(493, 541)
		Me.TPDatapath.TabIndex = 5
		Me.TPDatapath.Text = "Datapaths"
		Me.TPDatapath.UseVisualStyleBackColor = true
		'
		'TPBusinessRule
		'
		Me.TPBusinessRule.Controls.Add(Me.ucbr)
		Me.TPBusinessRule.Location = New System.Drawing.Point(4, 22)
		Me.TPBusinessRule.Name = "TPBusinessRule"
		Me.TPBusinessRule.Size = New System.Drawing.Size(493, 541)
		Me.TPBusinessRule.TabIndex = 7
		Me.TPBusinessRule.Text = "Business Rules"
		Me.TPBusinessRule.UseVisualStyleBackColor = true
		'
		'TPAnoto
		'
		Me.TPAnoto.Controls.Add(Me.cbPOD)
		Me.TPAnoto.Controls.Add(Me.LBAnotoEndOct4)
		Me.TPAnoto.Controls.Add(Me.LBAnotoEndOct3)
		Me.TPAnoto.Controls.Add(Me.LBAnotoEndOct2)
		Me.TPAnoto.Controls.Add(Me.LBAnotoEndOct1)
		Me.TPAnoto.Controls.Add(Me.LBAnotoBeginOct3)
		Me.TPAnoto.Controls.Add(Me.LBAnotoBeginOct2)
		Me.TPAnoto.Controls.Add(Me.LBAnotoBeginOct1)
		Me.TPAnoto.Controls.Add(Me.GBAnotoCache)
		Me.TPAnoto.Controls.Add(Me.BtnGeneratePS)
		Me.TPAnoto.Controls.Add(Me.btnAddOALFile)
		Me.TPAnoto.Controls.Add(Me.BtnAddLicenseFile)
		Me.TPAnoto.Controls.Add(Me.CBNotebookMode)
		Me.TPAnoto.Controls.Add(Me.Label3)
		Me.TPAnoto.Controls.Add(Me.BtnDelete)
		Me.TPAnoto.Controls.Add(Me.BtnAddPadFile)
		Me.TPAnoto.Controls.Add(Me.TBInstances)
		Me.TPAnoto.Controls.Add(Me.LBAnotoInfo)
		Me.TPAnoto.Controls.Add(Me.Label32)
		Me.TPAnoto.Controls.Add(Me.Label31)
		Me.TPAnoto.Controls.Add(Me.MEAnotoBeginOct4)
		Me.TPAnoto.Location = New System.Drawing.Point(4, 22)
		Me.TPAnoto.Name = "TPAnoto"
		Me.TPAnoto.Size = New System.Drawing.Size(493, 541)
		Me.TPAnoto.TabIndex = 6
		Me.TPAnoto.Text = "Anoto"
		Me.TPAnoto.UseVisualStyleBackColor = true
		'
		'cbPOD
		'
		Me.cbPOD.Location = New System.Drawing.Point(16, 5)
		Me.cbPOD.Name = "cbPOD"
		Me.cbPOD.Size = New System.Drawing.Size(289, 24)
		Me.cbPOD.TabIndex = 33
		Me.cbPOD.Text = "Enable Print on Demand Functionality"
		'
		'LBAnotoEndOct4
		'
		Me.LBAnotoEndOct4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.LBAnotoEndOct4.Location = New System.Drawing.Point(160, 227)
		Me.LBAnotoEndOct4.Name = "LBAnotoEndOct4"
		Me.LBAnotoEndOct4.Size = New System.Drawing.Size(40, 20)
		Me.LBAnotoEndOct4.TabIndex = 32
		'
		'LBAnotoEndOct3
		'
		Me.LBAnotoEndOct3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.LBAnotoEndOct3.Location = New System.Drawing.Point(112, 227)
		Me.LBAnotoEndOct3.Name = "LBAnotoEndOct3"
		Me.LBAnotoEndOct3.Size = New System.Drawing.Size(40, 20)
		Me.LBAnotoEndOct3.TabIndex = 31
		'
		'LBAnotoEndOct2
		'
		Me.LBAnotoEndOct2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.LBAnotoEndOct2.Location = New System.Drawing.Point(64, 227)
		Me.LBAnotoEndOct2.Name = "LBAnotoEndOct2"
		Me.LBAnotoEndOct2.Size = New System.Drawing.Size(40, 20)
		Me.LBAnotoEndOct2.TabIndex = 30
		'
		'LBAnotoEndOct1
		'
		Me.LBAnotoEndOct1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.LBAnotoEndOct1.Location = New System.Drawing.Point(16, 227)
		Me.LBAnotoEndOct1.Name = "LBAnotoEndOct1"
		Me.LBAnotoEndOct1.Size = New System.Drawing.Size(40, 20)
		Me.LBAnotoEndOct1.TabIndex = 29
		'
		'LBAnotoBeginOct3
		'
		Me.LBAnotoBeginOct3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.LBAnotoBeginOct3.Location = New System.Drawing.Point(112, 179)
		Me.LBAnotoBeginOct3.Name = "LBAnotoBeginOct3"
		Me.LBAnotoBeginOct3.Size = New System.Drawing.Size(40, 20)
		Me.LBAnotoBeginOct3.TabIndex = 28
		'
		'LBAnotoBeginOct2
		'
		Me.LBAnotoBeginOct2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.LBAnotoBeginOct2.Location = New System.Drawing.Point(64, 179)
		Me.LBAnotoBeginOct2.Name = "LBAnotoBeginOct2"
		Me.LBAnotoBeginOct2.Size = New System.Drawing.Size(40, 20)
		Me.LBAnotoBeginOct2.TabIndex = 27
		'
		'LBAnotoBeginOct1
		'
		Me.LBAnotoBeginOct1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Me.LBAnotoBeginOct1.Location = New System.Drawing.Point(16, 179)
		Me.LBAnotoBeginOct1.Name = "LBAnotoBeginOct1"
		Me.LBAnotoBeginOct1.Size = New System.Drawing.Size(40, 20)
		Me.LBAnotoBeginOct1.TabIndex = 26
		'
		'GBAnotoCache
		'
		Me.GBAnotoCache.Controls.Add(Me.CBFlushPattern)
		Me.GBAnotoCache.Controls.Add(Me.Label6)
		Me.GBAnotoCache.Controls.Add(Me.Label5)
		Me.GBAnotoCache.Controls.Add(Me.TBCacheName)
		Me.GBAnotoCache.Controls.Add(Me.CBCacheAnotoInk)
		Me.GBAnotoCache.Location = New System.Drawing.Point(16, 291)
		Me.GBAnotoCache.Name = "GBAnotoCache"
		Me.GBAnotoCache.Size = New System.Drawing.Size(376, 160)
		Me.GBAnotoCache.TabIndex = 19
		Me.GBAnotoCache.TabStop = false
		Me.GBAnotoCache.Text = "Caching"
		'
		'CBFlushPattern
		'
		Me.CBFlushPattern.Enabled = false
		Me.CBFlushPattern.Location = New System.Drawing.Point(16, 120)
		Me.CBFlushPattern.Name = "CBFlushPattern"
		Me.CBFlushPattern.Size = New System.Drawing.Size(184, 21)
		Me.CBFlushPattern.TabIndex = 28
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(16, 104)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(120, 16)
		Me.Label6.TabIndex = 22
		Me.Label6.Text = "Cache Flush Pattern"
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(16, 56)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(120, 16)
		Me.Label5.TabIndex = 21
		Me.Label5.Text = "Cache Name"
		'
		'TBCacheName
		'
		Me.TBCacheName.Enabled = false
		Me.TBCacheName.Location = New System.Drawing.Point(16, 72)
		Me.TBCacheName.Name = "TBCacheName"
		Me.TBCacheName.Size = New System.Drawing.Size(184, 20)
		Me.TBCacheName.TabIndex = 1
		'
		'CBCacheAnotoInk
		'
		Me.CBCacheAnotoInk.Location = New System.Drawing.Point(16, 24)
		Me.CBCacheAnotoInk.Name = "CBCacheAnotoInk"
		Me.CBCacheAnotoInk.Size = New System.Drawing.Size(144, 24)
		Me.CBCacheAnotoInk.TabIndex = 0
		Me.CBCacheAnotoInk.Text = "Cache Anoto Ink"
		'
		'BtnGeneratePS
		'
		Me.BtnGeneratePS.Enabled = false
		Me.BtnGeneratePS.Location = New System.Drawing.Point(224, 219)
		Me.BtnGeneratePS.Name = "BtnGeneratePS"
		Me.BtnGeneratePS.Size = New System.Drawing.Size(128, 32)
		Me.BtnGeneratePS.TabIndex = 13
		Me.BtnGeneratePS.Text = "Generate Postscript"
		'
		'btnAddOALFile
		'
		Me.btnAddOALFile.Location = New System.Drawing.Point(264, 65)
		Me.btnAddOALFile.Name = "btnAddOALFile"
		Me.btnAddOALFile.Size = New System.Drawing.Size(128, 27)
		Me.btnAddOALFile.TabIndex = 2
		Me.btnAddOALFile.Text = "Add License File"
		'
		'BtnAddLicenseFile
		'
		Me.BtnAddLicenseFile.Location = New System.Drawing.Point(262, 98)
		Me.BtnAddLicenseFile.Name = "BtnAddLicenseFile"
		Me.BtnAddLicenseFile.Size = New System.Drawing.Size(128, 24)
		Me.BtnAddLicenseFile.TabIndex = 2
		Me.BtnAddLicenseFile.Text = "Add License File (obsolete)"
		'
		'CBNotebookMode
		'
		Me.CBNotebookMode.Location = New System.Drawing.Point(16, 259)
		Me.CBNotebookMode.Name = "CBNotebookMode"
		Me.CBNotebookMode.Size = New System.Drawing.Size(136, 24)
		Me.CBNotebookMode.TabIndex = 14
		Me.CBNotebookMode.Text = "Notebook Mode"
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(224, 163)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(120, 16)
		Me.Label3.TabIndex = 18
		Me.Label3.Text = "Instances"
		'
		'BtnDelete
		'
		Me.BtnDelete.Location = New System.Drawing.Point(264, 131)
		Me.BtnDelete.Name = "BtnDelete"
		Me.BtnDelete.Size = New System.Drawing.Size(128, 24)
		Me.BtnDelete.TabIndex = 3
		Me.BtnDelete.Text = "Delete Pattern Range"
		'
		'BtnAddPadFile
		'
		Me.BtnAddPadFile.Location = New System.Drawing.Point(264, 35)
		Me.BtnAddPadFile.Name = "BtnAddPadFile"
		Me.BtnAddPadFile.Size = New System.Drawing.Size(128, 24)
		Me.BtnAddPadFile.TabIndex = 1
		Me.BtnAddPadFile.Text = "Add PAD File"
		'
		'LBAnotoInfo
		'
		Me.LBAnotoInfo.Location = New System.Drawing.Point(16, 35)
		Me.LBAnotoInfo.Name = "LBAnotoInfo"
		Me.LBAnotoInfo.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.LBAnotoInfo.Size = New System.Drawing.Size(240, 95)
		Me.LBAnotoInfo.TabIndex = 0
		'
		'Label32
		'
		Me.Label32.Location = New System.Drawing.Point(16, 211)
		Me.Label32.Name = "Label32"
		Me.Label32.Size = New System.Drawing.Size(120, 16)
		Me.Label32.TabIndex = 9
		Me.Label32.Text = "Ending Pattern"
		'
		'Label31
		'
		Me.Label31.Location = New System.Drawing.Point(16, 163)
		Me.Label31.Name = "Label31"
		Me.Label31.Size = New System.Drawing.Size(120, 16)
		Me.Label31.TabIndex = 8
		Me.Label31.Text = "Beginning Pattern"
		'
		'TPSecurity
		'
		Me.TPSecurity.Controls.Add(Me.CBAllowErase)
		Me.TPSecurity.Controls.Add(Me.CBAuthOnFinish)
		Me.TPSecurity.Controls.Add(Me.CBAuthOnStart)
		Me.TPSecurity.Controls.Add(Me.CBAuthType)
		Me.TPSecurity.Controls.Add(Me.Label21)
		Me.TPSecurity.Controls.Add(Me.CBHTTPS)
		Me.TPSecurity.Controls.Add(Me.Label20)
		Me.TPSecurity.Location = New System.Drawing.Point(4, 22)
		Me.TPSecurity.Name = "TPSecurity"
		Me.TPSecurity.Size = New System.Drawing.Size(493, 541)
		Me.TPSecurity.TabIndex = 3
		Me.TPSecurity.Text = "Security"
		Me.TPSecurity.UseVisualStyleBackColor = true
		'
		'CBAllowErase
		'
		Me.CBAllowErase.Location = New System.Drawing.Point(24, 66)
		Me.CBAllowErase.Name = "CBAllowErase"
		Me.CBAllowErase.Size = New System.Drawing.Size(264, 16)
		Me.CBAllowErase.TabIndex = 66
		Me.CBAllowErase.Text = "Allow Erase"
		'
		'CBAuthOnFinish
		'
		Me.CBAuthOnFinish.Location = New System.Drawing.Point(24, 42)
		Me.CBAuthOnFinish.Name = "CBAuthOnFinish"
		Me.CBAuthOnFinish.Size = New System.Drawing.Size(264, 16)
		Me.CBAuthOnFinish.TabIndex = 4
		Me.CBAuthOnFinish.Text = "Force user to authenticate at session finish"
		'
		'CBAuthOnStart
		'
		Me.CBAuthOnStart.Location = New System.Drawing.Point(24, 18)
		Me.CBAuthOnStart.Name = "CBAuthOnStart"
		Me.CBAuthOnStart.Size = New System.Drawing.Size(248, 16)
		Me.CBAuthOnStart.TabIndex = 3
		Me.CBAuthOnStart.Text = "Force user to authenticate at session start"
		'
		'CBAuthType
		'
		Me.CBAuthType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBAuthType.ItemHeight = 13
		Me.CBAuthType.Items.AddRange(New Object() {"User", "User and device", "User on device"})
		Me.CBAuthType.Location = New System.Drawing.Point(29, 203)
		Me.CBAuthType.Name = "CBAuthType"
		Me.CBAuthType.Size = New System.Drawing.Size(256, 21)
		Me.CBAuthType.TabIndex = 2
		'
		'Label21
		'
		Me.Label21.Location = New System.Drawing.Point(21, 187)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(216, 16)
		Me.Label21.TabIndex = 65
		Me.Label21.Text = "Authentication Type"
		Me.Label21.Visible = false
		'
		'CBHTTPS
		'
		Me.CBHTTPS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBHTTPS.ItemHeight = 13
		Me.CBHTTPS.Items.AddRange(New Object() {"Only when supported by server", "Always", "Never"})
		Me.CBHTTPS.Location = New System.Drawing.Point(29, 250)
		Me.CBHTTPS.Name = "CBHTTPS"
		Me.CBHTTPS.Size = New System.Drawing.Size(256, 21)
		Me.CBHTTPS.TabIndex = 1
		Me.CBHTTPS.Visible = false
		'
		'Label20
		'
		Me.Label20.Location = New System.Drawing.Point(21, 234)
		Me.Label20.Name = "Label20"
		Me.Label20.Size = New System.Drawing.Size(216, 16)
		Me.Label20.TabIndex = 59
		Me.Label20.Text = "Use HTTPS for transmission"
		Me.Label20.Visible = false
		'
		'TPSessions
		'
		Me.TPSessions.Controls.Add(Me.CBPicklistExpired)
		Me.TPSessions.Controls.Add(Me.lblPicklistExpired)
		Me.TPSessions.Controls.Add(Me.CBAutoAnotoInk)
		Me.TPSessions.Controls.Add(Me.lblAutoAnotoInk)
		Me.TPSessions.Controls.Add(Me.CBSharedSessions)
		Me.TPSessions.Location = New System.Drawing.Point(4, 22)
		Me.TPSessions.Name = "TPSessions"
		Me.TPSessions.Size = New System.Drawing.Size(493, 541)
		Me.TPSessions.TabIndex = 2
		Me.TPSessions.Text = "Sessions"
		Me.TPSessions.UseVisualStyleBackColor = true
		'
		'CBPicklistExpired
		'
		Me.CBPicklistExpired.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBPicklistExpired.ItemHeight = 13
		Me.CBPicklistExpired.Items.AddRange(New Object() {"Do nothing", "Warn user", "Prevent new session"})
		Me.CBPicklistExpired.Location = New System.Drawing.Point(32, 86)
		Me.CBPicklistExpired.Name = "CBPicklistExpired"
		Me.CBPicklistExpired.Size = New System.Drawing.Size(144, 21)
		Me.CBPicklistExpired.TabIndex = 3
		'
		'lblPicklistExpired
		'
		Me.lblPicklistExpired.AutoSize = true
		Me.lblPicklistExpired.Location = New System.Drawing.Point(24, 70)
		Me.lblPicklistExpired.Name = "lblPicklistExpired"
		Me.lblPicklistExpired.Size = New System.Drawing.Size(251, 13)
		Me.lblPicklistExpired.TabIndex = 64
		Me.lblPicklistExpired.Text = "Behavior when picklists' content is expired or invalid"
		'
		'CBAutoAnotoInk
		'
		Me.CBAutoAnotoInk.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBAutoAnotoInk.Items.AddRange(New Object() {"None", "Auto finish"})
		Me.CBAutoAnotoInk.Location = New System.Drawing.Point(32, 30)
		Me.CBAutoAnotoInk.Name = "CBAutoAnotoInk"
		Me.CBAutoAnotoInk.Size = New System.Drawing.Size(144, 21)
		Me.CBAutoAnotoInk.TabIndex = 2
		'
		'lblAutoAnotoInk
		'
		Me.lblAutoAnotoInk.AutoSize = true
		Me.lblAutoAnotoInk.Location = New System.Drawing.Point(24, 14)
		Me.lblAutoAnotoInk.Name = "lblAutoAnotoInk"
		Me.lblAutoAnotoInk.Size = New System.Drawing.Size(171, 13)
		Me.lblAutoAnotoInk.TabIndex = 62
		Me.lblAutoAnotoInk.Text = "Automatic processing of Anoto ink:"
		'
		'CBSharedSessions
		'
		Me.CBSharedSessions.AutoSize = true
		Me.CBSharedSessions.Location = New System.Drawing.Point(27, 128)
		Me.CBSharedSessions.Name = "CBSharedSessions"
		Me.CBSharedSessions.Size = New System.Drawing.Size(129, 17)
		Me.CBSharedSessions.TabIndex = 0
		Me.CBSharedSessions.Text = "Allow shared sessions"
		'
		'TabControl1
		'
		Me.TabControl1.Controls.Add(Me.TPGeneral)
		Me.TabControl1.Controls.Add(Me.tpSubforms)
		Me.TabControl1.Controls.Add(Me.TPDatapath)
		Me.TabControl1.Controls.Add(Me.TPAnoto)
		Me.TabControl1.Controls.Add(Me.TPSessions)
		Me.TabControl1.Controls.Add(Me.TPSecurity)
		Me.TabControl1.Controls.Add(Me.TPAttachments)
		Me.TabControl1.Controls.Add(Me.TPLexica)
		Me.TabControl1.Controls.Add(Me.TPAdvanced)
		Me.TabControl1.Controls.Add(Me.TPBusinessRule)
		Me.TabControl1.Controls.Add(Me.TPExtensions)
		Me.TabControl1.Controls.Add(Me.tpFormLock)
		Me.TabControl1.ItemSize = New System.Drawing.Size(49, 18)
		Me.TabControl1.Location = New System.Drawing.Point(8, 8)
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(501, 567)
		Me.TabControl1.TabIndex = 0
		'
		'tpSubforms
		'
		Me.tpSubforms.Controls.Add(Me.ucSubForms)
		Me.tpSubforms.Location = New System.Drawing.Point(4, 22)
		Me.tpSubforms.Name = "tpSubforms"
		Me.tpSubforms.Size = New System.Drawing.Size(493, 541)
		Me.tpSubforms.TabIndex = 14
		Me.tpSubforms.Text = "Sub-Forms"
		Me.tpSubforms.UseVisualStyleBackColor = true
		'
		'TPAttachments
		'
		Me.TPAttachments.Controls.Add(Me.ucatt)
		Me.TPAttachments.Location = New System.Drawing.Point(4, 22)
		Me.TPAttachments.Name = "TPAttachments"
		Me.TPAttachments.Size = New System.Drawing.Size(493, 541)
		Me.TPAttachments.TabIndex = 11
		Me.TPAttachments.Text = "Attachments"
		Me.TPAttachments.UseVisualStyleBackColor = true
		'
		'TPLexica
		'
		Me.TPLexica.Controls.Add(Me.LBLexiconType)
		Me.TPLexica.Controls.Add(Me.LBLexiconName)
		Me.TPLexica.Controls.Add(Me.TBLexiconName)
		Me.TPLexica.Controls.Add(Me.CBLexiconType)
		Me.TPLexica.Controls.Add(Me.LBLexicon)
		Me.TPLexica.Controls.Add(Me.TBLexicon)
		Me.TPLexica.Controls.Add(Me.BtnDelLexicon)
		Me.TPLexica.Controls.Add(Me.BtnAddLexicon)
		Me.TPLexica.Controls.Add(Me.LBLexica)
		Me.TPLexica.Location = New System.Drawing.Point(4, 22)
		Me.TPLexica.Name = "TPLexica"
		Me.TPLexica.Size = New System.Drawing.Size(493, 541)
		Me.TPLexica.TabIndex = 10
		Me.TPLexica.Text = "Lexica"
		Me.TPLexica.UseVisualStyleBackColor = true
		'
		'LBLexiconType
		'
		Me.LBLexiconType.Location = New System.Drawing.Point(200, 144)
		Me.LBLexiconType.Name = "LBLexiconType"
		Me.LBLexiconType.Size = New System.Drawing.Size(40, 16)
		Me.LBLexiconType.TabIndex = 12
		Me.LBLexiconType.Text = "Type"
		Me.LBLexiconType.Visible = false
		'
		'LBLexiconName
		'
		Me.LBLexiconName.Location = New System.Drawing.Point(8, 144)
		Me.LBLexiconName.Name = "LBLexiconName"
		Me.LBLexiconName.Size = New System.Drawing.Size(40, 16)
		Me.LBLexiconName.TabIndex = 11
		Me.LBLexiconName.Text = "Name"
		Me.LBLexiconName.Visible = false
		'
		'TBLexiconName
		'
		Me.TBLexiconName.Location = New System.Drawing.Point(48, 144)
		Me.TBLexiconName.Name = "TBLexiconName"
		Me.TBLexiconName.Size = New System.Drawing.Size(136, 20)
		Me.TBLexiconName.TabIndex = 3
		Me.TBLexiconName.Visible = false
		'
		'CBLexiconType
		'
		Me.CBLexiconType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBLexiconType.Items.AddRange(New Object() {"Word List", "Regular Expression"})
		Me.CBLexiconType.Location = New System.Drawing.Point(240, 144)
		Me.CBLexiconType.Name = "CBLexiconType"
		Me.CBLexiconType.Size = New System.Drawing.Size(144, 21)
		Me.CBLexiconType.TabIndex = 4
		Me.CBLexiconType.Visible = false
		'
		'LBLexicon
		'
		Me.LBLexicon.Location = New System.Drawing.Point(8, 176)
		Me.LBLexicon.Name = "LBLexicon"
		Me.LBLexicon.Size = New System.Drawing.Size(368, 16)
		Me.LBLexicon.TabIndex = 8
		Me.LBLexicon.Text = "Word list (comma-delimited) or regular expression"
		Me.LBLexicon.Visible = false
		'
		'TBLexicon
		'
		Me.TBLexicon.Location = New System.Drawing.Point(8, 192)
		Me.TBLexicon.MaxLength = 65535
		Me.TBLexicon.Multiline = true
		Me.TBLexicon.Name = "TBLexicon"
		Me.TBLexicon.Size = New System.Drawing.Size(376, 248)
		Me.TBLexicon.TabIndex = 5
		Me.TBLexicon.Visible = false
		'
		'BtnDelLexicon
		'
		Me.BtnDelLexicon.Location = New System.Drawing.Point(304, 104)
		Me.BtnDelLexicon.Name = "BtnDelLexicon"
		Me.BtnDelLexicon.Size = New System.Drawing.Size(80, 24)
		Me.BtnDelLexicon.TabIndex = 2
		Me.BtnDelLexicon.Text = "Delete"
		'
		'BtnAddLexicon
		'
		Me.BtnAddLexicon.Location = New System.Drawing.Point(304, 8)
		Me.BtnAddLexicon.Name = "BtnAddLexicon"
		Me.BtnAddLexicon.Size = New System.Drawing.Size(80, 24)
		Me.BtnAddLexicon.TabIndex = 1
		Me.BtnAddLexicon.Text = "Add"
		'
		'LBLexica
		'
		Me.LBLexica.Location = New System.Drawing.Point(8, 8)
		Me.LBLexica.Name = "LBLexica"
		Me.LBLexica.Size = New System.Drawing.Size(280, 95)
		Me.LBLexica.TabIndex = 0
		'
		'TPAdvanced
		'
		Me.TPAdvanced.Controls.Add(Me.cbPrecompile)
		Me.TPAdvanced.Controls.Add(Me.lblScriptAssembliesPath)
		Me.TPAdvanced.Controls.Add(Me.TBScriptAssemblyPath)
		Me.TPAdvanced.Controls.Add(Me.lblCompilerOptions)
		Me.TPAdvanced.Controls.Add(Me.TBCompilerOptions)
		Me.TPAdvanced.Controls.Add(Me.CBBarcodeStopChar)
		Me.TPAdvanced.Controls.Add(Me.LBBarcode)
		Me.TPAdvanced.Controls.Add(Me.CBBarcodeStartChar)
		Me.TPAdvanced.Controls.Add(Me.LBRecoThreshold)
		Me.TPAdvanced.Controls.Add(Me.CBRelease)
		Me.TPAdvanced.Controls.Add(Me.lblRelease)
		Me.TPAdvanced.Controls.Add(Me.DTRelease)
		Me.TPAdvanced.Controls.Add(Me.TBRecoThreshold)
		Me.TPAdvanced.Location = New System.Drawing.Point(4, 22)
		Me.TPAdvanced.Name = "TPAdvanced"
		Me.TPAdvanced.Size = New System.Drawing.Size(493, 541)
		Me.TPAdvanced.TabIndex = 12
		Me.TPAdvanced.Text = "Advanced"
		Me.TPAdvanced.UseVisualStyleBackColor = true
		'
		'cbPrecompile
		'
		Me.cbPrecompile.Location = New System.Drawing.Point(24, 244)
		Me.cbPrecompile.Name = "cbPrecompile"
		Me.cbPrecompile.Size = New System.Drawing.Size(208, 24)
		Me.cbPrecompile.TabIndex = 95
		Me.cbPrecompile.Text = "Precompile Script Code"
		'
		'lblScriptAssembliesPath
		'
		Me.lblScriptAssembliesPath.Location = New System.Drawing.Point(24, 144)
		Me.lblScriptAssembliesPath.Name = "lblScriptAssembliesPath"
		Me.lblScriptAssembliesPath.Size = New System.Drawing.Size(260, 16)
		Me.lblScriptAssembliesPath.TabIndex = 94
		Me.lblScriptAssembliesPath.Text = "Script Assemblies Path (semicolon-delimited)"
		'
		'TBScriptAssemblyPath
		'
		Me.TBScriptAssemblyPath.Location = New System.Drawing.Point(24, 160)
		Me.TBScriptAssemblyPath.Name = "TBScriptAssemblyPath"
		Me.TBScriptAssemblyPath.Size = New System.Drawing.Size(352, 20)
		Me.TBScriptAssemblyPath.TabIndex = 5
		'
		'lblCompilerOptions
		'
		Me.lblCompilerOptions.Location = New System.Drawing.Point(24, 192)
		Me.lblCompilerOptions.Name = "lblCompilerOptions"
		Me.lblCompilerOptions.Size = New System.Drawing.Size(124, 16)
		Me.lblCompilerOptions.TabIndex = 92
		Me.lblCompilerOptions.Text = "Compiler Options"
		'
		'TBCompilerOptions
		'
		Me.TBCompilerOptions.Location = New System.Drawing.Point(24, 208)
		Me.TBCompilerOptions.Name = "TBCompilerOptions"
		Me.TBCompilerOptions.Size = New System.Drawing.Size(352, 20)
		Me.TBCompilerOptions.TabIndex = 6
		'
		'CBBarcodeStopChar
		'
		Me.CBBarcodeStopChar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBBarcodeStopChar.Items.AddRange(New Object() {"0x00 (NUL, ^@)", "0x01 (SOH, ^A)", "0x02 (STX, ^B)", "0x03 (ETX, ^C)", "0x04 (EOT, ^D)", "0x05 (ENQ, ^E)", "0x06 (ACK, ^F)", "0x07 (BEL, ^G)", "0x08 (BS,  ^H)", "0x09 (TAB)", "0x0a (LF)", "0x0b (VT,  ^K)", "0x0c (FF,  ^L)", "0x0d (CR,  ^M)", "0x0e (SO,  ^M)", "0x0f (SI,  ^O)", "0x10 (DLE, ^P)", "0x11 (DC1, ^Q)", "0x12 (DC2, ^R)", "0x13 (DC3, ^S)", "0x14 (DC4, ^T)", "0x15 (NAK, ^U)", "0x16 (SYN, ^V)", "0x17 (ETB, ^W)", "0x18 (CAN, ^X)", "0x19 (EM,  ^Y)", "0x1a (SUB, ^Z)", "0x1b (ESC, ^[)", "0x1c (FS,  ^\)", "0x1d (GS,  ^])", "0x1e (RS,  ^^)", "0x1f (US,  ^_)", "0x20 (space)", "0x21 (!)", "0x22 ("")",
			"0x23 (#)", "0x24 ($)", "0x25 (%)", "0x26 (&)", "0x27 (')", "0x28 (()", "0x29 ())", "0x2a (*)", "0x2b (+)", "0x2c (,)", "0x2d (-)", "0x2e (.)", "0x2f (/)", "0x30 (0)", "0x31 (1)", "0x32 (2)", "0x33 (3)", "0x34 (4)", "0x35 (5)", "0x36 (6)", "0x37 (7)", "0x38 (8)", "0x39 (9)", "0x3a (:)", "0x3b (;)", "0x3c (<)", "0x3d (=)", "0x3e (>)", "0x3f (?)", "0x40 (@)", "0x41 (A)", "0x42 (B)", "0x43 (C)", "0x44 (D)", "0x45 (E)", "0x46 (F)", "0x47 (G)", "0x48 (H)", "0x49 (I)", "0x4a (J)", "0x4b (K)", "0x4c (L)", "0x4d (M)", "0x4e (N)", "0x4f (O)", "0x50 (P)", "0x51 (Q)", "0x52 (R)", "0x53 (S)", "0x54 (T)", "0x55 (U)", "0x56 (V)", "0x57 (W)", "0x58 (X)", "0x59 (Y)", "0x5a (Z)", "0x5b ([)", "0x5c (\)",
			"0x5d (])", "0x5e (^)", "0x5f (_)", "0x60 (`)", "0x61 (a)", "0x62 (b)", "0x63 (c)", "0x64 (d)", "0x65 (e)", "0x66 (f)", "0x67 (g)", "0x68 (h)", "0x69 (i)", "0x6a (j)", "0x6b (k)", "0x6c (l)", "0x6d (m)", "0x6e (n)", "0x6f (o)", "0x70 (p)", "0x71 (q)", "0x72 (r)", "0x73 (s)", "0x74 (t)", "0x75 (u)", "0x76 (v)", "0x77 (w)", "0x78 (x)", "0x79 (y)", "0x7a (z)", "0x7b ({)", "0x7c (|)", "0x7d (})", "0x7e (~)", "0x7f (DEL)"})
		Me.CBBarcodeStopChar.Location = New System.Drawing.Point(232, 72)
		Me.CBBarcodeStopChar.Name = "CBBarcodeStopChar"
		Me.CBBarcodeStopChar.Size = New System.Drawing.Size(112, 21)
		Me.CBBarcodeStopChar.TabIndex = 3
		'
		'LBBarcode
		'
		Me.LBBarcode.Location = New System.Drawing.Point(24, 72)
		Me.LBBarcode.Name = "LBBarcode"
		Me.LBBarcode.Size = New System.Drawing.Size(64, 24)
		Me.LBBarcode.TabIndex = 90
		Me.LBBarcode.Text = "Barcode Delimiters"
		'
		'CBBarcodeStartChar
		'
		Me.CBBarcodeStartChar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBBarcodeStartChar.Items.AddRange(New Object() {"0x00 (NUL, ^@)", "0x01 (SOH, ^A)", "0x02 (STX, ^B)", "0x03 (ETX, ^C)", "0x04 (EOT, ^D)", "0x05 (ENQ, ^E)", "0x06 (ACK, ^F)", "0x07 (BEL, ^G)", "0x08 (BS,  ^H)", "0x09 (TAB)", "0x0a (LF)", "0x0b (VT,  ^K)", "0x0c (FF,  ^L)", "0x0d (CR,  ^M)", "0x0e (SO,  ^M)", "0x0f (SI,  ^O)", "0x10 (DLE, ^P)", "0x11 (DC1, ^Q)", "0x12 (DC2, ^R)", "0x13 (DC3, ^S)", "0x14 (DC4, ^T)", "0x15 (NAK, ^U)", "0x16 (SYN, ^V)", "0x17 (ETB, ^W)", "0x18 (CAN, ^X)", "0x19 (EM,  ^Y)", "0x1a (SUB, ^Z)", "0x1b (ESC, ^[)", "0x1c (FS,  ^\)", "0x1d (GS,  ^])", "0x1e (RS,  ^^)", "0x1f (US,  ^_)", "0x20 (space)", "0x21 (!)", "0x22 ("")",
			"0x23 (#)", "0x24 ($)", "0x25 (%)", "0x26 (&)", "0x27 (')", "0x28 (()", "0x29 ())", "0x2a (*)", "0x2b (+)", "0x2c (,)", "0x2d (-)", "0x2e (.)", "0x2f (/)", "0x30 (0)", "0x31 (1)", "0x32 (2)", "0x33 (3)", "0x34 (4)", "0x35 (5)", "0x36 (6)", "0x37 (7)", "0x38 (8)", "0x39 (9)", "0x3a (:)", "0x3b (;)", "0x3c (<)", "0x3d (=)", "0x3e (>)", "0x3f (?)", "0x40 (@)", "0x41 (A)", "0x42 (B)", "0x43 (C)", "0x44 (D)", "0x45 (E)", "0x46 (F)", "0x47 (G)", "0x48 (H)", "0x49 (I)", "0x4a (J)", "0x4b (K)", "0x4c (L)", "0x4d (M)", "0x4e (N)", "0x4f (O)", "0x50 (P)", "0x51 (Q)", "0x52 (R)", "0x53 (S)", "0x54 (T)", "0x55 (U)", "0x56 (V)", "0x57 (W)", "0x58 (X)", "0x59 (Y)", "0x5a (Z)", "0x5b ([)", "0x5c (\)",
			"0x5d (])", "0x5e (^)", "0x5f (_)", "0x60 (`)", "0x61 (a)", "0x62 (b)", "0x63 (c)", "0x64 (d)", "0x65 (e)", "0x66 (f)", "0x67 (g)", "0x68 (h)", "0x69 (i)", "0x6a (j)", "0x6b (k)", "0x6c (l)", "0x6d (m)", "0x6e (n)", "0x6f (o)", "0x70 (p)", "0x71 (q)", "0x72 (r)", "0x73 (s)", "0x74 (t)", "0x75 (u)", "0x76 (v)", "0x77 (w)", "0x78 (x)", "0x79 (y)", "0x7a (z)", "0x7b ({)", "0x7c (|)", "0x7d (})", "0x7e (~)", "0x7f (DEL)"})
		Me.CBBarcodeStartChar.Location = New System.Drawing.Point(96, 72)
		Me.CBBarcodeStartChar.Name = "CBBarcodeStartChar"
		Me.CBBarcodeStartChar.Size = New System.Drawing.Size(112, 21)
		Me.CBBarcodeStartChar.TabIndex = 2
		'
		'LBRecoThreshold
		'
		Me.LBRecoThreshold.Location = New System.Drawing.Point(24, 104)
		Me.LBRecoThreshold.Name = "LBRecoThreshold"
		Me.LBRecoThreshold.Size = New System.Drawing.Size(64, 24)
		Me.LBRecoThreshold.TabIndex = 86
		Me.LBRecoThreshold.Text = "Recognition Threshold"
		'
		'CBRelease
		'
		Me.CBRelease.Location = New System.Drawing.Point(96, 11)
		Me.CBRelease.Name = "CBRelease"
		Me.CBRelease.Size = New System.Drawing.Size(208, 24)
		Me.CBRelease.TabIndex = 0
		Me.CBRelease.Text = "Release Form in Future"
		'
		'lblRelease
		'
		Me.lblRelease.Location = New System.Drawing.Point(24, 16)
		Me.lblRelease.Name = "lblRelease"
		Me.lblRelease.Size = New System.Drawing.Size(72, 16)
		Me.lblRelease.TabIndex = 0
		Me.lblRelease.Text = "Release"
		'
		'DTRelease
		'
		Me.DTRelease.CustomFormat = "MM'/'dd'/'yyyy hh':'mm tt"
		Me.DTRelease.Format = System.Windows.Forms.DateTimePickerFormat.Custom
		Me.DTRelease.Location = New System.Drawing.Point(120, 40)
		Me.DTRelease.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
		Me.DTRelease.Name = "DTRelease"
		Me.DTRelease.Size = New System.Drawing.Size(224, 20)
		Me.DTRelease.TabIndex = 1
		Me.DTRelease.Value = New Date(2004, 1, 28, 12, 35, 41, 79)
		'
		'TPExtensions
		'
		Me.TPExtensions.Controls.Add(Me.ucext)
		Me.TPExtensions.Location = New System.Drawing.Point(4, 22)
		Me.TPExtensions.Name = "TPExtensions"
		Me.TPExtensions.Size = New System.Drawing.Size(493, 541)
		Me.TPExtensions.TabIndex = 8
		Me.TPExtensions.Text = "Extensions"
		Me.TPExtensions.UseVisualStyleBackColor = true
		'
		'tpFormLock
		'
		Me.tpFormLock.BackColor = System.Drawing.SystemColors.Control
		Me.tpFormLock.Controls.Add(Me.Label14)
		Me.tpFormLock.Controls.Add(Me.tcFormLock)
		Me.tpFormLock.Controls.Add(Me.btnEditPassword)
		Me.tpFormLock.Controls.Add(Me.cbLockForm)
		Me.tpFormLock.Controls.Add(Me.btnConfirmPassword)
		Me.tpFormLock.Controls.Add(Me.lblPassword)
		Me.tpFormLock.Controls.Add(Me.tbPassword)
		Me.tpFormLock.Location = New System.Drawing.Point(4, 22)
		Me.tpFormLock.Name = "tpFormLock"
		Me.tpFormLock.Padding = New System.Windows.Forms.Padding(3)
		Me.tpFormLock.Size = New System.Drawing.Size(493, 541)
		Me.tpFormLock.TabIndex = 13
		Me.tpFormLock.Text = "Form Lock"
		'
		'Label14
		'
		Me.Label14.AutoSize = true
		Me.Label14.Location = New System.Drawing.Point(10, 55)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(152, 13)
		Me.Label14.TabIndex = 22
		Me.Label14.Text = "Modify the following properties:"
		'
		'tcFormLock
		'
		Me.tcFormLock.Controls.Add(Me.tpFormGeneral)
		Me.tcFormLock.Controls.Add(Me.tpFormDatapath)
		Me.tcFormLock.Controls.Add(Me.tpFormAnoto)
		Me.tcFormLock.Controls.Add(Me.tpFormOther)
		Me.tcFormLock.Controls.Add(Me.tpPage)
		Me.tcFormLock.Controls.Add(Me.tpFields)
		Me.tcFormLock.Controls.Add(Me.tpScripting)
		Me.tcFormLock.Controls.Add(Me.tpValidation)
		Me.tcFormLock.Location = New System.Drawing.Point(13, 71)
		Me.tcFormLock.Name = "tcFormLock"
		Me.tcFormLock.SelectedIndex = 0
		Me.tcFormLock.Size = New System.Drawing.Size(474, 365)
		Me.tcFormLock.TabIndex = 21
		'
		'tpFormGeneral
		'
		Me.tpFormGeneral.BackColor = System.Drawing.SystemColors.Control
		Me.tpFormGeneral.Controls.Add(Me.cbLockBGImageResolutions)
		Me.tpFormGeneral.Controls.Add(Me.cbLockCustomPageSize)
		Me.tpFormGeneral.Controls.Add(Me.cbLockFormDescriptor)
		Me.tpFormGeneral.Controls.Add(Me.cbLockFormRevision)
		Me.tpFormGeneral.Controls.Add(Me.cbLockFormName)
		Me.tpFormGeneral.Controls.Add(Me.cbLockFormID)
		Me.tpFormGeneral.Controls.Add(Me.cbLockFormDescription)
		Me.tpFormGeneral.Location = New System.Drawing.Point(4, 22)
		Me.tpFormGeneral.Name = "tpFormGeneral"
		Me.tpFormGeneral.Padding = New System.Windows.Forms.Padding(3)
		Me.tpFormGeneral.Size = New System.Drawing.Size(466, 339)
		Me.tpFormGeneral.TabIndex = 0
		Me.tpFormGeneral.Text = "General"
		'
		'cbLockBGImageResolutions
		'
		Me.cbLockBGImageResolutions.AutoSize = true
		Me.cbLockBGImageResolutions.Location = New System.Drawing.Point(6, 144)
		Me.cbLockBGImageResolutions.Name = "cbLockBGImageResolutions"
		Me.cbLockBGImageResolutions.Size = New System.Drawing.Size(227, 17)
		Me.cbLockBGImageResolutions.TabIndex = 11
		Me.cbLockBGImageResolutions.Text = "Lock Form Background Image Resolutions"
		Me.cbLockBGImageResolutions.UseVisualStyleBackColor = true
		'
		'cbLockCustomPageSize
		'
		Me.cbLockCustomPageSize.AutoSize = true
		Me.cbLockCustomPageSize.Location = New System.Drawing.Point(6, 121)
		Me.cbLockCustomPageSize.Name = "cbLockCustomPageSize"
		Me.cbLockCustomPageSize.Size = New System.Drawing.Size(165, 17)
		Me.cbLockCustomPageSize.TabIndex = 10
		Me.cbLockCustomPageSize.Text = "Lock Form Custom Page Size"
		Me.cbLockCustomPageSize.UseVisualStyleBackColor = true
		'
		'cbLockFormDescriptor
		'
		Me.cbLockFormDescriptor.AutoSize = true
		Me.cbLockFormDescriptor.Location = New System.Drawing.Point(6, 75)
		Me.cbLockFormDescriptor.Name = "cbLockFormDescriptor"
		Me.cbLockFormDescriptor.Size = New System.Drawing.Size(127, 17)
		Me.cbLockFormDescriptor.TabIndex = 8
		Me.cbLockFormDescriptor.Text = "Lock Form Descriptor"
		Me.cbLockFormDescriptor.UseVisualStyleBackColor = true
		'
		'cbLockFormRevision
		'
		Me.cbLockFormRevision.AutoSize = true
		Me.cbLockFormRevision.Location = New System.Drawing.Point(6, 98)
		Me.cbLockFormRevision.Name = "cbLockFormRevision"
		Me.cbLockFormRevision.Size = New System.Drawing.Size(120, 17)
		Me.cbLockFormRevision.TabIndex = 9
		Me.cbLockFormRevision.Text = "Lock Form Revision"
		Me.cbLockFormRevision.UseVisualStyleBackColor = true
		'
		'cbLockFormName
		'
		Me.cbLockFormName.AutoSize = true
		Me.cbLockFormName.Location = New System.Drawing.Point(6, 29)
		Me.cbLockFormName.Name = "cbLockFormName"
		Me.cbLockFormName.Size = New System.Drawing.Size(107, 17)
		Me.cbLockFormName.TabIndex = 6
		Me.cbLockFormName.Text = "Lock Form Name"
		Me.cbLockFormName.UseVisualStyleBackColor = true
		'
		'cbLockFormID
		'
		Me.cbLockFormID.AutoSize = true
		Me.cbLockFormID.Location = New System.Drawing.Point(6, 6)
		Me.cbLockFormID.Name = "cbLockFormID"
		Me.cbLockFormID.Size = New System.Drawing.Size(90, 17)
		Me.cbLockFormID.TabIndex = 5
		Me.cbLockFormID.Text = "Lock Form ID"
		Me.cbLockFormID.UseVisualStyleBackColor = true
		'
		'cbLockFormDescription
		'
		Me.cbLockFormDescription.AutoSize = true
		Me.cbLockFormDescription.Location = New System.Drawing.Point(6, 52)
		Me.cbLockFormDescription.Name = "cbLockFormDescription"
		Me.cbLockFormDescription.Size = New System.Drawing.Size(132, 17)
		Me.cbLockFormDescription.TabIndex = 7
		Me.cbLockFormDescription.Text = "Lock Form Description"
		Me.cbLockFormDescription.UseVisualStyleBackColor = true
		'
		'tpFormDatapath
		'
		Me.tpFormDatapath.BackColor = System.Drawing.SystemColors.Control
		Me.tpFormDatapath.Controls.Add(Me.cbLockEditCurrentDatapaths)
		Me.tpFormDatapath.Controls.Add(Me.cbLockRemoveDatapath)
		Me.tpFormDatapath.Controls.Add(Me.cbLockAddDatapath)
		Me.tpFormDatapath.Location = New System.Drawing.Point(4, 22)
		Me.tpFormDatapath.Name = "tpFormDatapath"
		Me.tpFormDatapath.Padding = New System.Windows.Forms.Padding(3)
		Me.tpFormDatapath.Size = New System.Drawing.Size(363, 339)
		Me.tpFormDatapath.TabIndex = 1
		Me.tpFormDatapath.Text = "Datapath"
		'
		'cbLockEditCurrentDatapaths
		'
		Me.cbLockEditCurrentDatapaths.AutoSize = true
		Me.cbLockEditCurrentDatapaths.Location = New System.Drawing.Point(6, 52)
		Me.cbLockEditCurrentDatapaths.Name = "cbLockEditCurrentDatapaths"
		Me.cbLockEditCurrentDatapaths.Size = New System.Drawing.Size(197, 17)
		Me.cbLockEditCurrentDatapaths.TabIndex = 14
		Me.cbLockEditCurrentDatapaths.Text = "Lock ability to edit current datapaths"
		Me.cbLockEditCurrentDatapaths.UseVisualStyleBackColor = true
		'
		'cbLockRemoveDatapath
		'
		Me.cbLockRemoveDatapath.AutoSize = true
		Me.cbLockRemoveDatapath.Location = New System.Drawing.Point(6, 29)
		Me.cbLockRemoveDatapath.Name = "cbLockRemoveDatapath"
		Me.cbLockRemoveDatapath.Size = New System.Drawing.Size(209, 17)
		Me.cbLockRemoveDatapath.TabIndex = 13
		Me.cbLockRemoveDatapath.Text = "Lock ability to delete current datapaths"
		Me.cbLockRemoveDatapath.UseVisualStyleBackColor = true
		'
		'cbLockAddDatapath
		'
		Me.cbLockAddDatapath.AutoSize = true
		Me.cbLockAddDatapath.Location = New System.Drawing.Point(6, 6)
		Me.cbLockAddDatapath.Name = "cbLockAddDatapath"
		Me.cbLockAddDatapath.Size = New System.Drawing.Size(127, 17)
		Me.cbLockAddDatapath.TabIndex = 12
		Me.cbLockAddDatapath.Text = "Lock ""Add datapath"""
		Me.cbLockAddDatapath.UseVisualStyleBackColor = true
		'
		'tpFormAnoto
		'
		Me.tpFormAnoto.BackColor = System.Drawing.SystemColors.Control
		Me.tpFormAnoto.Controls.Add(Me.cbLockPrintOnDemandFunctionality)
		Me.tpFormAnoto.Controls.Add(Me.cbLockEditCurrentPatternRanges)
		Me.tpFormAnoto.Controls.Add(Me.cbLockDeletePatternRange)
		Me.tpFormAnoto.Controls.Add(Me.cbLockAddPADFile)
		Me.tpFormAnoto.Location = New System.Drawing.Point(4, 22)
		Me.tpFormAnoto.Name = "tpFormAnoto"
		Me.tpFormAnoto.Padding = New System.Windows.Forms.Padding(3)
		Me.tpFormAnoto.Size = New System.Drawing.Size(363, 339)
		Me.tpFormAnoto.TabIndex = 2
		Me.tpFormAnoto.Text = "Anoto"
		'
		'cbLockPrintOnDemandFunctionality
		'
		Me.cbLockPrintOnDemandFunctionality.AutoSize = true
		Me.cbLockPrintOnDemandFunctionality.Location = New System.Drawing.Point(6, 75)
		Me.cbLockPrintOnDemandFunctionality.Name = "cbLockPrintOnDemandFunctionality"
		Me.cbLockPrintOnDemandFunctionality.Size = New System.Drawing.Size(196, 17)
		Me.cbLockPrintOnDemandFunctionality.TabIndex = 15
		Me.cbLockPrintOnDemandFunctionality.Text = "Lock Print On Demand Functionality"
		Me.cbLockPrintOnDemandFunctionality.UseVisualStyleBackColor = true
		'
		'cbLockEditCurrentPatternRanges
		'
		Me.cbLockEditCurrentPatternRanges.AutoSize = true
		Me.cbLockEditCurrentPatternRanges.Location = New System.Drawing.Point(6, 29)
		Me.cbLockEditCurrentPatternRanges.Name = "cbLockEditCurrentPatternRanges"
		Me.cbLockEditCurrentPatternRanges.Size = New System.Drawing.Size(218, 17)
		Me.cbLockEditCurrentPatternRanges.TabIndex = 14
		Me.cbLockEditCurrentPatternRanges.Text = "Lock ability to edit current pattern ranges"
		Me.cbLockEditCurrentPatternRanges.UseVisualStyleBackColor = true
		'
		'cbLockDeletePatternRange
		'
		Me.cbLockDeletePatternRange.AutoSize = true
		Me.cbLockDeletePatternRange.Location = New System.Drawing.Point(6, 52)
		Me.cbLockDeletePatternRange.Name = "cbLockDeletePatternRange"
		Me.cbLockDeletePatternRange.Size = New System.Drawing.Size(230, 17)
		Me.cbLockDeletePatternRange.TabIndex = 13
		Me.cbLockDeletePatternRange.Text = "Lock ability to delete current pattern ranges"
		Me.cbLockDeletePatternRange.UseVisualStyleBackColor = true
		'
		'cbLockAddPADFile
		'
		Me.cbLockAddPADFile.AutoSize = true
		Me.cbLockAddPADFile.Location = New System.Drawing.Point(6, 6)
		Me.cbLockAddPADFile.Name = "cbLockAddPADFile"
		Me.cbLockAddPADFile.Size = New System.Drawing.Size(123, 17)
		Me.cbLockAddPADFile.TabIndex = 12
		Me.cbLockAddPADFile.Text = "Lock ""Add PAD file"""
		Me.cbLockAddPADFile.UseVisualStyleBackColor = true
		'
		'tpFormOther
		'
		Me.tpFormOther.BackColor = System.Drawing.SystemColors.Control
		Me.tpFormOther.Controls.Add(Me.cbLockSubFormsTab)
		Me.tpFormOther.Controls.Add(Me.cbLockAdvancedTab)
		Me.tpFormOther.Controls.Add(Me.cbLockLexicaTab)
		Me.tpFormOther.Controls.Add(Me.cbLockAttachmentsTab)
		Me.tpFormOther.Controls.Add(Me.cbLockSessionsTab)
		Me.tpFormOther.Controls.Add(Me.cbLockSecurityTab)
		Me.tpFormOther.Location = New System.Drawing.Point(4, 22)
		Me.tpFormOther.Name = "tpFormOther"
		Me.tpFormOther.Padding = New System.Windows.Forms.Padding(3)
		Me.tpFormOther.Size = New System.Drawing.Size(363, 339)
		Me.tpFormOther.TabIndex = 3
		Me.tpFormOther.Text = "Other form level"
		'
		'cbLockSubFormsTab
		'
		Me.cbLockSubFormsTab.AutoSize = true
		Me.cbLockSubFormsTab.Location = New System.Drawing.Point(6, 6)
		Me.cbLockSubFormsTab.Name = "cbLockSubFormsTab"
		Me.cbLockSubFormsTab.Size = New System.Drawing.Size(139, 17)
		Me.cbLockSubFormsTab.TabIndex = 17
		Me.cbLockSubFormsTab.Text = "Lock the Sub-Forms tab"
		Me.cbLockSubFormsTab.UseVisualStyleBackColor = true
		'
		'cbLockAdvancedTab
		'
		Me.cbLockAdvancedTab.AutoSize = true
		Me.cbLockAdvancedTab.Location = New System.Drawing.Point(6, 121)
		Me.cbLockAdvancedTab.Name = "cbLockAdvancedTab"
		Me.cbLockAdvancedTab.Size = New System.Drawing.Size(138, 17)
		Me.cbLockAdvancedTab.TabIndex = 16
		Me.cbLockAdvancedTab.Text = "Lock the Advanced tab"
		Me.cbLockAdvancedTab.UseVisualStyleBackColor = true
		'
		'cbLockLexicaTab
		'
		Me.cbLockLexicaTab.AutoSize = true
		Me.cbLockLexicaTab.Location = New System.Drawing.Point(6, 98)
		Me.cbLockLexicaTab.Name = "cbLockLexicaTab"
		Me.cbLockLexicaTab.Size = New System.Drawing.Size(120, 17)
		Me.cbLockLexicaTab.TabIndex = 14
		Me.cbLockLexicaTab.Text = "Lock the Lexica tab"
		Me.cbLockLexicaTab.UseVisualStyleBackColor = true
		'
		'cbLockAttachmentsTab
		'
		Me.cbLockAttachmentsTab.AutoSize = true
		Me.cbLockAttachmentsTab.Location = New System.Drawing.Point(6, 75)
		Me.cbLockAttachmentsTab.Name = "cbLockAttachmentsTab"
		Me.cbLockAttachmentsTab.Size = New System.Drawing.Size(148, 17)
		Me.cbLockAttachmentsTab.TabIndex = 15
		Me.cbLockAttachmentsTab.Text = "Lock the Attachments tab"
		Me.cbLockAttachmentsTab.UseVisualStyleBackColor = true
		'
		'cbLockSessionsTab
		'
		Me.cbLockSessionsTab.AutoSize = true
		Me.cbLockSessionsTab.Location = New System.Drawing.Point(6, 29)
		Me.cbLockSessionsTab.Name = "cbLockSessionsTab"
		Me.cbLockSessionsTab.Size = New System.Drawing.Size(131, 17)
		Me.cbLockSessionsTab.TabIndex = 12
		Me.cbLockSessionsTab.Text = "Lock the Sessions tab"
		Me.cbLockSessionsTab.UseVisualStyleBackColor = true
		'
		'cbLockSecurityTab
		'
		Me.cbLockSecurityTab.AutoSize = true
		Me.cbLockSecurityTab.Location = New System.Drawing.Point(6, 52)
		Me.cbLockSecurityTab.Name = "cbLockSecurityTab"
		Me.cbLockSecurityTab.Size = New System.Drawing.Size(127, 17)
		Me.cbLockSecurityTab.TabIndex = 13
		Me.cbLockSecurityTab.Text = "Lock the Security tab"
		Me.cbLockSecurityTab.UseVisualStyleBackColor = true
		'
		'tpPage
		'
		Me.tpPage.BackColor = System.Drawing.SystemColors.Control
		Me.tpPage.Controls.Add(Me.cbLockEditCurrentPages)
		Me.tpPage.Controls.Add(Me.cbLockDeleteCurrentPages)
		Me.tpPage.Controls.Add(Me.cbLockAddNewPage)
		Me.tpPage.Controls.Add(Me.cbLockCurrentPageOrder)
		Me.tpPage.Location = New System.Drawing.Point(4, 22)
		Me.tpPage.Name = "tpPage"
		Me.tpPage.Padding = New System.Windows.Forms.Padding(3)
		Me.tpPage.Size = New System.Drawing.Size(363, 339)
		Me.tpPage.TabIndex = 4
		Me.tpPage.Text = "Pages"
		'
		'cbLockEditCurrentPages
		'
		Me.cbLockEditCurrentPages.AutoSize = true
		Me.cbLockEditCurrentPages.Location = New System.Drawing.Point(6, 52)
		Me.cbLockEditCurrentPages.Name = "cbLockEditCurrentPages"
		Me.cbLockEditCurrentPages.Size = New System.Drawing.Size(231, 17)
		Me.cbLockEditCurrentPages.TabIndex = 16
		Me.cbLockEditCurrentPages.Text = "Lock ability to edit current pages in the form"
		Me.cbLockEditCurrentPages.UseVisualStyleBackColor = true
		'
		'cbLockDeleteCurrentPages
		'
		Me.cbLockDeleteCurrentPages.AutoSize = true
		Me.cbLockDeleteCurrentPages.Location = New System.Drawing.Point(6, 75)
		Me.cbLockDeleteCurrentPages.Name = "cbLockDeleteCurrentPages"
		Me.cbLockDeleteCurrentPages.Size = New System.Drawing.Size(255, 17)
		Me.cbLockDeleteCurrentPages.TabIndex = 15
		Me.cbLockDeleteCurrentPages.Text = "Lock ability to delete current pages from the form"
		Me.cbLockDeleteCurrentPages.UseVisualStyleBackColor = true
		'
		'cbLockAddNewPage
		'
		Me.cbLockAddNewPage.AutoSize = true
		Me.cbLockAddNewPage.Location = New System.Drawing.Point(6, 29)
		Me.cbLockAddNewPage.Name = "cbLockAddNewPage"
		Me.cbLockAddNewPage.Size = New System.Drawing.Size(220, 17)
		Me.cbLockAddNewPage.TabIndex = 14
		Me.cbLockAddNewPage.Text = "Lock ability to add new pages to the form"
		Me.cbLockAddNewPage.UseVisualStyleBackColor = true
		'
		'cbLockCurrentPageOrder
		'
		Me.cbLockCurrentPageOrder.AutoSize = true
		Me.cbLockCurrentPageOrder.Location = New System.Drawing.Point(6, 6)
		Me.cbLockCurrentPageOrder.Name = "cbLockCurrentPageOrder"
		Me.cbLockCurrentPageOrder.Size = New System.Drawing.Size(285, 17)
		Me.cbLockCurrentPageOrder.TabIndex = 13
		Me.cbLockCurrentPageOrder.Text = "Lock ability to change the page order for current pages"
		Me.cbLockCurrentPageOrder.UseVisualStyleBackColor = true
		'
		'tpFields
		'
		Me.tpFields.BackColor = System.Drawing.SystemColors.Control
		Me.tpFields.Controls.Add(Me.cbLockResizeCurrentFields)
		Me.tpFields.Controls.Add(Me.cbLockAddNewFields)
		Me.tpFields.Controls.Add(Me.cbLockCurrentTabOrder)
		Me.tpFields.Controls.Add(Me.cbLockDeleteCurrentFields)
		Me.tpFields.Controls.Add(Me.cbLockMoveCurrentFields)
		Me.tpFields.Controls.Add(Me.cbLockEditCurrentFields)
		Me.tpFields.Location = New System.Drawing.Point(4, 22)
		Me.tpFields.Name = "tpFields"
		Me.tpFields.Padding = New System.Windows.Forms.Padding(3)
		Me.tpFields.Size = New System.Drawing.Size(363, 339)
		Me.tpFields.TabIndex = 5
		Me.tpFields.Text = "Fields"
		'
		'cbLockResizeCurrentFields
		'
		Me.cbLockResizeCurrentFields.AutoSize = true
		Me.cbLockResizeCurrentFields.Location = New System.Drawing.Point(6, 52)
		Me.cbLockResizeCurrentFields.Name = "cbLockResizeCurrentFields"
		Me.cbLockResizeCurrentFields.Size = New System.Drawing.Size(184, 17)
		Me.cbLockResizeCurrentFields.TabIndex = 20
		Me.cbLockResizeCurrentFields.Text = "Lock ability to resize current fields"
		Me.cbLockResizeCurrentFields.UseVisualStyleBackColor = true
		'
		'cbLockAddNewFields
		'
		Me.cbLockAddNewFields.AutoSize = true
		Me.cbLockAddNewFields.Location = New System.Drawing.Point(6, 6)
		Me.cbLockAddNewFields.Name = "cbLockAddNewFields"
		Me.cbLockAddNewFields.Size = New System.Drawing.Size(162, 17)
		Me.cbLockAddNewFields.TabIndex = 19
		Me.cbLockAddNewFields.Text = "Lock ability to add new fields"
		Me.cbLockAddNewFields.UseVisualStyleBackColor = true
		'
		'cbLockCurrentTabOrder
		'
		Me.cbLockCurrentTabOrder.AutoSize = true
		Me.cbLockCurrentTabOrder.Location = New System.Drawing.Point(6, 121)
		Me.cbLockCurrentTabOrder.Name = "cbLockCurrentTabOrder"
		Me.cbLockCurrentTabOrder.Size = New System.Drawing.Size(271, 17)
		Me.cbLockCurrentTabOrder.TabIndex = 12
		Me.cbLockCurrentTabOrder.Text = "Lock ability to change the tab order for current fields"
		Me.cbLockCurrentTabOrder.UseVisualStyleBackColor = true
		'
		'cbLockDeleteCurrentFields
		'
		Me.cbLockDeleteCurrentFields.AutoSize = true
		Me.cbLockDeleteCurrentFields.Location = New System.Drawing.Point(6, 98)
		Me.cbLockDeleteCurrentFields.Name = "cbLockDeleteCurrentFields"
		Me.cbLockDeleteCurrentFields.Size = New System.Drawing.Size(186, 17)
		Me.cbLockDeleteCurrentFields.TabIndex = 18
		Me.cbLockDeleteCurrentFields.Text = "Lock ability to delete current fields"
		Me.cbLockDeleteCurrentFields.UseVisualStyleBackColor = true
		'
		'cbLockMoveCurrentFields
		'
		Me.cbLockMoveCurrentFields.AutoSize = true
		Me.cbLockMoveCurrentFields.Location = New System.Drawing.Point(6, 29)
		Me.cbLockMoveCurrentFields.Name = "cbLockMoveCurrentFields"
		Me.cbLockMoveCurrentFields.Size = New System.Drawing.Size(183, 17)
		Me.cbLockMoveCurrentFields.TabIndex = 16
		Me.cbLockMoveCurrentFields.Text = "Lock ability to move current fields"
		Me.cbLockMoveCurrentFields.UseVisualStyleBackColor = true
		'
		'cbLockEditCurrentFields
		'
		Me.cbLockEditCurrentFields.AutoSize = true
		Me.cbLockEditCurrentFields.Location = New System.Drawing.Point(6, 75)
		Me.cbLockEditCurrentFields.Name = "cbLockEditCurrentFields"
		Me.cbLockEditCurrentFields.Size = New System.Drawing.Size(174, 17)
		Me.cbLockEditCurrentFields.TabIndex = 17
		Me.cbLockEditCurrentFields.Text = "Lock ability to edit current fields"
		Me.cbLockEditCurrentFields.UseVisualStyleBackColor = true
		'
		'tpScripting
		'
		Me.tpScripting.BackColor = System.Drawing.SystemColors.Control
		Me.tpScripting.Controls.Add(Me.cbLockScriptingModify)
		Me.tpScripting.Location = New System.Drawing.Point(4, 22)
		Me.tpScripting.Name = "tpScripting"
		Me.tpScripting.Padding = New System.Windows.Forms.Padding(3)
		Me.tpScripting.Size = New System.Drawing.Size(363, 339)
		Me.tpScripting.TabIndex = 6
		Me.tpScripting.Text = "Scripting"
		'
		'cbLockScriptingModify
		'
		Me.cbLockScriptingModify.AutoSize = true
		Me.cbLockScriptingModify.Location = New System.Drawing.Point(6, 6)
		Me.cbLockScriptingModify.Name = "cbLockScriptingModify"
		Me.cbLockScriptingModify.Size = New System.Drawing.Size(166, 17)
		Me.cbLockScriptingModify.TabIndex = 20
		Me.cbLockScriptingModify.Text = "Lock ability to modify scripting"
		Me.cbLockScriptingModify.UseVisualStyleBackColor = true
		'
		'tpValidation
		'
		Me.tpValidation.BackColor = System.Drawing.SystemColors.Control
		Me.tpValidation.Controls.Add(Me.cbLockValidationModify)
		Me.tpValidation.Location = New System.Drawing.Point(4, 22)
		Me.tpValidation.Name = "tpValidation"
		Me.tpValidation.Padding = New System.Windows.Forms.Padding(3)
		Me.tpValidation.Size = New System.Drawing.Size(363, 339)
		Me.tpValidation.TabIndex = 7
		Me.tpValidation.Text = "Validation"
		'
		'cbLockValidationModify
		'
		Me.cbLockValidationModify.AutoSize = true
		Me.cbLockValidationModify.Location = New System.Drawing.Point(6, 6)
		Me.cbLockValidationModify.Name = "cbLockValidationModify"
		Me.cbLockValidationModify.Size = New System.Drawing.Size(327, 17)
		Me.cbLockValidationModify.TabIndex = 21
		Me.cbLockValidationModify.Text = "Lock ability to modify validation rules using validation rules editor"
		Me.cbLockValidationModify.UseVisualStyleBackColor = true
		'
		'btnEditPassword
		'
		Me.btnEditPassword.Location = New System.Drawing.Point(291, 31)
		Me.btnEditPassword.Name = "btnEditPassword"
		Me.btnEditPassword.Size = New System.Drawing.Size(108, 23)
		Me.btnEditPassword.TabIndex = 17
		Me.btnEditPassword.Text = "Edit Password"
		Me.btnEditPassword.UseVisualStyleBackColor = true
		'
		'cbLockForm
		'
		Me.cbLockForm.AutoSize = true
		Me.cbLockForm.Location = New System.Drawing.Point(13, 21)
		Me.cbLockForm.Name = "cbLockForm"
		Me.cbLockForm.Size = New System.Drawing.Size(115, 17)
		Me.cbLockForm.TabIndex = 14
		Me.cbLockForm.Text = "Lock this form now"
		Me.cbLockForm.UseVisualStyleBackColor = true
		'
		'btnConfirmPassword
		'
		Me.btnConfirmPassword.Location = New System.Drawing.Point(291, 4)
		Me.btnConfirmPassword.Name = "btnConfirmPassword"
		Me.btnConfirmPassword.Size = New System.Drawing.Size(108, 23)
		Me.btnConfirmPassword.TabIndex = 13
		Me.btnConfirmPassword.Text = "Confirm Password"
		Me.btnConfirmPassword.UseVisualStyleBackColor = true
		'
		'lblPassword
		'
		Me.lblPassword.AutoSize = true
		Me.lblPassword.Location = New System.Drawing.Point(128, 5)
		Me.lblPassword.Name = "lblPassword"
		Me.lblPassword.Size = New System.Drawing.Size(53, 13)
		Me.lblPassword.TabIndex = 12
		Me.lblPassword.Text = "Password"
		'
		'tbPassword
		'
		Me.tbPassword.Location = New System.Drawing.Point(131, 23)
		Me.tbPassword.Name = "tbPassword"
		Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
		Me.tbPassword.Size = New System.Drawing.Size(145, 20)
		Me.tbPassword.TabIndex = 11
		Me.tbPassword.UseSystemPasswordChar = true
		'
		'pbFormLock
		'
		Me.pbFormLock.BackColor = System.Drawing.SystemColors.Window
		Me.pbFormLock.Location = New System.Drawing.Point(5, 581)
		Me.pbFormLock.Name = "pbFormLock"
		Me.pbFormLock.Size = New System.Drawing.Size(32, 32)
		Me.pbFormLock.TabIndex = 3
		Me.pbFormLock.TabStop = false
		'
		'tbFormLock
		'
		Me.tbFormLock.BackColor = System.Drawing.SystemColors.Control
		Me.tbFormLock.Location = New System.Drawing.Point(39, 588)
		Me.tbFormLock.Name = "tbFormLock"
		Me.tbFormLock.ReadOnly = true
		Me.tbFormLock.Size = New System.Drawing.Size(174, 20)
		Me.tbFormLock.TabIndex = 4
		'
		'ImageList1
		'
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"),System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		Me.ImageList1.Images.SetKeyName(0, "form_unlock_32.png")
		Me.ImageList1.Images.SetKeyName(1, "form_lock_32.png")
		'
		'TBCustomHeight
		'
		Me.TBCustomHeight.Enabled = false
		Me.TBCustomHeight.Location = New System.Drawing.Point(192, 216)
		Me.TBCustomHeight.Name = "TBCustomHeight"
		Me.TBCustomHeight.Size = New System.Drawing.Size(64, 20)
		Me.TBCustomHeight.TabIndex = 7
		'
		'TBCustomWidth
		'
		Me.TBCustomWidth.Enabled = false
		Me.TBCustomWidth.Location = New System.Drawing.Point(96, 216)
		Me.TBCustomWidth.Name = "TBCustomWidth"
		Me.TBCustomWidth.Size = New System.Drawing.Size(64, 20)
		Me.TBCustomWidth.TabIndex = 6
		'
		'MEFormID
		'
		Me.MEFormID.AllowExtended = false
		Me.MEFormID.AllowSpaces = false
		Me.MEFormID.Location = New System.Drawing.Point(96, 16)
		Me.MEFormID.Name = "MEFormID"
		Me.MEFormID.Size = New System.Drawing.Size(64, 24)
		Me.MEFormID.TabIndex = 0
		'
		'TBVersion
		'
		Me.TBVersion.Location = New System.Drawing.Point(96, 112)
		Me.TBVersion.Name = "TBVersion"
		Me.TBVersion.Size = New System.Drawing.Size(64, 20)
		Me.TBVersion.TabIndex = 3
		'
		'ucSubForms
		'
		Me.ucSubForms.Location = New System.Drawing.Point(8, 8)
		Me.ucSubForms.Name = "ucSubForms"
		Me.ucSubForms.Size = New System.Drawing.Size(392, 416)
		Me.ucSubForms.TabIndex = 0
		'
		'ucd
		'
		Me.ucd.Location = New System.Drawing.Point(24, 8)
		Me.ucd.Name = "ucd"
		Me.ucd.PicklistMode = false
		Me.ucd.PicklistName = ""
		Me.ucd.PicklistOrigName = ""
		Me.ucd.Size = New System.Drawing.Size(368, 408)
		Me.ucd.TabIndex = 0
		'
		'TBInstances
		'
		Me.TBInstances.Location = New System.Drawing.Point(224, 179)
		Me.TBInstances.Name = "TBInstances"
		Me.TBInstances.Size = New System.Drawing.Size(48, 20)
		Me.TBInstances.TabIndex = 8
		'
		'MEAnotoBeginOct4
		'
		Me.MEAnotoBeginOct4.AllowExtended = false
		Me.MEAnotoBeginOct4.AllowSpaces = false
		Me.MEAnotoBeginOct4.Enabled = false
		Me.MEAnotoBeginOct4.Location = New System.Drawing.Point(160, 179)
		Me.MEAnotoBeginOct4.Name = "MEAnotoBeginOct4"
		Me.MEAnotoBeginOct4.Size = New System.Drawing.Size(40, 24)
		Me.MEAnotoBeginOct4.TabIndex = 7
		'
		'ucatt
		'
		Me.ucatt.Location = New System.Drawing.Point(8, 8)
		Me.ucatt.Name = "ucatt"
		Me.ucatt.Size = New System.Drawing.Size(392, 440)
		Me.ucatt.TabIndex = 0
		'
		'TBRecoThreshold
		'
		Me.TBRecoThreshold.Location = New System.Drawing.Point(96, 104)
		Me.TBRecoThreshold.Name = "TBRecoThreshold"
		Me.TBRecoThreshold.Size = New System.Drawing.Size(64, 20)
		Me.TBRecoThreshold.TabIndex = 4
		'
		'ucbr
		'
		Me.ucbr.Location = New System.Drawing.Point(24, 8)
		Me.ucbr.Name = "ucbr"
		Me.ucbr.Size = New System.Drawing.Size(368, 384)
		Me.ucbr.TabIndex = 0
		'
		'ucext
		'
		Me.ucext.Location = New System.Drawing.Point(8, 16)
		Me.ucext.Name = "ucext"
		Me.ucext.Size = New System.Drawing.Size(504, 424)
		Me.ucext.TabIndex = 0
		'
		'MFFormProp
		'
		Me.AcceptButton = Me.BtnOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.BtnCancel
		Me.ClientSize = New System.Drawing.Size(519, 621)
		Me.ControlBox = false
		Me.Controls.Add(Me.tbFormLock)
		Me.Controls.Add(Me.pbFormLock)
		Me.Controls.Add(Me.TabControl1)
		Me.Controls.Add(Me.BtnCancel)
		Me.Controls.Add(Me.BtnOK)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = true
		Me.MinimizeBox = false
		Me.Name = "MFFormProp"
		Me.ShowInTaskbar = false
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Form Properties"
		Me.TPGeneral.ResumeLayout(false)
		Me.TPGeneral.PerformLayout
		Me.TPDatapath.ResumeLayout(false)
		Me.TPBusinessRule.ResumeLayout(false)
		Me.TPAnoto.ResumeLayout(false)
		Me.TPAnoto.PerformLayout
		Me.GBAnotoCache.ResumeLayout(false)
		Me.GBAnotoCache.PerformLayout
		Me.TPSecurity.ResumeLayout(false)
		Me.TPSessions.ResumeLayout(false)
		Me.TPSessions.PerformLayout
		Me.TabControl1.ResumeLayout(false)
		Me.tpSubforms.ResumeLayout(false)
		Me.TPAttachments.ResumeLayout(false)
		Me.TPLexica.ResumeLayout(false)
		Me.TPLexica.PerformLayout
		Me.TPAdvanced.ResumeLayout(false)
		Me.TPAdvanced.PerformLayout
		Me.TPExtensions.ResumeLayout(false)
		Me.tpFormLock.ResumeLayout(false)
		Me.tpFormLock.PerformLayout
		Me.tcFormLock.ResumeLayout(false)
		Me.tpFormGeneral.ResumeLayout(false)
		Me.tpFormGeneral.PerformLayout
		Me.tpFormDatapath.ResumeLayout(false)
		Me.tpFormDatapath.PerformLayout
		Me.tpFormAnoto.ResumeLayout(false)
		Me.tpFormAnoto.PerformLayout
		Me.tpFormOther.ResumeLayout(false)
		Me.tpFormOther.PerformLayout
		Me.tpPage.ResumeLayout(false)
		Me.tpPage.PerformLayout
		Me.tpFields.ResumeLayout(false)
		Me.tpFields.PerformLayout
		Me.tpScripting.ResumeLayout(false)
		Me.tpScripting.PerformLayout
		Me.tpValidation.ResumeLayout(false)
		Me.tpValidation.PerformLayout
		CType(Me.pbFormLock, System.ComponentModel.ISupportInitialize).EndInit
		Me.ResumeLayout(false)
		Me.PerformLayout

	End Sub
End Class
