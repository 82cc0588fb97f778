<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataPaletteDlg
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataPaletteDlg))
        Me.tvDataPalette = New System.Windows.Forms.TreeView()
        Me.ilDataPalette = New System.Windows.Forms.ImageList(Me.components)
        Me.SandBarManager1 = New TD.SandBar.SandBarManager(Me.components)
        Me.leftSandBarDock = New TD.SandBar.ToolBarContainer()
        Me.rightSandBarDock = New TD.SandBar.ToolBarContainer()
        Me.bottomSandBarDock = New TD.SandBar.ToolBarContainer()
        Me.topSandBarDock = New TD.SandBar.ToolBarContainer()
        Me.MenuBar1 = New TD.SandBar.MenuBar()
        Me.CMFields = New TD.SandBar.ContextMenuBarItem()
        Me.ToolBar1 = New TD.SandBar.ToolBar()
        Me.cbAutoExport = New System.Windows.Forms.CheckBox()
        Me.lblFilename = New System.Windows.Forms.Label()
        Me.tbFilename = New System.Windows.Forms.TextBox()
        Me.btnBrowseDirs = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.pnlScope = New System.Windows.Forms.Panel()
        Me.rbServer = New System.Windows.Forms.RadioButton()
        Me.rbClient = New System.Windows.Forms.RadioButton()
        Me.topSandBarDock.SuspendLayout()
        Me.pnlScope.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvDataPalette
        '
        Me.tvDataPalette.AllowDrop = True
        Me.tvDataPalette.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvDataPalette.FullRowSelect = True
        Me.tvDataPalette.ImageIndex = 0
        Me.tvDataPalette.ImageList = Me.ilDataPalette
        Me.tvDataPalette.Location = New System.Drawing.Point(0, 0)
        Me.tvDataPalette.Name = "tvDataPalette"
        Me.tvDataPalette.SelectedImageIndex = 0
        Me.tvDataPalette.Size = New System.Drawing.Size(292, 224)
        Me.tvDataPalette.TabIndex = 0
        '
        'ilDataPalette
        '
        Me.ilDataPalette.ImageStream = CType(resources.GetObject("ilDataPalette.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilDataPalette.TransparentColor = System.Drawing.Color.Transparent
        Me.ilDataPalette.Images.SetKeyName(0, "")
        Me.ilDataPalette.Images.SetKeyName(1, "")
        Me.ilDataPalette.Images.SetKeyName(2, "")
        Me.ilDataPalette.Images.SetKeyName(3, "")
        Me.ilDataPalette.Images.SetKeyName(4, "")
        Me.ilDataPalette.Images.SetKeyName(5, "")
        Me.ilDataPalette.Images.SetKeyName(6, "")
        Me.ilDataPalette.Images.SetKeyName(7, "")
        Me.ilDataPalette.Images.SetKeyName(8, "hotspot.png")
        Me.ilDataPalette.Images.SetKeyName(9, "image_annotation.png")
        Me.ilDataPalette.Images.SetKeyName(10, "barcode.png")
        Me.ilDataPalette.Images.SetKeyName(11, "")
        Me.ilDataPalette.Images.SetKeyName(12, "")
        Me.ilDataPalette.Images.SetKeyName(13, "")
        Me.ilDataPalette.Images.SetKeyName(14, "")
        Me.ilDataPalette.Images.SetKeyName(15, "")
        Me.ilDataPalette.Images.SetKeyName(16, "")
        Me.ilDataPalette.Images.SetKeyName(17, "")
        Me.ilDataPalette.Images.SetKeyName(18, "hotspot_disabled.png")
        Me.ilDataPalette.Images.SetKeyName(19, "image_annotation_disabled.png")
        Me.ilDataPalette.Images.SetKeyName(20, "barcode_disabled.png")
        Me.ilDataPalette.Images.SetKeyName(21, "")
        '
        'SandBarManager1
        '
        Me.SandBarManager1.OwnerForm = Me
        '
        'leftSandBarDock
        '
        Me.leftSandBarDock.Dock = System.Windows.Forms.DockStyle.Left
        Me.leftSandBarDock.Guid = New System.Guid("461b3e97-508a-45d8-9cae-8f33e1952ee2")
        Me.leftSandBarDock.Location = New System.Drawing.Point(0, 41)
        Me.leftSandBarDock.Manager = Me.SandBarManager1
        Me.leftSandBarDock.Name = "leftSandBarDock"
        Me.leftSandBarDock.Size = New System.Drawing.Size(0, 185)
        Me.leftSandBarDock.TabIndex = 1
        '
        'rightSandBarDock
        '
        Me.rightSandBarDock.Dock = System.Windows.Forms.DockStyle.Right
        Me.rightSandBarDock.Guid = New System.Guid("e845c847-5c86-43ab-9e2b-f47489591864")
        Me.rightSandBarDock.Location = New System.Drawing.Point(292, 41)
        Me.rightSandBarDock.Manager = Me.SandBarManager1
        Me.rightSandBarDock.Name = "rightSandBarDock"
        Me.rightSandBarDock.Size = New System.Drawing.Size(0, 185)
        Me.rightSandBarDock.TabIndex = 2
        '
        'bottomSandBarDock
        '
        Me.bottomSandBarDock.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bottomSandBarDock.Guid = New System.Guid("09983b01-7a05-4669-acbe-f97cac642805")
        Me.bottomSandBarDock.Location = New System.Drawing.Point(0, 226)
        Me.bottomSandBarDock.Manager = Me.SandBarManager1
        Me.bottomSandBarDock.Name = "bottomSandBarDock"
        Me.bottomSandBarDock.Size = New System.Drawing.Size(292, 0)
        Me.bottomSandBarDock.TabIndex = 3
        '
        'topSandBarDock
        '
        Me.topSandBarDock.Controls.Add(Me.MenuBar1)
        Me.topSandBarDock.Controls.Add(Me.ToolBar1)
        Me.topSandBarDock.Dock = System.Windows.Forms.DockStyle.Top
        Me.topSandBarDock.Guid = New System.Guid("e458bb2d-8976-4010-91e7-e00cddbebf2b")
        Me.topSandBarDock.Location = New System.Drawing.Point(0, 0)
        Me.topSandBarDock.Manager = Me.SandBarManager1
        Me.topSandBarDock.Name = "topSandBarDock"
        Me.topSandBarDock.Size = New System.Drawing.Size(292, 41)
        Me.topSandBarDock.TabIndex = 4
        '
        'MenuBar1
        '
        Me.MenuBar1.Guid = New System.Guid("40599c27-10b3-4340-934d-1eb4242d53b6")
        Me.MenuBar1.ImageList = Me.ilDataPalette
        Me.MenuBar1.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.CMFields})
        Me.MenuBar1.Location = New System.Drawing.Point(2, 0)
        Me.MenuBar1.Name = "MenuBar1"
        Me.MenuBar1.OwnerForm = Me
        Me.MenuBar1.Size = New System.Drawing.Size(290, 23)
        Me.MenuBar1.TabIndex = 0
        Me.MenuBar1.Text = "MenuBar1"
        '
        'CMFields
        '
        '
        'ToolBar1
        '
        Me.ToolBar1.DockLine = 1
        Me.ToolBar1.Guid = New System.Guid("57f48ea9-64ef-4561-907b-2ed12317066d")
        Me.ToolBar1.Location = New System.Drawing.Point(2, 23)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.Size = New System.Drawing.Size(24, 18)
        Me.ToolBar1.TabIndex = 1
        Me.ToolBar1.Text = "ToolBar1"
        '
        'cbAutoExport
        '
        Me.cbAutoExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbAutoExport.AutoSize = True
        Me.cbAutoExport.Location = New System.Drawing.Point(2, 143)
        Me.cbAutoExport.Name = "cbAutoExport"
        Me.cbAutoExport.Size = New System.Drawing.Size(264, 17)
        Me.cbAutoExport.TabIndex = 1
        Me.cbAutoExport.Text = "Enable Automatic Data Export for this Data Palette"
        Me.cbAutoExport.UseVisualStyleBackColor = True
        '
        'lblFilename
        '
        Me.lblFilename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFilename.AutoSize = True
        Me.lblFilename.Location = New System.Drawing.Point(22, 186)
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.Size = New System.Drawing.Size(52, 13)
        Me.lblFilename.TabIndex = 1
        Me.lblFilename.Text = "Filename:"
        '
        'tbFilename
        '
        Me.tbFilename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbFilename.Location = New System.Drawing.Point(25, 202)
        Me.tbFilename.Name = "tbFilename"
        Me.tbFilename.Size = New System.Drawing.Size(206, 20)
        Me.tbFilename.TabIndex = 3
        '
        'btnBrowseDirs
        '
        Me.btnBrowseDirs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseDirs.Location = New System.Drawing.Point(237, 201)
        Me.btnBrowseDirs.Name = "btnBrowseDirs"
        Me.btnBrowseDirs.Size = New System.Drawing.Size(43, 23)
        Me.btnBrowseDirs.TabIndex = 4
        Me.btnBrowseDirs.Text = "..."
        Me.btnBrowseDirs.UseVisualStyleBackColor = True
        '
        'pnlScope
        '
        Me.pnlScope.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlScope.Controls.Add(Me.rbServer)
        Me.pnlScope.Controls.Add(Me.rbClient)
        Me.pnlScope.Location = New System.Drawing.Point(25, 161)
        Me.pnlScope.Name = "pnlScope"
        Me.pnlScope.Size = New System.Drawing.Size(236, 22)
        Me.pnlScope.TabIndex = 2
        '
        'rbServer
        '
        Me.rbServer.AutoSize = True
        Me.rbServer.Location = New System.Drawing.Point(69, 3)
        Me.rbServer.Name = "rbServer"
        Me.rbServer.Size = New System.Drawing.Size(56, 17)
        Me.rbServer.TabIndex = 1
        Me.rbServer.TabStop = True
        Me.rbServer.Text = "Server"
        Me.rbServer.UseVisualStyleBackColor = True
        '
        'rbClient
        '
        Me.rbClient.AutoSize = True
        Me.rbClient.Location = New System.Drawing.Point(3, 3)
        Me.rbClient.Name = "rbClient"
        Me.rbClient.Size = New System.Drawing.Size(51, 17)
        Me.rbClient.TabIndex = 0
        Me.rbClient.TabStop = True
        Me.rbClient.Text = "Client"
        Me.rbClient.UseVisualStyleBackColor = True
        '
        'DataPaletteDlg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 226)
        Me.Controls.Add(Me.tvDataPalette)
        Me.Controls.Add(Me.tbFilename)
        Me.Controls.Add(Me.lblFilename)
        Me.Controls.Add(Me.cbAutoExport)
        Me.Controls.Add(Me.leftSandBarDock)
        Me.Controls.Add(Me.rightSandBarDock)
        Me.Controls.Add(Me.bottomSandBarDock)
        Me.Controls.Add(Me.topSandBarDock)
        Me.Controls.Add(Me.btnBrowseDirs)
        Me.Controls.Add(Me.pnlScope)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MinimumSize = New System.Drawing.Size(300, 250)
        Me.Name = "DataPaletteDlg"
        Me.ShowInTaskbar = False
        Me.Text = "Data Palette"
        Me.topSandBarDock.ResumeLayout(False)
        Me.pnlScope.ResumeLayout(False)
        Me.pnlScope.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
	Friend WithEvents tvDataPalette As System.Windows.Forms.TreeView
    Friend WithEvents ilDataPalette As System.Windows.Forms.ImageList
    Friend WithEvents SandBarManager1 As TD.SandBar.SandBarManager
    Friend WithEvents leftSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents rightSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents bottomSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents topSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents MenuBar1 As TD.SandBar.MenuBar
    Friend WithEvents ToolBar1 As TD.SandBar.ToolBar
    Friend WithEvents CMFields As TD.SandBar.ContextMenuBarItem
    Friend WithEvents tbFilename As System.Windows.Forms.TextBox
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents cbAutoExport As System.Windows.Forms.CheckBox
    Friend WithEvents btnBrowseDirs As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents pnlScope As System.Windows.Forms.Panel
    Friend WithEvents rbServer As System.Windows.Forms.RadioButton
    Friend WithEvents rbClient As System.Windows.Forms.RadioButton
End Class
