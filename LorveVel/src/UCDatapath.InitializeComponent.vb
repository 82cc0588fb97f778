Partial Class UCDatapath
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCDatapath))
        Me.BtnDPDelete = New System.Windows.Forms.Button
        Me.BtnDPAddNew = New System.Windows.Forms.Button
        Me.BtnDPDown = New System.Windows.Forms.Button
        Me.BtnDPUp = New System.Windows.Forms.Button
        Me.LBDatapaths = New System.Windows.Forms.ListBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TPProperties = New System.Windows.Forms.TabPage
        Me.cbSubforms = New System.Windows.Forms.CheckBox
        Me.PNPDFProperties = New System.Windows.Forms.Panel
        Me.cbPDFSubforms = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cbCSVHeaders = New System.Windows.Forms.CheckBox
        Me.TBPDFPageRange = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.CBPDFRegionRenderType = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.CBPDFPageRenderType = New System.Windows.Forms.ComboBox
        Me.CBPDFCheckboxRenderType = New System.Windows.Forms.ComboBox
        Me.CBPDFFreeformRenderType = New System.Windows.Forms.ComboBox
        Me.CBPDFCTextRenderType = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.CBPDFType = New System.Windows.Forms.ComboBox
        Me.cbAllFields = New System.Windows.Forms.CheckBox
        Me.cbBackgroundImages = New System.Windows.Forms.CheckBox
        Me.BtnBusRules = New System.Windows.Forms.Button
        Me.BNAddExtension = New System.Windows.Forms.Button
        Me.LBDPOrderBy = New System.Windows.Forms.Label
        Me.TBDPOrderBy = New System.Windows.Forms.TextBox
        Me.LBDPWhere = New System.Windows.Forms.Label
        Me.TBDPWhere = New System.Windows.Forms.TextBox
        Me.LBDPKeyQuery = New System.Windows.Forms.Label
        Me.TBDPKeyQuery = New System.Windows.Forms.TextBox
        Me.LBDPPassword = New System.Windows.Forms.Label
        Me.TBDPPassword = New System.Windows.Forms.TextBox
        Me.LBDPUsername = New System.Windows.Forms.Label
        Me.TBDPUsername = New System.Windows.Forms.TextBox
        Me.LBDPTable = New System.Windows.Forms.Label
        Me.TBDPTable = New System.Windows.Forms.TextBox
        Me.LBDPHostname = New System.Windows.Forms.Label
        Me.TBDPHostname = New System.Windows.Forms.TextBox
        Me.CBDPExtension = New System.Windows.Forms.ComboBox
        Me.LBDPDatabase = New System.Windows.Forms.Label
        Me.TBDPDatabase = New System.Windows.Forms.TextBox
        Me.LBDPScope = New System.Windows.Forms.Label
        Me.CBDPScope = New System.Windows.Forms.ComboBox
        Me.CBDPType = New System.Windows.Forms.ComboBox
        Me.LBDPType = New System.Windows.Forms.Label
        Me.LBDPName = New System.Windows.Forms.Label
        Me.TBDPName = New System.Windows.Forms.TextBox
        Me.TPDatamap = New System.Windows.Forms.TabPage
        Me.BtnAddAllTabOrder = New System.Windows.Forms.Button
        Me.DGDatamap = New System.Windows.Forms.DataGrid
        Me.DGTSDatamap1 = New System.Windows.Forms.DataGridTableStyle
        Me.DGCSMiField1 = New LorveVel.DataGridTextBoxCombo.DataGridComboBoxColumn
        Me.DGCSCustField1 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DGCSValue1 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DGTSDatamap1p = New System.Windows.Forms.DataGridTableStyle
        Me.DGCSMiField1p = New LorveVel.DataGridTextBoxCombo.DataGridComboBoxColumn
        Me.DGTSDatamap2 = New System.Windows.Forms.DataGridTableStyle
        Me.DGCSMiField2 = New LorveVel.DataGridTextBoxCombo.DataGridComboBoxColumn
        Me.DGCSCustField2 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DGCSUnique2 = New System.Windows.Forms.DataGridBoolColumn
        Me.DGCSValue2 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DGTSDatamap2p = New System.Windows.Forms.DataGridTableStyle
        Me.DGCSMiField2p = New LorveVel.DataGridTextBoxCombo.DataGridComboBoxColumn
        Me.DGCSCustField2p = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DGTSDatamap3 = New System.Windows.Forms.DataGridTableStyle
        Me.DGCSMiField3 = New LorveVel.DataGridTextBoxCombo.DataGridComboBoxColumn
        Me.DGCSCustField3 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DGCSUnique3 = New System.Windows.Forms.DataGridBoolColumn
        Me.DGCSValue3 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DGCSType3 = New LorveVel.DataGridTextBoxCombo.DataGridComboBoxColumn
        Me.DGCSSize3 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.BtnAddAll = New System.Windows.Forms.Button
        Me.BtnDMUp = New System.Windows.Forms.Button
        Me.BtnDMDown = New System.Windows.Forms.Button
        Me.TPImagemap = New System.Windows.Forms.TabPage
        Me.CBIMBackground = New System.Windows.Forms.CheckBox
        Me.LBIMVIewMode = New System.Windows.Forms.Label
        Me.CBIMViewMode = New System.Windows.Forms.ComboBox
        Me.LBIMImagepath = New System.Windows.Forms.Label
        Me.TBIMImagepath = New System.Windows.Forms.TextBox
        Me.CBIMOutputType = New System.Windows.Forms.ComboBox
        Me.LBIMOutputType = New System.Windows.Forms.Label
        Me.TBIMH = New System.Windows.Forms.TextBox
        Me.TBIMW = New System.Windows.Forms.TextBox
        Me.TBIMY = New System.Windows.Forms.TextBox
        Me.TBIMX = New System.Windows.Forms.TextBox
        Me.CBIMPage = New System.Windows.Forms.ComboBox
        Me.LBIMPage = New System.Windows.Forms.Label
        Me.CBIMType = New System.Windows.Forms.ComboBox
        Me.LBIMType = New System.Windows.Forms.Label
        Me.LBIMH = New System.Windows.Forms.Label
        Me.LBIMW = New System.Windows.Forms.Label
        Me.LBIMY = New System.Windows.Forms.Label
        Me.LBIMX = New System.Windows.Forms.Label
        Me.LBIMColorDepth = New System.Windows.Forms.Label
        Me.CBIMColorDepth = New System.Windows.Forms.ComboBox
        Me.LBIMResolution = New System.Windows.Forms.Label
        Me.CBIMResolution = New System.Windows.Forms.ComboBox
        Me.CBIMFormat = New System.Windows.Forms.ComboBox
        Me.LBIMFormat = New System.Windows.Forms.Label
        Me.LBIMCustField = New System.Windows.Forms.Label
        Me.TBIMCustField = New System.Windows.Forms.TextBox
        Me.CBIMMiField = New System.Windows.Forms.ComboBox
        Me.LBIMMiField = New System.Windows.Forms.Label
        Me.BtnIMDown = New System.Windows.Forms.Button
        Me.BtnIMUp = New System.Windows.Forms.Button
        Me.LBImagemaps = New System.Windows.Forms.ListBox
        Me.BtnAddIM = New System.Windows.Forms.Button
        Me.BtnDelIM = New System.Windows.Forms.Button
        Me.TPImpersonation = New System.Windows.Forms.TabPage
        Me.Label9 = New System.Windows.Forms.Label
        Me.tbImpsPassword = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbImpsDomain = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tbImpsUsername = New System.Windows.Forms.TextBox
        Me.TabControl1.SuspendLayout()
        Me.TPProperties.SuspendLayout()
        Me.PNPDFProperties.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TPDatamap.SuspendLayout()
        CType(Me.DGDatamap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TPImagemap.SuspendLayout()
        Me.TPImpersonation.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnDPDelete
        '
        Me.BtnDPDelete.Enabled = False
        Me.BtnDPDelete.Location = New System.Drawing.Point(304, 37)
        Me.BtnDPDelete.Name = "BtnDPDelete"
        Me.BtnDPDelete.Size = New System.Drawing.Size(56, 32)
        Me.BtnDPDelete.TabIndex = 4
        Me.BtnDPDelete.Text = "Delete"
        '
        'BtnDPAddNew
        '
        Me.BtnDPAddNew.Location = New System.Drawing.Point(304, 0)
        Me.BtnDPAddNew.Name = "BtnDPAddNew"
        Me.BtnDPAddNew.Size = New System.Drawing.Size(56, 32)
        Me.BtnDPAddNew.TabIndex = 3
        Me.BtnDPAddNew.Text = "Add"
        '
        'BtnDPDown
        '
        Me.BtnDPDown.Enabled = False
        Me.BtnDPDown.Image = CType(resources.GetObject("BtnDPDown.Image"), System.Drawing.Image)
        Me.BtnDPDown.Location = New System.Drawing.Point(264, 37)
        Me.BtnDPDown.Name = "BtnDPDown"
        Me.BtnDPDown.Size = New System.Drawing.Size(32, 32)
        Me.BtnDPDown.TabIndex = 2
        '
        'BtnDPUp
        '
        Me.BtnDPUp.Enabled = False
        Me.BtnDPUp.Image = CType(resources.GetObject("BtnDPUp.Image"), System.Drawing.Image)
        Me.BtnDPUp.Location = New System.Drawing.Point(264, 0)
        Me.BtnDPUp.Name = "BtnDPUp"
        Me.BtnDPUp.Size = New System.Drawing.Size(32, 32)
        Me.BtnDPUp.TabIndex = 1
        '
        'LBDatapaths
        '
        Me.LBDatapaths.Location = New System.Drawing.Point(0, 0)
        Me.LBDatapaths.Name = "LBDatapaths"
        Me.LBDatapaths.Size = New System.Drawing.Size(256, 69)
        Me.LBDatapaths.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TPProperties)
        Me.TabControl1.Controls.Add(Me.TPDatamap)
        Me.TabControl1.Controls.Add(Me.TPImagemap)
        Me.TabControl1.Controls.Add(Me.TPImpersonation)
        Me.TabControl1.Location = New System.Drawing.Point(0, 80)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(360, 328)
        Me.TabControl1.TabIndex = 5
        Me.TabControl1.Visible = False
        '
        'TPProperties
        '
        Me.TPProperties.Controls.Add(Me.cbSubforms)
        Me.TPProperties.Controls.Add(Me.PNPDFProperties)
        Me.TPProperties.Controls.Add(Me.cbAllFields)
        Me.TPProperties.Controls.Add(Me.cbBackgroundImages)
        Me.TPProperties.Controls.Add(Me.BtnBusRules)
        Me.TPProperties.Controls.Add(Me.BNAddExtension)
        Me.TPProperties.Controls.Add(Me.LBDPOrderBy)
        Me.TPProperties.Controls.Add(Me.TBDPOrderBy)
        Me.TPProperties.Controls.Add(Me.LBDPWhere)
        Me.TPProperties.Controls.Add(Me.TBDPWhere)
        Me.TPProperties.Controls.Add(Me.LBDPKeyQuery)
        Me.TPProperties.Controls.Add(Me.TBDPKeyQuery)
        Me.TPProperties.Controls.Add(Me.LBDPPassword)
        Me.TPProperties.Controls.Add(Me.TBDPPassword)
        Me.TPProperties.Controls.Add(Me.LBDPUsername)
        Me.TPProperties.Controls.Add(Me.TBDPUsername)
        Me.TPProperties.Controls.Add(Me.LBDPTable)
        Me.TPProperties.Controls.Add(Me.TBDPTable)
        Me.TPProperties.Controls.Add(Me.LBDPHostname)
        Me.TPProperties.Controls.Add(Me.TBDPHostname)
        Me.TPProperties.Controls.Add(Me.CBDPExtension)
        Me.TPProperties.Controls.Add(Me.LBDPDatabase)
        Me.TPProperties.Controls.Add(Me.TBDPDatabase)
        Me.TPProperties.Controls.Add(Me.LBDPScope)
        Me.TPProperties.Controls.Add(Me.CBDPScope)
        Me.TPProperties.Controls.Add(Me.CBDPType)
        Me.TPProperties.Controls.Add(Me.LBDPType)
        Me.TPProperties.Controls.Add(Me.LBDPName)
        Me.TPProperties.Controls.Add(Me.TBDPName)
        Me.TPProperties.Location = New System.Drawing.Point(4, 22)
        Me.TPProperties.Name = "TPProperties"
        Me.TPProperties.Size = New System.Drawing.Size(352, 302)
        Me.TPProperties.TabIndex = 0
        Me.TPProperties.Text = "Properties"
        '
        'cbSubforms
        '
        Me.cbSubforms.Enabled = False
        Me.cbSubforms.Location = New System.Drawing.Point(24, 103)
        Me.cbSubforms.Name = "cbSubforms"
        Me.cbSubforms.Size = New System.Drawing.Size(248, 24)
        Me.cbSubforms.TabIndex = 188
        Me.cbSubforms.Text = "Include Sub-Form Data in Output"
        Me.cbSubforms.Visible = False
        '
        'PNPDFProperties
        '
        Me.PNPDFProperties.Controls.Add(Me.cbPDFSubforms)
        Me.PNPDFProperties.Controls.Add(Me.Label6)
        Me.PNPDFProperties.Controls.Add(Me.cbCSVHeaders)
        Me.PNPDFProperties.Controls.Add(Me.TBPDFPageRange)
        Me.PNPDFProperties.Controls.Add(Me.GroupBox1)
        Me.PNPDFProperties.Controls.Add(Me.Label1)
        Me.PNPDFProperties.Controls.Add(Me.CBPDFType)
        Me.PNPDFProperties.Location = New System.Drawing.Point(8, 103)
        Me.PNPDFProperties.Name = "PNPDFProperties"
        Me.PNPDFProperties.Size = New System.Drawing.Size(336, 196)
        Me.PNPDFProperties.TabIndex = 161
        Me.PNPDFProperties.Visible = False
        '
        'cbPDFSubforms
        '
        Me.cbPDFSubforms.AutoSize = True
        Me.cbPDFSubforms.Location = New System.Drawing.Point(210, 157)
        Me.cbPDFSubforms.Name = "cbPDFSubforms"
        Me.cbPDFSubforms.Size = New System.Drawing.Size(110, 17)
        Me.cbPDFSubforms.TabIndex = 188
        Me.cbPDFSubforms.Text = "Append Subforms"
        Me.cbPDFSubforms.UseVisualStyleBackColor = True
        Me.cbPDFSubforms.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 172)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 13)
        Me.Label6.TabIndex = 187
        Me.Label6.Text = "Page Ranges"
        '
        'cbCSVHeaders
        '
        Me.cbCSVHeaders.Enabled = False
        Me.cbCSVHeaders.Location = New System.Drawing.Point(0, -13)
        Me.cbCSVHeaders.Name = "cbCSVHeaders"
        Me.cbCSVHeaders.Size = New System.Drawing.Size(248, 24)
        Me.cbCSVHeaders.TabIndex = 162
        Me.cbCSVHeaders.Text = "Include Field Headers"
        Me.cbCSVHeaders.Visible = False
        '
        'TBPDFPageRange
        '
        Me.TBPDFPageRange.Location = New System.Drawing.Point(86, 172)
        Me.TBPDFPageRange.Name = "TBPDFPageRange"
        Me.TBPDFPageRange.Size = New System.Drawing.Size(226, 20)
        Me.TBPDFPageRange.TabIndex = 172
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.CBPDFRegionRenderType)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.CBPDFPageRenderType)
        Me.GroupBox1.Controls.Add(Me.CBPDFCheckboxRenderType)
        Me.GroupBox1.Controls.Add(Me.CBPDFFreeformRenderType)
        Me.GroupBox1.Controls.Add(Me.CBPDFCTextRenderType)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(312, 137)
        Me.GroupBox1.TabIndex = 171
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Rendering"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 89)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 16)
        Me.Label10.TabIndex = 188
        Me.Label10.Text = "Regions"
        '
        'CBPDFRegionRenderType
        '
        Me.CBPDFRegionRenderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBPDFRegionRenderType.Items.AddRange(New Object() {"Do not render", "Render"})
        Me.CBPDFRegionRenderType.Location = New System.Drawing.Point(176, 89)
        Me.CBPDFRegionRenderType.Name = "CBPDFRegionRenderType"
        Me.CBPDFRegionRenderType.Size = New System.Drawing.Size(128, 21)
        Me.CBPDFRegionRenderType.TabIndex = 187
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 113)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 16)
        Me.Label5.TabIndex = 186
        Me.Label5.Text = "Pages"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 16)
        Me.Label4.TabIndex = 185
        Me.Label4.Text = "Checkbox Groups"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 184
        Me.Label3.Text = "Freeforms"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 183
        Me.Label2.Text = "Text Fields"
        '
        'CBPDFPageRenderType
        '
        Me.CBPDFPageRenderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBPDFPageRenderType.Items.AddRange(New Object() {"None", "Ink"})
        Me.CBPDFPageRenderType.Location = New System.Drawing.Point(176, 113)
        Me.CBPDFPageRenderType.Name = "CBPDFPageRenderType"
        Me.CBPDFPageRenderType.Size = New System.Drawing.Size(128, 21)
        Me.CBPDFPageRenderType.TabIndex = 182
        '
        'CBPDFCheckboxRenderType
        '
        Me.CBPDFCheckboxRenderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBPDFCheckboxRenderType.Items.AddRange(New Object() {"None", "Symbol", "Clean Ink", "All Ink", "Symbol + Clean Ink", "Symbol + All Ink"})
        Me.CBPDFCheckboxRenderType.Location = New System.Drawing.Point(176, 64)
        Me.CBPDFCheckboxRenderType.Name = "CBPDFCheckboxRenderType"
        Me.CBPDFCheckboxRenderType.Size = New System.Drawing.Size(128, 21)
        Me.CBPDFCheckboxRenderType.TabIndex = 181
        '
        'CBPDFFreeformRenderType
        '
        Me.CBPDFFreeformRenderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBPDFFreeformRenderType.Items.AddRange(New Object() {"None", "Field Values", "Ink if no Text", "Ink"})
        Me.CBPDFFreeformRenderType.Location = New System.Drawing.Point(176, 40)
        Me.CBPDFFreeformRenderType.Name = "CBPDFFreeformRenderType"
        Me.CBPDFFreeformRenderType.Size = New System.Drawing.Size(128, 21)
        Me.CBPDFFreeformRenderType.TabIndex = 180
        '
        'CBPDFCTextRenderType
        '
        Me.CBPDFCTextRenderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBPDFCTextRenderType.Items.AddRange(New Object() {"None", "Field Values", "Clean Ink", "All Ink"})
        Me.CBPDFCTextRenderType.Location = New System.Drawing.Point(176, 16)
        Me.CBPDFCTextRenderType.Name = "CBPDFCTextRenderType"
        Me.CBPDFCTextRenderType.Size = New System.Drawing.Size(128, 21)
        Me.CBPDFCTextRenderType.TabIndex = 179
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 166
        Me.Label1.Text = "PDF Type"
        '
        'CBPDFType
        '
        Me.CBPDFType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBPDFType.Items.AddRange(New Object() {"Vector", "Bitmap"})
        Me.CBPDFType.Location = New System.Drawing.Point(88, 8)
        Me.CBPDFType.Name = "CBPDFType"
        Me.CBPDFType.Size = New System.Drawing.Size(128, 21)
        Me.CBPDFType.TabIndex = 161
        '
        'cbAllFields
        '
        Me.cbAllFields.Enabled = False
        Me.cbAllFields.Location = New System.Drawing.Point(8, 81)
        Me.cbAllFields.Name = "cbAllFields"
        Me.cbAllFields.Size = New System.Drawing.Size(248, 24)
        Me.cbAllFields.TabIndex = 187
        Me.cbAllFields.Text = "Include All Fields in Output"
        Me.cbAllFields.Visible = False
        '
        'cbBackgroundImages
        '
        Me.cbBackgroundImages.Enabled = False
        Me.cbBackgroundImages.Location = New System.Drawing.Point(8, 96)
        Me.cbBackgroundImages.Name = "cbBackgroundImages"
        Me.cbBackgroundImages.Size = New System.Drawing.Size(248, 24)
        Me.cbBackgroundImages.TabIndex = 159
        Me.cbBackgroundImages.Text = "Include Background Images in Session File"
        Me.cbBackgroundImages.Visible = False
        '
        'BtnBusRules
        '
        Me.BtnBusRules.Location = New System.Drawing.Point(264, 272)
        Me.BtnBusRules.Name = "BtnBusRules"
        Me.BtnBusRules.Size = New System.Drawing.Size(80, 24)
        Me.BtnBusRules.TabIndex = 14
        Me.BtnBusRules.Text = "Bus. Rules..."
        Me.BtnBusRules.Visible = False
        '
        'BNAddExtension
        '
        Me.BNAddExtension.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BNAddExtension.Location = New System.Drawing.Point(268, 57)
        Me.BNAddExtension.Name = "BNAddExtension"
        Me.BNAddExtension.Size = New System.Drawing.Size(24, 24)
        Me.BNAddExtension.TabIndex = 6
        Me.BNAddExtension.Text = "..."
        '
        'LBDPOrderBy
        '
        Me.LBDPOrderBy.Location = New System.Drawing.Point(8, 208)
        Me.LBDPOrderBy.Name = "LBDPOrderBy"
        Me.LBDPOrderBy.Size = New System.Drawing.Size(72, 16)
        Me.LBDPOrderBy.TabIndex = 158
        Me.LBDPOrderBy.Text = "Order By"
        Me.LBDPOrderBy.Visible = False
        '
        'TBDPOrderBy
        '
        Me.TBDPOrderBy.Location = New System.Drawing.Point(8, 224)
        Me.TBDPOrderBy.Name = "TBDPOrderBy"
        Me.TBDPOrderBy.Size = New System.Drawing.Size(152, 20)
        Me.TBDPOrderBy.TabIndex = 13
        Me.TBDPOrderBy.Visible = False
        '
        'LBDPWhere
        '
        Me.LBDPWhere.Location = New System.Drawing.Point(176, 168)
        Me.LBDPWhere.Name = "LBDPWhere"
        Me.LBDPWhere.Size = New System.Drawing.Size(152, 16)
        Me.LBDPWhere.TabIndex = 156
        Me.LBDPWhere.Text = "Filter (SQL ""WHERE"" clause)"
        Me.LBDPWhere.Visible = False
        '
        'TBDPWhere
        '
        Me.TBDPWhere.Location = New System.Drawing.Point(176, 184)
        Me.TBDPWhere.Name = "TBDPWhere"
        Me.TBDPWhere.Size = New System.Drawing.Size(168, 20)
        Me.TBDPWhere.TabIndex = 12
        Me.TBDPWhere.Visible = False
        '
        'LBDPKeyQuery
        '
        Me.LBDPKeyQuery.Location = New System.Drawing.Point(8, 168)
        Me.LBDPKeyQuery.Name = "LBDPKeyQuery"
        Me.LBDPKeyQuery.Size = New System.Drawing.Size(72, 16)
        Me.LBDPKeyQuery.TabIndex = 154
        Me.LBDPKeyQuery.Text = "Key Query"
        Me.LBDPKeyQuery.Visible = False
        '
        'TBDPKeyQuery
        '
        Me.TBDPKeyQuery.Location = New System.Drawing.Point(8, 184)
        Me.TBDPKeyQuery.Name = "TBDPKeyQuery"
        Me.TBDPKeyQuery.Size = New System.Drawing.Size(152, 20)
        Me.TBDPKeyQuery.TabIndex = 11
        Me.TBDPKeyQuery.Visible = False
        '
        'LBDPPassword
        '
        Me.LBDPPassword.Location = New System.Drawing.Point(176, 128)
        Me.LBDPPassword.Name = "LBDPPassword"
        Me.LBDPPassword.Size = New System.Drawing.Size(72, 16)
        Me.LBDPPassword.TabIndex = 152
        Me.LBDPPassword.Text = "Password"
        Me.LBDPPassword.Visible = False
        '
        'TBDPPassword
        '
        Me.TBDPPassword.Location = New System.Drawing.Point(176, 144)
        Me.TBDPPassword.Name = "TBDPPassword"
        Me.TBDPPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TBDPPassword.Size = New System.Drawing.Size(168, 20)
        Me.TBDPPassword.TabIndex = 10
        Me.TBDPPassword.Visible = False
        '
        'LBDPUsername
        '
        Me.LBDPUsername.Location = New System.Drawing.Point(8, 128)
        Me.LBDPUsername.Name = "LBDPUsername"
        Me.LBDPUsername.Size = New System.Drawing.Size(72, 16)
        Me.LBDPUsername.TabIndex = 150
        Me.LBDPUsername.Text = "Username"
        Me.LBDPUsername.Visible = False
        '
        'TBDPUsername
        '
        Me.TBDPUsername.Location = New System.Drawing.Point(8, 144)
        Me.TBDPUsername.Name = "TBDPUsername"
        Me.TBDPUsername.Size = New System.Drawing.Size(152, 20)
        Me.TBDPUsername.TabIndex = 9
        Me.TBDPUsername.Visible = False
        '
        'LBDPTable
        '
        Me.LBDPTable.Location = New System.Drawing.Point(176, 88)
        Me.LBDPTable.Name = "LBDPTable"
        Me.LBDPTable.Size = New System.Drawing.Size(72, 16)
        Me.LBDPTable.TabIndex = 148
        Me.LBDPTable.Text = "Table"
        Me.LBDPTable.Visible = False
        '
        'TBDPTable
        '
        Me.TBDPTable.Location = New System.Drawing.Point(176, 104)
        Me.TBDPTable.Name = "TBDPTable"
        Me.TBDPTable.Size = New System.Drawing.Size(168, 20)
        Me.TBDPTable.TabIndex = 8
        Me.TBDPTable.Visible = False
        '
        'LBDPHostname
        '
        Me.LBDPHostname.Location = New System.Drawing.Point(8, 88)
        Me.LBDPHostname.Name = "LBDPHostname"
        Me.LBDPHostname.Size = New System.Drawing.Size(72, 16)
        Me.LBDPHostname.TabIndex = 146
        Me.LBDPHostname.Text = "Hostname"
        Me.LBDPHostname.Visible = False
        '
        'TBDPHostname
        '
        Me.TBDPHostname.Location = New System.Drawing.Point(8, 104)
        Me.TBDPHostname.Name = "TBDPHostname"
        Me.TBDPHostname.Size = New System.Drawing.Size(152, 20)
        Me.TBDPHostname.TabIndex = 7
        Me.TBDPHostname.Visible = False
        '
        'CBDPExtension
        '
        Me.CBDPExtension.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBDPExtension.Location = New System.Drawing.Point(8, 57)
        Me.CBDPExtension.Name = "CBDPExtension"
        Me.CBDPExtension.Size = New System.Drawing.Size(248, 21)
        Me.CBDPExtension.TabIndex = 4
        Me.CBDPExtension.Visible = False
        '
        'LBDPDatabase
        '
        Me.LBDPDatabase.Location = New System.Drawing.Point(8, 42)
        Me.LBDPDatabase.Name = "LBDPDatabase"
        Me.LBDPDatabase.Size = New System.Drawing.Size(216, 16)
        Me.LBDPDatabase.TabIndex = 143
        Me.LBDPDatabase.Text = "Database"
        Me.LBDPDatabase.Visible = False
        '
        'TBDPDatabase
        '
        Me.TBDPDatabase.Location = New System.Drawing.Point(8, 57)
        Me.TBDPDatabase.Name = "TBDPDatabase"
        Me.TBDPDatabase.Size = New System.Drawing.Size(248, 20)
        Me.TBDPDatabase.TabIndex = 5
        Me.TBDPDatabase.Visible = False
        '
        'LBDPScope
        '
        Me.LBDPScope.Location = New System.Drawing.Point(280, 4)
        Me.LBDPScope.Name = "LBDPScope"
        Me.LBDPScope.Size = New System.Drawing.Size(40, 16)
        Me.LBDPScope.TabIndex = 139
        Me.LBDPScope.Text = "Scope"
        Me.LBDPScope.Visible = False
        '
        'CBDPScope
        '
        Me.CBDPScope.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBDPScope.Items.AddRange(New Object() {"Client", "Server"})
        Me.CBDPScope.Location = New System.Drawing.Point(280, 20)
        Me.CBDPScope.Name = "CBDPScope"
        Me.CBDPScope.Size = New System.Drawing.Size(64, 21)
        Me.CBDPScope.TabIndex = 2
        Me.CBDPScope.Visible = False
        '
        'CBDPType
        '
        Me.CBDPType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBDPType.Location = New System.Drawing.Point(112, 20)
        Me.CBDPType.MaxDropDownItems = 20
        Me.CBDPType.Name = "CBDPType"
        Me.CBDPType.Size = New System.Drawing.Size(160, 21)
        Me.CBDPType.TabIndex = 1
        '
        'LBDPType
        '
        Me.LBDPType.Location = New System.Drawing.Point(112, 4)
        Me.LBDPType.Name = "LBDPType"
        Me.LBDPType.Size = New System.Drawing.Size(40, 16)
        Me.LBDPType.TabIndex = 136
        Me.LBDPType.Text = "Type"
        '
        'LBDPName
        '
        Me.LBDPName.Location = New System.Drawing.Point(8, 4)
        Me.LBDPName.Name = "LBDPName"
        Me.LBDPName.Size = New System.Drawing.Size(72, 16)
        Me.LBDPName.TabIndex = 135
        Me.LBDPName.Text = "Name"
        '
        'TBDPName
        '
        Me.TBDPName.Location = New System.Drawing.Point(8, 20)
        Me.TBDPName.Name = "TBDPName"
        Me.TBDPName.Size = New System.Drawing.Size(96, 20)
        Me.TBDPName.TabIndex = 0
        '
        'TPDatamap
        '
        Me.TPDatamap.Controls.Add(Me.BtnAddAllTabOrder)
        Me.TPDatamap.Controls.Add(Me.DGDatamap)
        Me.TPDatamap.Controls.Add(Me.BtnAddAll)
        Me.TPDatamap.Controls.Add(Me.BtnDMUp)
        Me.TPDatamap.Controls.Add(Me.BtnDMDown)
        Me.TPDatamap.Location = New System.Drawing.Point(4, 22)
        Me.TPDatamap.Name = "TPDatamap"
        Me.TPDatamap.Size = New System.Drawing.Size(352, 302)
        Me.TPDatamap.TabIndex = 1
        Me.TPDatamap.Text = "Data Map"
        '
        'BtnAddAllTabOrder
        '
        Me.BtnAddAllTabOrder.Location = New System.Drawing.Point(160, 272)
        Me.BtnAddAllTabOrder.Name = "BtnAddAllTabOrder"
        Me.BtnAddAllTabOrder.Size = New System.Drawing.Size(144, 24)
        Me.BtnAddAllTabOrder.TabIndex = 4
        Me.BtnAddAllTabOrder.Text = "Add All Fields (Tab Order)"
        '
        'DGDatamap
        '
        Me.DGDatamap.AllowSorting = False
        Me.DGDatamap.CaptionVisible = False
        Me.DGDatamap.DataMember = ""
        Me.DGDatamap.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGDatamap.Location = New System.Drawing.Point(8, 8)
        Me.DGDatamap.Name = "DGDatamap"
        Me.DGDatamap.PreferredRowHeight = 20
        Me.DGDatamap.Size = New System.Drawing.Size(296, 256)
        Me.DGDatamap.TabIndex = 0
        '
        'DGTSDatamap1
        '
        Me.DGTSDatamap1.AllowSorting = False
        Me.DGTSDatamap1.DataGrid = Me.DGDatamap
        Me.DGTSDatamap1.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DGCSMiField1, Me.DGCSCustField1, Me.DGCSValue1})
        Me.DGTSDatamap1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGTSDatamap1.MappingName = "Datamap1"
        '
        'DGCSMiField1
        '
        Me.DGCSMiField1.Format = ""
        Me.DGCSMiField1.FormatInfo = Nothing
        Me.DGCSMiField1.HeaderText = "Mi-Forms Field"
        Me.DGCSMiField1.MappingName = "MiField"
        Me.DGCSMiField1.NullText = ""
        Me.DGCSMiField1.Width = 120
        '
        'DGCSCustField1
        '
        Me.DGCSCustField1.Format = ""
        Me.DGCSCustField1.FormatInfo = Nothing
        Me.DGCSCustField1.HeaderText = "Dest. Field"
        Me.DGCSCustField1.MappingName = "CustField"
        Me.DGCSCustField1.NullText = ""
        Me.DGCSCustField1.Width = 120
        '
        'DGCSValue1
        '
        Me.DGCSValue1.Format = ""
        Me.DGCSValue1.FormatInfo = Nothing
        Me.DGCSValue1.HeaderText = "Value"
        Me.DGCSValue1.MappingName = "Value"
        Me.DGCSValue1.NullText = ""
        Me.DGCSValue1.Width = 120
        '
        'DGTSDatamap1p
        '
        Me.DGTSDatamap1p.DataGrid = Me.DGDatamap
        Me.DGTSDatamap1p.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DGCSMiField1p})
        Me.DGTSDatamap1p.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGTSDatamap1p.MappingName = "Datamap1p"
        '
        'DGCSMiField1p
        '
        Me.DGCSMiField1p.Format = ""
        Me.DGCSMiField1p.FormatInfo = Nothing
        Me.DGCSMiField1p.HeaderText = "Mi-Forms Field"
        Me.DGCSMiField1p.MappingName = "MiField"
        Me.DGCSMiField1p.NullText = ""
        Me.DGCSMiField1p.Width = 120
        '
        'DGTSDatamap2
        '
        Me.DGTSDatamap2.AllowSorting = False
        Me.DGTSDatamap2.DataGrid = Me.DGDatamap
        Me.DGTSDatamap2.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DGCSMiField2, Me.DGCSCustField2, Me.DGCSUnique2, Me.DGCSValue2})
        Me.DGTSDatamap2.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGTSDatamap2.MappingName = "Datamap2"
        '
        'DGCSMiField2
        '
        Me.DGCSMiField2.Format = ""
        Me.DGCSMiField2.FormatInfo = Nothing
        Me.DGCSMiField2.HeaderText = "Mi-Forms Field"
        Me.DGCSMiField2.MappingName = "MiField"
        Me.DGCSMiField2.NullText = ""
        Me.DGCSMiField2.Width = 120
        '
        'DGCSCustField2
        '
        Me.DGCSCustField2.Format = ""
        Me.DGCSCustField2.FormatInfo = Nothing
        Me.DGCSCustField2.HeaderText = "Dest. Field"
        Me.DGCSCustField2.MappingName = "CustField"
        Me.DGCSCustField2.NullText = ""
        Me.DGCSCustField2.Width = 120
        '
        'DGCSUnique2
        '
        Me.DGCSUnique2.AllowNull = False
        Me.DGCSUnique2.HeaderText = "Unique?"
        Me.DGCSUnique2.MappingName = "Unique"
        Me.DGCSUnique2.NullText = ""
        Me.DGCSUnique2.NullValue = "False"
        Me.DGCSUnique2.Width = 40
        '
        'DGCSValue2
        '
        Me.DGCSValue2.Format = ""
        Me.DGCSValue2.FormatInfo = Nothing
        Me.DGCSValue2.HeaderText = "Value"
        Me.DGCSValue2.MappingName = "Value"
        Me.DGCSValue2.NullText = ""
        Me.DGCSValue2.Width = 120
        '
        'DGTSDatamap2p
        '
        Me.DGTSDatamap2p.DataGrid = Me.DGDatamap
        Me.DGTSDatamap2p.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DGCSMiField2p, Me.DGCSCustField2p})
        Me.DGTSDatamap2p.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGTSDatamap2p.MappingName = "Datamap2p"
        '
        'DGCSMiField2p
        '
        Me.DGCSMiField2p.Format = ""
        Me.DGCSMiField2p.FormatInfo = Nothing
        Me.DGCSMiField2p.HeaderText = "Mi-Forms Field"
        Me.DGCSMiField2p.MappingName = "MiField"
        Me.DGCSMiField2p.NullText = ""
        Me.DGCSMiField2p.Width = 120
        '
        'DGCSCustField2p
        '
        Me.DGCSCustField2p.Format = ""
        Me.DGCSCustField2p.FormatInfo = Nothing
        Me.DGCSCustField2p.HeaderText = "Source Field"
        Me.DGCSCustField2p.MappingName = "CustField"
        Me.DGCSCustField2p.NullText = ""
        Me.DGCSCustField2p.Width = 120
        '
        'DGTSDatamap3
        '
        Me.DGTSDatamap3.AllowSorting = False
        Me.DGTSDatamap3.DataGrid = Me.DGDatamap
        Me.DGTSDatamap3.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DGCSMiField3, Me.DGCSCustField3, Me.DGCSUnique3, Me.DGCSValue3, Me.DGCSType3, Me.DGCSSize3})
        Me.DGTSDatamap3.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGTSDatamap3.MappingName = "Datamap3"
        ' Added once their mapping names are set: Mono refuses two styles with the same (empty) name.
        Me.DGDatamap.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.DGTSDatamap1, Me.DGTSDatamap1p, Me.DGTSDatamap2, Me.DGTSDatamap2p, Me.DGTSDatamap3})
        '
        'DGCSMiField3
        '
        Me.DGCSMiField3.Format = ""
        Me.DGCSMiField3.FormatInfo = Nothing
        Me.DGCSMiField3.HeaderText = "Mi-Forms Field"
        Me.DGCSMiField3.MappingName = "MiField"
        Me.DGCSMiField3.NullText = ""
        Me.DGCSMiField3.Width = 120
        '
        'DGCSCustField3
        '
        Me.DGCSCustField3.Format = ""
        Me.DGCSCustField3.FormatInfo = Nothing
        Me.DGCSCustField3.HeaderText = "Dest. Field"
        Me.DGCSCustField3.MappingName = "CustField"
        Me.DGCSCustField3.NullText = ""
        Me.DGCSCustField3.Width = 120
        '
        'DGCSUnique3
        '
        Me.DGCSUnique3.AllowNull = False
        Me.DGCSUnique3.HeaderText = "Unique?"
        Me.DGCSUnique3.MappingName = "Unique"
        Me.DGCSUnique3.NullText = ""
        Me.DGCSUnique3.NullValue = "False"
        Me.DGCSUnique3.Width = 40
        '
        'DGCSValue3
        '
        Me.DGCSValue3.Format = ""
        Me.DGCSValue3.FormatInfo = Nothing
        Me.DGCSValue3.HeaderText = "Value"
        Me.DGCSValue3.MappingName = "Value"
        Me.DGCSValue3.NullText = ""
        Me.DGCSValue3.Width = 120
        '
        'DGCSType3
        '
        Me.DGCSType3.Format = ""
        Me.DGCSType3.FormatInfo = Nothing
        Me.DGCSType3.HeaderText = "Type"
        Me.DGCSType3.MappingName = "Type"
        Me.DGCSType3.NullText = ""
        Me.DGCSType3.Width = 120
        '
        'DGCSSize3
        '
        Me.DGCSSize3.Format = ""
        Me.DGCSSize3.FormatInfo = Nothing
        Me.DGCSSize3.HeaderText = "Size"
        Me.DGCSSize3.MappingName = "Size"
        Me.DGCSSize3.NullText = ""
        Me.DGCSSize3.Width = 40
        '
        'BtnAddAll
        '
        Me.BtnAddAll.Location = New System.Drawing.Point(8, 272)
        Me.BtnAddAll.Name = "BtnAddAll"
        Me.BtnAddAll.Size = New System.Drawing.Size(144, 24)
        Me.BtnAddAll.TabIndex = 3
        Me.BtnAddAll.Text = "Add All Fields (Alpha)"
        '
        'BtnDMUp
        '
        Me.BtnDMUp.Enabled = False
        Me.BtnDMUp.Image = CType(resources.GetObject("BtnDMUp.Image"), System.Drawing.Image)
        Me.BtnDMUp.Location = New System.Drawing.Point(312, 8)
        Me.BtnDMUp.Name = "BtnDMUp"
        Me.BtnDMUp.Size = New System.Drawing.Size(32, 32)
        Me.BtnDMUp.TabIndex = 1
        '
        'BtnDMDown
        '
        Me.BtnDMDown.Enabled = False
        Me.BtnDMDown.Image = CType(resources.GetObject("BtnDMDown.Image"), System.Drawing.Image)
        Me.BtnDMDown.Location = New System.Drawing.Point(312, 48)
        Me.BtnDMDown.Name = "BtnDMDown"
        Me.BtnDMDown.Size = New System.Drawing.Size(32, 32)
        Me.BtnDMDown.TabIndex = 2
        '
        'TPImagemap
        '
        Me.TPImagemap.Controls.Add(Me.CBIMBackground)
        Me.TPImagemap.Controls.Add(Me.LBIMVIewMode)
        Me.TPImagemap.Controls.Add(Me.CBIMViewMode)
        Me.TPImagemap.Controls.Add(Me.LBIMImagepath)
        Me.TPImagemap.Controls.Add(Me.TBIMImagepath)
        Me.TPImagemap.Controls.Add(Me.CBIMOutputType)
        Me.TPImagemap.Controls.Add(Me.LBIMOutputType)
        Me.TPImagemap.Controls.Add(Me.TBIMH)
        Me.TPImagemap.Controls.Add(Me.TBIMW)
        Me.TPImagemap.Controls.Add(Me.TBIMY)
        Me.TPImagemap.Controls.Add(Me.TBIMX)
        Me.TPImagemap.Controls.Add(Me.CBIMPage)
        Me.TPImagemap.Controls.Add(Me.LBIMPage)
        Me.TPImagemap.Controls.Add(Me.CBIMType)
        Me.TPImagemap.Controls.Add(Me.LBIMType)
        Me.TPImagemap.Controls.Add(Me.LBIMH)
        Me.TPImagemap.Controls.Add(Me.LBIMW)
        Me.TPImagemap.Controls.Add(Me.LBIMY)
        Me.TPImagemap.Controls.Add(Me.LBIMX)
        Me.TPImagemap.Controls.Add(Me.LBIMColorDepth)
        Me.TPImagemap.Controls.Add(Me.CBIMColorDepth)
        Me.TPImagemap.Controls.Add(Me.LBIMResolution)
        Me.TPImagemap.Controls.Add(Me.CBIMResolution)
        Me.TPImagemap.Controls.Add(Me.CBIMFormat)
        Me.TPImagemap.Controls.Add(Me.LBIMFormat)
        Me.TPImagemap.Controls.Add(Me.LBIMCustField)
        Me.TPImagemap.Controls.Add(Me.TBIMCustField)
        Me.TPImagemap.Controls.Add(Me.CBIMMiField)
        Me.TPImagemap.Controls.Add(Me.LBIMMiField)
        Me.TPImagemap.Controls.Add(Me.BtnIMDown)
        Me.TPImagemap.Controls.Add(Me.BtnIMUp)
        Me.TPImagemap.Controls.Add(Me.LBImagemaps)
        Me.TPImagemap.Controls.Add(Me.BtnAddIM)
        Me.TPImagemap.Controls.Add(Me.BtnDelIM)
        Me.TPImagemap.Location = New System.Drawing.Point(4, 22)
        Me.TPImagemap.Name = "TPImagemap"
        Me.TPImagemap.Size = New System.Drawing.Size(352, 302)
        Me.TPImagemap.TabIndex = 2
        Me.TPImagemap.Text = "Image Map"
        '
        'CBIMBackground
        '
        Me.CBIMBackground.Location = New System.Drawing.Point(168, 136)
        Me.CBIMBackground.Name = "CBIMBackground"
        Me.CBIMBackground.Size = New System.Drawing.Size(136, 24)
        Me.CBIMBackground.TabIndex = 10
        Me.CBIMBackground.Text = "Show Background"
        '
        'LBIMVIewMode
        '
        Me.LBIMVIewMode.Location = New System.Drawing.Point(8, 120)
        Me.LBIMVIewMode.Name = "LBIMVIewMode"
        Me.LBIMVIewMode.Size = New System.Drawing.Size(80, 16)
        Me.LBIMVIewMode.TabIndex = 175
        Me.LBIMVIewMode.Text = "Render Mode"
        Me.LBIMVIewMode.Visible = False
        '
        'CBIMViewMode
        '
        Me.CBIMViewMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBIMViewMode.Items.AddRange(New Object() {"Field Values", "Clean Ink", "All Ink"})
        Me.CBIMViewMode.Location = New System.Drawing.Point(8, 136)
        Me.CBIMViewMode.MaxDropDownItems = 11
        Me.CBIMViewMode.Name = "CBIMViewMode"
        Me.CBIMViewMode.Size = New System.Drawing.Size(144, 21)
        Me.CBIMViewMode.TabIndex = 9
        Me.CBIMViewMode.Visible = False
        '
        'LBIMImagepath
        '
        Me.LBIMImagepath.Location = New System.Drawing.Point(104, 168)
        Me.LBIMImagepath.Name = "LBIMImagepath"
        Me.LBIMImagepath.Size = New System.Drawing.Size(120, 16)
        Me.LBIMImagepath.TabIndex = 173
        Me.LBIMImagepath.Text = "File path"
        Me.LBIMImagepath.Visible = False
        '
        'TBIMImagepath
        '
        Me.TBIMImagepath.Location = New System.Drawing.Point(104, 184)
        Me.TBIMImagepath.Name = "TBIMImagepath"
        Me.TBIMImagepath.Size = New System.Drawing.Size(224, 20)
        Me.TBIMImagepath.TabIndex = 12
        Me.TBIMImagepath.Visible = False
        '
        'CBIMOutputType
        '
        Me.CBIMOutputType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBIMOutputType.Items.AddRange(New Object() {"Filename", "Base64"})
        Me.CBIMOutputType.Location = New System.Drawing.Point(8, 184)
        Me.CBIMOutputType.MaxDropDownItems = 11
        Me.CBIMOutputType.Name = "CBIMOutputType"
        Me.CBIMOutputType.Size = New System.Drawing.Size(88, 21)
        Me.CBIMOutputType.TabIndex = 11
        Me.CBIMOutputType.Visible = False
        '
        'LBIMOutputType
        '
        Me.LBIMOutputType.Location = New System.Drawing.Point(8, 168)
        Me.LBIMOutputType.Name = "LBIMOutputType"
        Me.LBIMOutputType.Size = New System.Drawing.Size(72, 16)
        Me.LBIMOutputType.TabIndex = 171
        Me.LBIMOutputType.Text = "Output Type"
        Me.LBIMOutputType.Visible = False
        '
        'TBIMH
        '
        Me.TBIMH.Location = New System.Drawing.Point(184, 272)
        Me.TBIMH.Name = "TBIMH"
        Me.TBIMH.Size = New System.Drawing.Size(32, 20)
        Me.TBIMH.TabIndex = 19
        Me.TBIMH.Visible = False
        '
        'TBIMW
        '
        Me.TBIMW.Location = New System.Drawing.Point(144, 272)
        Me.TBIMW.Name = "TBIMW"
        Me.TBIMW.Size = New System.Drawing.Size(32, 20)
        Me.TBIMW.TabIndex = 18
        Me.TBIMW.Visible = False
        '
        'TBIMY
        '
        Me.TBIMY.Location = New System.Drawing.Point(104, 272)
        Me.TBIMY.Name = "TBIMY"
        Me.TBIMY.Size = New System.Drawing.Size(32, 20)
        Me.TBIMY.TabIndex = 17
        Me.TBIMY.Visible = False
        '
        'TBIMX
        '
        Me.TBIMX.Location = New System.Drawing.Point(64, 272)
        Me.TBIMX.Name = "TBIMX"
        Me.TBIMX.Size = New System.Drawing.Size(32, 20)
        Me.TBIMX.TabIndex = 16
        Me.TBIMX.Visible = False
        '
        'CBIMPage
        '
        Me.CBIMPage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBIMPage.Items.AddRange(New Object() {"PNG", "JPEG", "TIFF", "BMP"})
        Me.CBIMPage.Location = New System.Drawing.Point(8, 272)
        Me.CBIMPage.MaxDropDownItems = 11
        Me.CBIMPage.Name = "CBIMPage"
        Me.CBIMPage.Size = New System.Drawing.Size(48, 21)
        Me.CBIMPage.TabIndex = 15
        Me.CBIMPage.Visible = False
        '
        'LBIMPage
        '
        Me.LBIMPage.Location = New System.Drawing.Point(8, 256)
        Me.LBIMPage.Name = "LBIMPage"
        Me.LBIMPage.Size = New System.Drawing.Size(40, 16)
        Me.LBIMPage.TabIndex = 169
        Me.LBIMPage.Text = "Page"
        Me.LBIMPage.Visible = False
        '
        'CBIMType
        '
        Me.CBIMType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBIMType.Items.AddRange(New Object() {"Page", "Region", "Field"})
        Me.CBIMType.Location = New System.Drawing.Point(8, 88)
        Me.CBIMType.MaxDropDownItems = 11
        Me.CBIMType.Name = "CBIMType"
        Me.CBIMType.Size = New System.Drawing.Size(64, 21)
        Me.CBIMType.TabIndex = 5
        Me.CBIMType.Visible = False
        '
        'LBIMType
        '
        Me.LBIMType.Location = New System.Drawing.Point(8, 72)
        Me.LBIMType.Name = "LBIMType"
        Me.LBIMType.Size = New System.Drawing.Size(64, 16)
        Me.LBIMType.TabIndex = 166
        Me.LBIMType.Text = "Type"
        Me.LBIMType.Visible = False
        '
        'LBIMH
        '
        Me.LBIMH.Location = New System.Drawing.Point(184, 256)
        Me.LBIMH.Name = "LBIMH"
        Me.LBIMH.Size = New System.Drawing.Size(24, 16)
        Me.LBIMH.TabIndex = 13
        Me.LBIMH.Text = "H"
        Me.LBIMH.Visible = False
        '
        'LBIMW
        '
        Me.LBIMW.Location = New System.Drawing.Point(144, 256)
        Me.LBIMW.Name = "LBIMW"
        Me.LBIMW.Size = New System.Drawing.Size(24, 16)
        Me.LBIMW.TabIndex = 12
        Me.LBIMW.Text = "W"
        Me.LBIMW.Visible = False
        '
        'LBIMY
        '
        Me.LBIMY.Location = New System.Drawing.Point(104, 256)
        Me.LBIMY.Name = "LBIMY"
        Me.LBIMY.Size = New System.Drawing.Size(24, 16)
        Me.LBIMY.TabIndex = 11
        Me.LBIMY.Text = "Y"
        Me.LBIMY.Visible = False
        '
        'LBIMX
        '
        Me.LBIMX.Location = New System.Drawing.Point(64, 256)
        Me.LBIMX.Name = "LBIMX"
        Me.LBIMX.Size = New System.Drawing.Size(16, 16)
        Me.LBIMX.TabIndex = 10
        Me.LBIMX.Text = "X"
        Me.LBIMX.Visible = False
        '
        'LBIMColorDepth
        '
        Me.LBIMColorDepth.Location = New System.Drawing.Point(264, 72)
        Me.LBIMColorDepth.Name = "LBIMColorDepth"
        Me.LBIMColorDepth.Size = New System.Drawing.Size(72, 16)
        Me.LBIMColorDepth.TabIndex = 156
        Me.LBIMColorDepth.Text = "Color Depth"
        Me.LBIMColorDepth.Visible = False
        '
        'CBIMColorDepth
        '
        Me.CBIMColorDepth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBIMColorDepth.Items.AddRange(New Object() {"8", "16", "24"})
        Me.CBIMColorDepth.Location = New System.Drawing.Point(264, 88)
        Me.CBIMColorDepth.MaxDropDownItems = 11
        Me.CBIMColorDepth.Name = "CBIMColorDepth"
        Me.CBIMColorDepth.Size = New System.Drawing.Size(64, 21)
        Me.CBIMColorDepth.TabIndex = 8
        Me.CBIMColorDepth.Visible = False
        '
        'LBIMResolution
        '
        Me.LBIMResolution.Location = New System.Drawing.Point(176, 72)
        Me.LBIMResolution.Name = "LBIMResolution"
        Me.LBIMResolution.Size = New System.Drawing.Size(64, 16)
        Me.LBIMResolution.TabIndex = 154
        Me.LBIMResolution.Text = "Resolution"
        Me.LBIMResolution.Visible = False
        '
        'CBIMResolution
        '
        Me.CBIMResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBIMResolution.Items.AddRange(New Object() {"36", "72", "96", "150", "200", "300", "600"})
        Me.CBIMResolution.Location = New System.Drawing.Point(176, 88)
        Me.CBIMResolution.MaxDropDownItems = 11
        Me.CBIMResolution.Name = "CBIMResolution"
        Me.CBIMResolution.Size = New System.Drawing.Size(64, 21)
        Me.CBIMResolution.TabIndex = 7
        Me.CBIMResolution.Visible = False
        '
        'CBIMFormat
        '
        Me.CBIMFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBIMFormat.Items.AddRange(New Object() {"PNG", "JPEG", "TIFF", "BMP", "GIF"})
        Me.CBIMFormat.Location = New System.Drawing.Point(96, 88)
        Me.CBIMFormat.MaxDropDownItems = 11
        Me.CBIMFormat.Name = "CBIMFormat"
        Me.CBIMFormat.Size = New System.Drawing.Size(64, 21)
        Me.CBIMFormat.TabIndex = 6
        Me.CBIMFormat.Visible = False
        '
        'LBIMFormat
        '
        Me.LBIMFormat.Location = New System.Drawing.Point(96, 72)
        Me.LBIMFormat.Name = "LBIMFormat"
        Me.LBIMFormat.Size = New System.Drawing.Size(56, 16)
        Me.LBIMFormat.TabIndex = 151
        Me.LBIMFormat.Text = "Format"
        Me.LBIMFormat.Visible = False
        '
        'LBIMCustField
        '
        Me.LBIMCustField.Location = New System.Drawing.Point(8, 216)
        Me.LBIMCustField.Name = "LBIMCustField"
        Me.LBIMCustField.Size = New System.Drawing.Size(120, 16)
        Me.LBIMCustField.TabIndex = 150
        Me.LBIMCustField.Text = "Destination Field"
        Me.LBIMCustField.Visible = False
        '
        'TBIMCustField
        '
        Me.TBIMCustField.Location = New System.Drawing.Point(8, 232)
        Me.TBIMCustField.Name = "TBIMCustField"
        Me.TBIMCustField.Size = New System.Drawing.Size(160, 20)
        Me.TBIMCustField.TabIndex = 13
        Me.TBIMCustField.Visible = False
        '
        'CBIMMiField
        '
        Me.CBIMMiField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBIMMiField.Location = New System.Drawing.Point(184, 232)
        Me.CBIMMiField.MaxDropDownItems = 11
        Me.CBIMMiField.Name = "CBIMMiField"
        Me.CBIMMiField.Size = New System.Drawing.Size(144, 21)
        Me.CBIMMiField.TabIndex = 14
        Me.CBIMMiField.Visible = False
        '
        'LBIMMiField
        '
        Me.LBIMMiField.Location = New System.Drawing.Point(184, 216)
        Me.LBIMMiField.Name = "LBIMMiField"
        Me.LBIMMiField.Size = New System.Drawing.Size(80, 16)
        Me.LBIMMiField.TabIndex = 138
        Me.LBIMMiField.Text = "Mi-Forms Field"
        Me.LBIMMiField.Visible = False
        '
        'BtnIMDown
        '
        Me.BtnIMDown.Enabled = False
        Me.BtnIMDown.Image = CType(resources.GetObject("BtnIMDown.Image"), System.Drawing.Image)
        Me.BtnIMDown.Location = New System.Drawing.Point(264, 40)
        Me.BtnIMDown.Name = "BtnIMDown"
        Me.BtnIMDown.Size = New System.Drawing.Size(24, 24)
        Me.BtnIMDown.TabIndex = 2
        '
        'BtnIMUp
        '
        Me.BtnIMUp.Enabled = False
        Me.BtnIMUp.Image = CType(resources.GetObject("BtnIMUp.Image"), System.Drawing.Image)
        Me.BtnIMUp.Location = New System.Drawing.Point(264, 8)
        Me.BtnIMUp.Name = "BtnIMUp"
        Me.BtnIMUp.Size = New System.Drawing.Size(24, 24)
        Me.BtnIMUp.TabIndex = 1
        '
        'LBImagemaps
        '
        Me.LBImagemaps.Location = New System.Drawing.Point(8, 8)
        Me.LBImagemaps.Name = "LBImagemaps"
        Me.LBImagemaps.Size = New System.Drawing.Size(248, 56)
        Me.LBImagemaps.TabIndex = 0
        '
        'BtnAddIM
        '
        Me.BtnAddIM.Location = New System.Drawing.Point(296, 8)
        Me.BtnAddIM.Name = "BtnAddIM"
        Me.BtnAddIM.Size = New System.Drawing.Size(48, 24)
        Me.BtnAddIM.TabIndex = 3
        Me.BtnAddIM.Text = "Add"
        '
        'BtnDelIM
        '
        Me.BtnDelIM.Enabled = False
        Me.BtnDelIM.Location = New System.Drawing.Point(296, 40)
        Me.BtnDelIM.Name = "BtnDelIM"
        Me.BtnDelIM.Size = New System.Drawing.Size(48, 24)
        Me.BtnDelIM.TabIndex = 4
        Me.BtnDelIM.Text = "Delete"
        '
        'TPImpersonation
        '
        Me.TPImpersonation.BackColor = System.Drawing.SystemColors.Control
        Me.TPImpersonation.Controls.Add(Me.Label9)
        Me.TPImpersonation.Controls.Add(Me.tbImpsPassword)
        Me.TPImpersonation.Controls.Add(Me.Label8)
        Me.TPImpersonation.Controls.Add(Me.tbImpsDomain)
        Me.TPImpersonation.Controls.Add(Me.Label7)
        Me.TPImpersonation.Controls.Add(Me.tbImpsUsername)
        Me.TPImpersonation.Location = New System.Drawing.Point(4, 22)
        Me.TPImpersonation.Name = "TPImpersonation"
        Me.TPImpersonation.Padding = New System.Windows.Forms.Padding(3)
        Me.TPImpersonation.Size = New System.Drawing.Size(352, 302)
        Me.TPImpersonation.TabIndex = 3
        Me.TPImpersonation.Text = "Impersonation"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(9, 114)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 16)
        Me.Label9.TabIndex = 141
        Me.Label9.Text = "Password"
        '
        'tbImpsPassword
        '
        Me.tbImpsPassword.Location = New System.Drawing.Point(12, 133)
        Me.tbImpsPassword.Name = "tbImpsPassword"
        Me.tbImpsPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbImpsPassword.Size = New System.Drawing.Size(143, 20)
        Me.tbImpsPassword.TabIndex = 140
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(9, 60)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 139
        Me.Label8.Text = "Domain"
        '
        'tbImpsDomain
        '
        Me.tbImpsDomain.Location = New System.Drawing.Point(12, 79)
        Me.tbImpsDomain.Name = "tbImpsDomain"
        Me.tbImpsDomain.Size = New System.Drawing.Size(143, 20)
        Me.tbImpsDomain.TabIndex = 138
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(9, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 16)
        Me.Label7.TabIndex = 137
        Me.Label7.Text = "Username"
        '
        'tbImpsUsername
        '
        Me.tbImpsUsername.Location = New System.Drawing.Point(12, 30)
        Me.tbImpsUsername.Name = "tbImpsUsername"
        Me.tbImpsUsername.Size = New System.Drawing.Size(143, 20)
        Me.tbImpsUsername.TabIndex = 136
        '
        'UCDatapath
        '
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.BtnDPDelete)
        Me.Controls.Add(Me.BtnDPAddNew)
        Me.Controls.Add(Me.BtnDPDown)
        Me.Controls.Add(Me.BtnDPUp)
        Me.Controls.Add(Me.LBDatapaths)
        Me.Name = "UCDatapath"
        Me.Size = New System.Drawing.Size(368, 416)
        Me.TabControl1.ResumeLayout(False)
        Me.TPProperties.ResumeLayout(False)
        Me.TPProperties.PerformLayout()
        Me.PNPDFProperties.ResumeLayout(False)
        Me.PNPDFProperties.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.TPDatamap.ResumeLayout(False)
        CType(Me.DGDatamap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TPImagemap.ResumeLayout(False)
        Me.TPImagemap.PerformLayout()
        Me.TPImpersonation.ResumeLayout(False)
        Me.TPImpersonation.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
