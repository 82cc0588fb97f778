Partial Public Class FormView
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormView))
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPagePanel = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarZoomPanel = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarSavePanel = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPositionPanel = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarSelPanel = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarMsgPanel = New System.Windows.Forms.StatusBarPanel
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.SandBarManager1 = New TD.SandBar.SandBarManager(Me.components)
        Me.bottomSandBarDock = New TD.SandBar.ToolBarContainer
        Me.leftSandBarDock = New TD.SandBar.ToolBarContainer
        Me.rightSandBarDock = New TD.SandBar.ToolBarContainer
        Me.topSandBarDock = New TD.SandBar.ToolBarContainer
        Me.MenuBar1 = New TD.SandBar.MenuBar
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.CtxMnuEdit = New TD.SandBar.ContextMenuBarItem
        Me.MnuItmEditCopy = New TD.SandBar.MenuButtonItem
        Me.MnuItmEditCut = New TD.SandBar.MenuButtonItem
        Me.MnuItmEditPaste = New TD.SandBar.MenuButtonItem
        Me.MnuItmEditProp = New TD.SandBar.MenuButtonItem
        Me.MBIEvents = New TD.SandBar.MenuButtonItem
        Me.MnuItmEditLine = New TD.SandBar.MenuButtonItem
        Me.MnuItmEditFill = New TD.SandBar.MenuButtonItem
        Me.MnuItmEditPattern = New TD.SandBar.MenuButtonItem
        Me.MnuItmEditGradient = New TD.SandBar.MenuButtonItem
        Me.MnuItmShadow = New TD.SandBar.MenuButtonItem
        Me.MnuItmEditFont = New TD.SandBar.MenuButtonItem
        Me.MnuItmEditText = New TD.SandBar.MenuButtonItem
        Me.MnuItmCoordinates = New TD.SandBar.MenuButtonItem
        Me.MnuItmSize = New TD.SandBar.MenuButtonItem
        Me.MBIBoundingBox = New TD.SandBar.MenuButtonItem
        Me.CtxMnuPalette = New TD.SandBar.ContextMenuBarItem
        Me.PBSaveIcon = New System.Windows.Forms.PictureBox
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog
        Me.ZoomComboBox = New System.Windows.Forms.ComboBox
        Me.PageComboBox = New System.Windows.Forms.ComboBox
        Me.PDCtl = New AxPOLARDRAW20Lib.AxPOLARDraw
        Me.pgForm = New System.Windows.Forms.PropertyGrid
        Me.lblFieldProps = New System.Windows.Forms.Label
        Me.pgField = New System.Windows.Forms.PropertyGrid
        Me.lblFormProps = New System.Windows.Forms.Label
        Me.FieldList = New System.Windows.Forms.TreeView
        Me.TVPalette = New System.Windows.Forms.TreeView
        Me.ILSchema = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        CType(Me.StatusBarPagePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarZoomPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarSavePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPositionPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarSelPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarMsgPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.topSandBarDock.SuspendLayout()
        CType(Me.PBSaveIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PDCtl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 646)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPagePanel, Me.StatusBarZoomPanel, Me.StatusBarSavePanel, Me.StatusBarPositionPanel, Me.StatusBarSelPanel, Me.StatusBarMsgPanel})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(976, 22)
        Me.StatusBar1.TabIndex = 1
        '
        'StatusBarPagePanel
        '
        Me.StatusBarPagePanel.Name = "StatusBarPagePanel"
        '
        'StatusBarZoomPanel
        '
        Me.StatusBarZoomPanel.Name = "StatusBarZoomPanel"
        '
        'StatusBarSavePanel
        '
        Me.StatusBarSavePanel.Name = "StatusBarSavePanel"
        Me.StatusBarSavePanel.Width = 50
        '
        'StatusBarPositionPanel
        '
        Me.StatusBarPositionPanel.Name = "StatusBarPositionPanel"
        Me.StatusBarPositionPanel.Width = 200
        '
        'StatusBarSelPanel
        '
        Me.StatusBarSelPanel.Name = "StatusBarSelPanel"
        Me.StatusBarSelPanel.Width = 250
        '
        'StatusBarMsgPanel
        '
        Me.StatusBarMsgPanel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarMsgPanel.Name = "StatusBarMsgPanel"
        Me.StatusBarMsgPanel.Width = 259
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "")
        Me.ImageList2.Images.SetKeyName(1, "")
        Me.ImageList2.Images.SetKeyName(2, "")
        Me.ImageList2.Images.SetKeyName(3, "")
        Me.ImageList2.Images.SetKeyName(4, "")
        Me.ImageList2.Images.SetKeyName(5, "")
        Me.ImageList2.Images.SetKeyName(6, "")
        Me.ImageList2.Images.SetKeyName(7, "")
        Me.ImageList2.Images.SetKeyName(8, "")
        Me.ImageList2.Images.SetKeyName(9, "")
        Me.ImageList2.Images.SetKeyName(10, "")
        Me.ImageList2.Images.SetKeyName(11, "")
        Me.ImageList2.Images.SetKeyName(12, "")
        Me.ImageList2.Images.SetKeyName(13, "")
        Me.ImageList2.Images.SetKeyName(14, "")
        Me.ImageList2.Images.SetKeyName(15, "")
        Me.ImageList2.Images.SetKeyName(16, "")
        Me.ImageList2.Images.SetKeyName(17, "")
        Me.ImageList2.Images.SetKeyName(18, "")
        Me.ImageList2.Images.SetKeyName(19, "")
        Me.ImageList2.Images.SetKeyName(20, "")
        Me.ImageList2.Images.SetKeyName(21, "")
        Me.ImageList2.Images.SetKeyName(22, "")
        Me.ImageList2.Images.SetKeyName(23, "")
        Me.ImageList2.Images.SetKeyName(24, "")
        Me.ImageList2.Images.SetKeyName(25, "table.ico")
        Me.ImageList2.Images.SetKeyName(26, "table.png")
        Me.ImageList2.Images.SetKeyName(27, "Region2.png")
        '
        'SandBarManager1
        '
        Me.SandBarManager1.OwnerForm = Me
        '
        'bottomSandBarDock
        '
        Me.bottomSandBarDock.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bottomSandBarDock.Guid = New System.Guid("d5421197-d65e-4882-8add-462800d1e136")
        Me.bottomSandBarDock.Location = New System.Drawing.Point(0, 668)
        Me.bottomSandBarDock.Manager = Me.SandBarManager1
        Me.bottomSandBarDock.Name = "bottomSandBarDock"
        Me.bottomSandBarDock.Size = New System.Drawing.Size(976, 0)
        Me.bottomSandBarDock.TabIndex = 7
        '
        'leftSandBarDock
        '
        Me.leftSandBarDock.Dock = System.Windows.Forms.DockStyle.Left
        Me.leftSandBarDock.Guid = New System.Guid("07f556f5-aa7c-41b0-b9a7-fe7f65ac5fed")
        Me.leftSandBarDock.Location = New System.Drawing.Point(0, 23)
        Me.leftSandBarDock.Manager = Me.SandBarManager1
        Me.leftSandBarDock.Name = "leftSandBarDock"
        Me.leftSandBarDock.Size = New System.Drawing.Size(0, 645)
        Me.leftSandBarDock.TabIndex = 5
        '
        'rightSandBarDock
        '
        Me.rightSandBarDock.Dock = System.Windows.Forms.DockStyle.Right
        Me.rightSandBarDock.Guid = New System.Guid("62971539-574d-4d23-9b80-1161c41d00c5")
        Me.rightSandBarDock.Location = New System.Drawing.Point(976, 23)
        Me.rightSandBarDock.Manager = Me.SandBarManager1
        Me.rightSandBarDock.Name = "rightSandBarDock"
        Me.rightSandBarDock.Size = New System.Drawing.Size(0, 645)
        Me.rightSandBarDock.TabIndex = 6
        '
        'topSandBarDock
        '
        Me.topSandBarDock.Controls.Add(Me.MenuBar1)
        Me.topSandBarDock.Dock = System.Windows.Forms.DockStyle.Top
        Me.topSandBarDock.Guid = New System.Guid("99bc4b08-4192-4eae-8e2a-c11f105c7772")
        Me.topSandBarDock.Location = New System.Drawing.Point(0, 0)
        Me.topSandBarDock.Manager = Me.SandBarManager1
        Me.topSandBarDock.Name = "topSandBarDock"
        Me.topSandBarDock.Size = New System.Drawing.Size(976, 23)
        Me.topSandBarDock.TabIndex = 8
        '
        'MenuBar1
        '
        Me.MenuBar1.Guid = New System.Guid("e75d7774-c895-4876-a784-67d37f15febd")
        Me.MenuBar1.ImageList = Me.ImageList1
        Me.MenuBar1.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.CtxMnuEdit, Me.CtxMnuPalette})
        Me.MenuBar1.Location = New System.Drawing.Point(2, 0)
        Me.MenuBar1.Name = "MenuBar1"
        Me.MenuBar1.OwnerForm = Me
        Me.MenuBar1.Size = New System.Drawing.Size(974, 23)
        Me.MenuBar1.TabIndex = 0
        Me.MenuBar1.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "")
        Me.ImageList1.Images.SetKeyName(12, "")
        Me.ImageList1.Images.SetKeyName(13, "")
        Me.ImageList1.Images.SetKeyName(14, "")
        Me.ImageList1.Images.SetKeyName(15, "")
        Me.ImageList1.Images.SetKeyName(16, "")
        Me.ImageList1.Images.SetKeyName(17, "")
        Me.ImageList1.Images.SetKeyName(18, "")
        Me.ImageList1.Images.SetKeyName(19, "")
        Me.ImageList1.Images.SetKeyName(20, "")
        Me.ImageList1.Images.SetKeyName(21, "")
        Me.ImageList1.Images.SetKeyName(22, "")
        '
        'CtxMnuEdit
        '
        Me.CtxMnuEdit.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmEditCopy, Me.MnuItmEditCut, Me.MnuItmEditPaste, Me.MnuItmEditProp, Me.MBIEvents, Me.MnuItmEditLine, Me.MnuItmEditFill, Me.MnuItmShadow, Me.MnuItmEditFont, Me.MnuItmEditText, Me.MnuItmCoordinates, Me.MnuItmSize, Me.MBIBoundingBox})
        '
        'MnuItmEditCopy
        '
        Me.MnuItmEditCopy.ImageIndex = 20
        Me.MnuItmEditCopy.Text = "&Copy"
        '
        'MnuItmEditCut
        '
        Me.MnuItmEditCut.ImageIndex = 21
        Me.MnuItmEditCut.Text = "Cu&t"
        '
        'MnuItmEditPaste
        '
        Me.MnuItmEditPaste.ImageIndex = 22
        Me.MnuItmEditPaste.Text = "&Paste"
        '
        'MnuItmEditProp
        '
        Me.MnuItmEditProp.BeginGroup = True
        Me.MnuItmEditProp.Text = "Field P&roperties"
        '
        'MBIEvents
        '
        Me.MBIEvents.Text = "Events"
        '
        'MnuItmEditLine
        '
        Me.MnuItmEditLine.BeginGroup = True
        Me.MnuItmEditLine.Text = "&Line"
        '
        'MnuItmEditFill
        '
        Me.MnuItmEditFill.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuItmEditPattern, Me.MnuItmEditGradient})
        Me.MnuItmEditFill.Text = "&Fill"
        '
        'MnuItmEditPattern
        '
        Me.MnuItmEditPattern.Text = "&Pattern"
        '
        'MnuItmEditGradient
        '
        Me.MnuItmEditGradient.Text = "&Gradient"
        '
        'MnuItmShadow
        '
        Me.MnuItmShadow.Text = "&Shadow"
        '
        'MnuItmEditFont
        '
        Me.MnuItmEditFont.Text = "Fo&nt"
        '
        'MnuItmEditText
        '
        Me.MnuItmEditText.Text = "T&ext"
        '
        'MnuItmCoordinates
        '
        Me.MnuItmCoordinates.Text = "C&oordinates"
        '
        'MnuItmSize
        '
        Me.MnuItmSize.Text = "S&ize"
        '
        'MBIBoundingBox
        '
        Me.MBIBoundingBox.Text = "Bounding Box"
        Me.MBIBoundingBox.Visible = False
        '
        'PBSaveIcon
        '
        Me.PBSaveIcon.Image = CType(resources.GetObject("PBSaveIcon.Image"), System.Drawing.Image)
        Me.PBSaveIcon.Location = New System.Drawing.Point(0, 0)
        Me.PBSaveIcon.Name = "PBSaveIcon"
        Me.PBSaveIcon.Size = New System.Drawing.Size(16, 16)
        Me.PBSaveIcon.TabIndex = 9
        Me.PBSaveIcon.TabStop = False
        Me.PBSaveIcon.Visible = False
        '
        'ZoomComboBox
        '
        Me.ZoomComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ZoomComboBox.ItemHeight = 12
        Me.ZoomComboBox.Items.AddRange(New Object() {"10%", "25%", "50%", "75%", "100%", "125%", "150%", "200%", "300%", "400%", "600%", "800%", "1000%", "1200%", "1400%", "1600%", "To Window", "To Width", "To Height"})
        Me.ZoomComboBox.Location = New System.Drawing.Point(528, 61)
        Me.ZoomComboBox.MaxDropDownItems = 19
        Me.ZoomComboBox.Name = "ZoomComboBox"
        Me.ZoomComboBox.Size = New System.Drawing.Size(56, 20)
        Me.ZoomComboBox.TabIndex = 8
        '
        'PageComboBox
        '
        Me.PageComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PageComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PageComboBox.ItemHeight = 12
        Me.PageComboBox.Location = New System.Drawing.Point(663, 61)
        Me.PageComboBox.Name = "PageComboBox"
        Me.PageComboBox.Size = New System.Drawing.Size(40, 20)
        Me.PageComboBox.TabIndex = 7
        '
        'PDCtl
        '
        Me.PDCtl.AllowDrop = True
        Me.PDCtl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDCtl.Location = New System.Drawing.Point(0, 0)
        Me.PDCtl.Name = "PDCtl"
        Me.PDCtl.OcxState = CType(resources.GetObject("PDCtl.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PDCtl.Size = New System.Drawing.Size(793, 623)
        Me.PDCtl.TabIndex = 9
        '
        'pgForm
        '
        Me.pgForm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgForm.Location = New System.Drawing.Point(0, 38)
        Me.pgForm.Name = "pgForm"
        Me.pgForm.Size = New System.Drawing.Size(94, 0)
        Me.pgForm.TabIndex = 12
        '
        'lblFieldProps
        '
        Me.lblFieldProps.AutoSize = True
        Me.lblFieldProps.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFieldProps.Location = New System.Drawing.Point(2, 10)
        Me.lblFieldProps.Name = "lblFieldProps"
        Me.lblFieldProps.Size = New System.Drawing.Size(123, 17)
        Me.lblFieldProps.TabIndex = 11
        Me.lblFieldProps.Text = "Field Properties"
        '
        'pgField
        '
        Me.pgField.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgField.Location = New System.Drawing.Point(0, 38)
        Me.pgField.Name = "pgField"
        Me.pgField.Size = New System.Drawing.Size(94, 1)
        Me.pgField.TabIndex = 10
        '
        'lblFormProps
        '
        Me.lblFormProps.AutoSize = True
        Me.lblFormProps.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormProps.Location = New System.Drawing.Point(2, 10)
        Me.lblFormProps.Name = "lblFormProps"
        Me.lblFormProps.Size = New System.Drawing.Size(124, 17)
        Me.lblFormProps.TabIndex = 13
        Me.lblFormProps.Text = "Form Properties"
        '
        'FieldList
        '
        Me.FieldList.AllowDrop = True
        Me.FieldList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FieldList.FullRowSelect = True
        Me.FieldList.HideSelection = False
        Me.FieldList.ImageIndex = 0
        Me.FieldList.ImageList = Me.ImageList2
        Me.FieldList.LabelEdit = True
        Me.FieldList.Location = New System.Drawing.Point(0, 0)
        Me.FieldList.Name = "FieldList"
        Me.FieldList.SelectedImageIndex = 0
        Me.FieldList.Size = New System.Drawing.Size(179, 535)
        Me.FieldList.TabIndex = 0
        '
        'TVPalette
        '
        Me.TVPalette.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TVPalette.ImageIndex = 0
        Me.TVPalette.ImageList = Me.ImageList2
        Me.TVPalette.Location = New System.Drawing.Point(0, 0)
        Me.TVPalette.Name = "TVPalette"
        Me.TVPalette.SelectedImageIndex = 0
        Me.TVPalette.Size = New System.Drawing.Size(179, 84)
        Me.TVPalette.TabIndex = 2
        '
        'ILSchema
        '
        Me.ILSchema.ImageStream = CType(resources.GetObject("ILSchema.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ILSchema.TransparentColor = System.Drawing.Color.Transparent
        Me.ILSchema.Images.SetKeyName(0, "")
        Me.ILSchema.Images.SetKeyName(1, "")
        Me.ILSchema.Images.SetKeyName(2, "")
        Me.ILSchema.Images.SetKeyName(3, "")
        Me.ILSchema.Images.SetKeyName(4, "")
        Me.ILSchema.Images.SetKeyName(5, "")
        Me.ILSchema.Images.SetKeyName(6, "")
        Me.ILSchema.Images.SetKeyName(7, "")
        Me.ILSchema.Images.SetKeyName(8, "")
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 23)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer1.Size = New System.Drawing.Size(976, 623)
        Me.SplitContainer1.SplitterDistance = 179
        Me.SplitContainer1.TabIndex = 14
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.FieldList)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.TVPalette)
        Me.SplitContainer2.Panel2MinSize = 0
        Me.SplitContainer2.Size = New System.Drawing.Size(179, 623)
        Me.SplitContainer2.SplitterDistance = 535
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.PDCtl)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer3.Panel2Collapsed = True
        Me.SplitContainer3.Size = New System.Drawing.Size(793, 623)
        Me.SplitContainer3.SplitterDistance = 589
        Me.SplitContainer3.TabIndex = 0
        '
        'SplitContainer4
        '
        Me.SplitContainer4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.pgField)
        Me.SplitContainer4.Panel1.Controls.Add(Me.lblFieldProps)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.pgForm)
        Me.SplitContainer4.Panel2.Controls.Add(Me.lblFormProps)
        Me.SplitContainer4.Size = New System.Drawing.Size(96, 100)
        Me.SplitContainer4.SplitterDistance = 54
        Me.SplitContainer4.TabIndex = 0
        '
        'FormView
        '
        Me.AllowDrop = True
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(976, 668)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.PageComboBox)
        Me.Controls.Add(Me.ZoomComboBox)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.leftSandBarDock)
        Me.Controls.Add(Me.rightSandBarDock)
        Me.Controls.Add(Me.bottomSandBarDock)
        Me.Controls.Add(Me.topSandBarDock)
        Me.Controls.Add(Me.PBSaveIcon)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FormView"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.StatusBarPagePanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarZoomPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarSavePanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPositionPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarSelPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarMsgPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.topSandBarDock.ResumeLayout(False)
        CType(Me.PBSaveIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PDCtl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel1.PerformLayout()
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.Panel2.PerformLayout()
        Me.SplitContainer4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
