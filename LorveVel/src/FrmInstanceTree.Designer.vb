<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmInstanceTree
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

    Friend WithEvents ILSchema As System.Windows.Forms.ImageList
    Friend WithEvents SandBarManager1 As TD.SandBar.SandBarManager
    Friend WithEvents leftSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents rightSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents bottomSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents topSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents MenuBar1 As TD.SandBar.MenuBar
    Friend WithEvents CMBIElementAction As TD.SandBar.ContextMenuBarItem
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnBuildForm As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TVInstance As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmInstanceTree))
        Me.ILSchema = New System.Windows.Forms.ImageList(Me.components)
        Me.SandBarManager1 = New TD.SandBar.SandBarManager(Me.components)
        Me.bottomSandBarDock = New TD.SandBar.ToolBarContainer
        Me.leftSandBarDock = New TD.SandBar.ToolBarContainer
        Me.rightSandBarDock = New TD.SandBar.ToolBarContainer
        Me.topSandBarDock = New TD.SandBar.ToolBarContainer
        Me.MenuBar1 = New TD.SandBar.MenuBar
        Me.CMBIElementAction = New TD.SandBar.ContextMenuBarItem
        Me.BtnOK = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnBuildForm = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.TVInstance = New System.Windows.Forms.TreeView
        Me.rbServer = New System.Windows.Forms.RadioButton
        Me.tbFilename = New System.Windows.Forms.TextBox
        Me.lblFilename = New System.Windows.Forms.Label
        Me.cbAutoExport = New System.Windows.Forms.CheckBox
        Me.btnBrowseDirs = New System.Windows.Forms.Button
        Me.rbClient = New System.Windows.Forms.RadioButton
        Me.pnlScope = New System.Windows.Forms.Panel
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.topSandBarDock.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlScope.SuspendLayout()
        Me.SuspendLayout()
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
        Me.ILSchema.Images.SetKeyName(9, "")
        Me.ILSchema.Images.SetKeyName(10, "")
        Me.ILSchema.Images.SetKeyName(11, "")
        Me.ILSchema.Images.SetKeyName(12, "")
        Me.ILSchema.Images.SetKeyName(13, "")
        Me.ILSchema.Images.SetKeyName(14, "")
        Me.ILSchema.Images.SetKeyName(15, "")
        Me.ILSchema.Images.SetKeyName(16, "")
        Me.ILSchema.Images.SetKeyName(17, "")
        Me.ILSchema.Images.SetKeyName(18, "")
        Me.ILSchema.Images.SetKeyName(19, "")
        Me.ILSchema.Images.SetKeyName(20, "")
        Me.ILSchema.Images.SetKeyName(21, "")
        Me.ILSchema.Images.SetKeyName(22, "")
        Me.ILSchema.Images.SetKeyName(23, "")
        '
        'SandBarManager1
        '
        Me.SandBarManager1.OwnerForm = Me
        '
        'bottomSandBarDock
        '
        Me.bottomSandBarDock.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bottomSandBarDock.Guid = New System.Guid("9b964c2c-a023-4032-831b-e404774a296b")
        Me.bottomSandBarDock.Location = New System.Drawing.Point(0, 490)
        Me.bottomSandBarDock.Manager = Me.SandBarManager1
        Me.bottomSandBarDock.Name = "bottomSandBarDock"
        Me.bottomSandBarDock.Size = New System.Drawing.Size(656, 0)
        Me.bottomSandBarDock.TabIndex = 3
        '
        'leftSandBarDock
        '
        Me.leftSandBarDock.Dock = System.Windows.Forms.DockStyle.Left
        Me.leftSandBarDock.Guid = New System.Guid("d403ff88-86b6-42f7-a6ca-567eb27d1a66")
        Me.leftSandBarDock.Location = New System.Drawing.Point(0, 23)
        Me.leftSandBarDock.Manager = Me.SandBarManager1
        Me.leftSandBarDock.Name = "leftSandBarDock"
        Me.leftSandBarDock.Size = New System.Drawing.Size(0, 467)
        Me.leftSandBarDock.TabIndex = 1
        '
        'rightSandBarDock
        '
        Me.rightSandBarDock.Dock = System.Windows.Forms.DockStyle.Right
        Me.rightSandBarDock.Guid = New System.Guid("655b72f2-6bd3-43df-93b8-e5e698429802")
        Me.rightSandBarDock.Location = New System.Drawing.Point(656, 23)
        Me.rightSandBarDock.Manager = Me.SandBarManager1
        Me.rightSandBarDock.Name = "rightSandBarDock"
        Me.rightSandBarDock.Size = New System.Drawing.Size(0, 467)
        Me.rightSandBarDock.TabIndex = 2
        '
        'topSandBarDock
        '
        Me.topSandBarDock.Controls.Add(Me.MenuBar1)
        Me.topSandBarDock.Dock = System.Windows.Forms.DockStyle.Top
        Me.topSandBarDock.Guid = New System.Guid("b472db0c-6dff-406c-af51-58ddadba90e7")
        Me.topSandBarDock.Location = New System.Drawing.Point(0, 0)
        Me.topSandBarDock.Manager = Me.SandBarManager1
        Me.topSandBarDock.Name = "topSandBarDock"
        Me.topSandBarDock.Size = New System.Drawing.Size(656, 23)
        Me.topSandBarDock.TabIndex = 4
        '
        'MenuBar1
        '
        Me.MenuBar1.Guid = New System.Guid("3f18ac00-884d-4f8d-bac7-8b97d6b3aa15")
        Me.MenuBar1.ImageList = Me.ILSchema
        Me.MenuBar1.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.CMBIElementAction})
        Me.MenuBar1.Location = New System.Drawing.Point(2, 0)
        Me.MenuBar1.Name = "MenuBar1"
        Me.MenuBar1.OwnerForm = Me
        Me.MenuBar1.Size = New System.Drawing.Size(654, 23)
        Me.MenuBar1.TabIndex = 0
        Me.MenuBar1.Visible = False
        '
        'BtnOK
        '
        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.Location = New System.Drawing.Point(429, 455)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(96, 32)
        Me.BtnOK.TabIndex = 5
        Me.BtnOK.Text = "OK"
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(533, 455)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(96, 32)
        Me.BtnCancel.TabIndex = 6
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnBuildForm
        '
        Me.BtnBuildForm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnBuildForm.Location = New System.Drawing.Point(305, 455)
        Me.BtnBuildForm.Name = "BtnBuildForm"
        Me.BtnBuildForm.Size = New System.Drawing.Size(96, 32)
        Me.BtnBuildForm.TabIndex = 7
        Me.BtnBuildForm.Text = "Build Form"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.PropertyGrid1)
        Me.Panel1.Controls.Add(Me.Splitter1)
        Me.Panel1.Controls.Add(Me.TVInstance)
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(640, 392)
        Me.Panel1.TabIndex = 8
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.BackColor = System.Drawing.SystemColors.Control
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.HelpVisible = False
        Me.PropertyGrid1.LineColor = System.Drawing.SystemColors.Control
        Me.PropertyGrid1.Location = New System.Drawing.Point(411, 0)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(229, 392)
        Me.PropertyGrid1.TabIndex = 4
        Me.PropertyGrid1.ToolbarVisible = False
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(408, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 392)
        Me.Splitter1.TabIndex = 3
        Me.Splitter1.TabStop = False
        '
        'TVInstance
        '
        Me.TVInstance.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TVInstance.Dock = System.Windows.Forms.DockStyle.Left
        Me.TVInstance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TVInstance.ImageIndex = 0
        Me.TVInstance.ImageList = Me.ILSchema
        Me.TVInstance.Location = New System.Drawing.Point(0, 0)
        Me.TVInstance.Name = "TVInstance"
        Me.TVInstance.SelectedImageIndex = 0
        Me.TVInstance.Size = New System.Drawing.Size(408, 392)
        Me.TVInstance.TabIndex = 1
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
        'tbFilename
        '
        Me.tbFilename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbFilename.Location = New System.Drawing.Point(31, 465)
        Me.tbFilename.Name = "tbFilename"
        Me.tbFilename.Size = New System.Drawing.Size(206, 20)
        Me.tbFilename.TabIndex = 12
        '
        'lblFilename
        '
        Me.lblFilename.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFilename.AutoSize = True
        Me.lblFilename.Location = New System.Drawing.Point(28, 449)
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.Size = New System.Drawing.Size(52, 13)
        Me.lblFilename.TabIndex = 10
        Me.lblFilename.Text = "Filename:"
        '
        'cbAutoExport
        '
        Me.cbAutoExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbAutoExport.AutoSize = True
        Me.cbAutoExport.Location = New System.Drawing.Point(8, 406)
        Me.cbAutoExport.Name = "cbAutoExport"
        Me.cbAutoExport.Size = New System.Drawing.Size(264, 17)
        Me.cbAutoExport.TabIndex = 9
        Me.cbAutoExport.Text = "Enable Automatic Data Export for this Data Palette"
        Me.cbAutoExport.UseVisualStyleBackColor = True
        '
        'btnBrowseDirs
        '
        Me.btnBrowseDirs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBrowseDirs.Location = New System.Drawing.Point(243, 464)
        Me.btnBrowseDirs.Name = "btnBrowseDirs"
        Me.btnBrowseDirs.Size = New System.Drawing.Size(43, 23)
        Me.btnBrowseDirs.TabIndex = 13
        Me.btnBrowseDirs.Text = "..."
        Me.btnBrowseDirs.UseVisualStyleBackColor = True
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
        'pnlScope
        '
        Me.pnlScope.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlScope.Controls.Add(Me.rbServer)
        Me.pnlScope.Controls.Add(Me.rbClient)
        Me.pnlScope.Location = New System.Drawing.Point(31, 424)
        Me.pnlScope.Name = "pnlScope"
        Me.pnlScope.Size = New System.Drawing.Size(236, 22)
        Me.pnlScope.TabIndex = 11
        '
        'FrmInstanceTree
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(656, 490)
        Me.Controls.Add(Me.tbFilename)
        Me.Controls.Add(Me.lblFilename)
        Me.Controls.Add(Me.cbAutoExport)
        Me.Controls.Add(Me.btnBrowseDirs)
        Me.Controls.Add(Me.pnlScope)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.BtnBuildForm)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.leftSandBarDock)
        Me.Controls.Add(Me.rightSandBarDock)
        Me.Controls.Add(Me.bottomSandBarDock)
        Me.Controls.Add(Me.topSandBarDock)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmInstanceTree"
        Me.Text = "XML Instance Tree"
        Me.topSandBarDock.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlScope.ResumeLayout(False)
        Me.pnlScope.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents tbFilename As System.Windows.Forms.TextBox
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents cbAutoExport As System.Windows.Forms.CheckBox
    Friend WithEvents btnBrowseDirs As System.Windows.Forms.Button
    Friend WithEvents pnlScope As System.Windows.Forms.Panel
    Friend WithEvents rbServer As System.Windows.Forms.RadioButton
    Friend WithEvents rbClient As System.Windows.Forms.RadioButton
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
