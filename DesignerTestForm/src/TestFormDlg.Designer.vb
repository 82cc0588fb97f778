Partial Class TestFormDlg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents SandBarManager1 As TD.SandBar.SandBarManager
    Friend WithEvents leftSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents rightSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents bottomSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents topSandBarDock As TD.SandBar.ToolBarContainer
    Friend WithEvents MenuBar1 As TD.SandBar.MenuBar
    Friend WithEvents ToolBar1 As TD.SandBar.ToolBar
    Friend WithEvents MBIViewScriptLog As TD.SandBar.MenuButtonItem
    Friend WithEvents TBIPrevPage As TD.SandBar.ButtonItem
    Friend WithEvents TBINextPage As TD.SandBar.ButtonItem
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TestFormDlg))
        Me.SandBarManager1 = New TD.SandBar.SandBarManager(Me.components)
        Me.bottomSandBarDock = New TD.SandBar.ToolBarContainer()
        Me.leftSandBarDock = New TD.SandBar.ToolBarContainer()
        Me.rightSandBarDock = New TD.SandBar.ToolBarContainer()
        Me.topSandBarDock = New TD.SandBar.ToolBarContainer()
        Me.MenuBar1 = New TD.SandBar.MenuBar()
        Me.mbiFile = New TD.SandBar.MenuBarItem()
        Me.MBIViewScriptLog = New TD.SandBar.MenuButtonItem()
        Me.MBIInspector = New TD.SandBar.MenuButtonItem()
        Me.MBIViewValErr = New TD.SandBar.MenuButtonItem()
        Me.MBIRepopulatePicklists = New TD.SandBar.MenuButtonItem()
        Me.MBIDatapaths = New TD.SandBar.MenuButtonItem()
        Me.MBITriggerAfterDatapathsRun = New TD.SandBar.MenuButtonItem()
        Me.MBITriggerBeforeTemplateImport = New TD.SandBar.MenuButtonItem()
        Me.ToolBar1 = New TD.SandBar.ToolBar()
        Me.TBIPrevPage = New TD.SandBar.ButtonItem()
        Me.TBINextPage = New TD.SandBar.ButtonItem()
        Me.MiFormsComponent1 = New TalroVel.MiForms.MiFormsComponent()
        Me.topSandBarDock.SuspendLayout()
        Me.SuspendLayout()
        '
        'SandBarManager1
        '
        Me.SandBarManager1.OwnerForm = Me
        '
        'bottomSandBarDock
        '
        Me.bottomSandBarDock.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bottomSandBarDock.Guid = New System.Guid("d0904601-9a19-45e6-8356-912b5b322549")
        Me.bottomSandBarDock.Location = New System.Drawing.Point(0, 398)
        Me.bottomSandBarDock.Manager = Me.SandBarManager1
        Me.bottomSandBarDock.Name = "bottomSandBarDock"
        Me.bottomSandBarDock.Size = New System.Drawing.Size(352, 0)
        Me.bottomSandBarDock.TabIndex = 2
        '
        'leftSandBarDock
        '
        Me.leftSandBarDock.Dock = System.Windows.Forms.DockStyle.Left
        Me.leftSandBarDock.Guid = New System.Guid("567f9d72-627c-4195-9a53-cdcac4541f4c")
        Me.leftSandBarDock.Location = New System.Drawing.Point(0, 26)
        Me.leftSandBarDock.Manager = Me.SandBarManager1
        Me.leftSandBarDock.Name = "leftSandBarDock"
        Me.leftSandBarDock.Size = New System.Drawing.Size(0, 372)
        Me.leftSandBarDock.TabIndex = 0
        '
        'rightSandBarDock
        '
        Me.rightSandBarDock.Dock = System.Windows.Forms.DockStyle.Right
        Me.rightSandBarDock.Guid = New System.Guid("93ba5c14-7415-4738-bd95-a0d33cde5dbe")
        Me.rightSandBarDock.Location = New System.Drawing.Point(352, 26)
        Me.rightSandBarDock.Manager = Me.SandBarManager1
        Me.rightSandBarDock.Name = "rightSandBarDock"
        Me.rightSandBarDock.Size = New System.Drawing.Size(0, 372)
        Me.rightSandBarDock.TabIndex = 1
        '
        'topSandBarDock
        '
        Me.topSandBarDock.Controls.Add(Me.MenuBar1)
        Me.topSandBarDock.Controls.Add(Me.ToolBar1)
        Me.topSandBarDock.Dock = System.Windows.Forms.DockStyle.Top
        Me.topSandBarDock.Guid = New System.Guid("cd8cbd75-2ccc-4e79-9297-38a1dd9408f3")
        Me.topSandBarDock.Location = New System.Drawing.Point(0, 0)
        Me.topSandBarDock.Manager = Me.SandBarManager1
        Me.topSandBarDock.Name = "topSandBarDock"
        Me.topSandBarDock.Size = New System.Drawing.Size(352, 26)
        Me.topSandBarDock.TabIndex = 3
        '
        'MenuBar1
        '
        Me.MenuBar1.Guid = New System.Guid("3b458032-831a-4ac2-94ef-d929a3656078")
        Me.MenuBar1.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.mbiFile})
        Me.MenuBar1.Location = New System.Drawing.Point(2, 0)
        Me.MenuBar1.Movable = False
        Me.MenuBar1.Name = "MenuBar1"
        Me.MenuBar1.OwnerForm = Me
        Me.MenuBar1.Size = New System.Drawing.Size(37, 26)
        Me.MenuBar1.Stretch = False
        Me.MenuBar1.TabIndex = 0
        Me.MenuBar1.Tearable = False
        '
        'mbiFile
        '
        Me.mbiFile.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MBIViewScriptLog, Me.MBIInspector, Me.MBIViewValErr, Me.MBIRepopulatePicklists, Me.MBIDatapaths, Me.MBITriggerAfterDatapathsRun, Me.MBITriggerBeforeTemplateImport})
        Me.mbiFile.Text = "&File"
        '
        'MBIViewScriptLog
        '
        Me.MBIViewScriptLog.Text = "&View Script Log"
        '
        'MBIInspector
        '
        Me.MBIInspector.Text = "Form &Inspector"
        '
        'MBIViewValErr
        '
        Me.MBIViewValErr.Text = "View Validation &Errors"
        '
        'MBIRepopulatePicklists
        '
        Me.MBIRepopulatePicklists.BeginGroup = True
        Me.MBIRepopulatePicklists.Text = "Repopulate &Picklists"
        '
        'MBIDatapaths
        '
        Me.MBIDatapaths.BeginGroup = True
        Me.MBIDatapaths.Text = "Run &Datapaths"
        '
        'MBITriggerAfterDatapathsRun
        '
        Me.MBITriggerAfterDatapathsRun.BeginGroup = True
        Me.MBITriggerAfterDatapathsRun.Text = "Trigger &AfterDatapathsRun Event"
        '
        'MBITriggerBeforeTemplateImport
        '
        Me.MBITriggerBeforeTemplateImport.Text = "Trigger &BeforeTemplateImport Event"
        '
        'ToolBar1
        '
        Me.ToolBar1.AddRemoveButtonsVisible = False
        Me.ToolBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar1.DockOffset = 125
        Me.ToolBar1.DrawActionsButton = False
        Me.ToolBar1.Guid = New System.Guid("5ee25edc-5505-47ea-b696-7b812b0b7843")
        Me.ToolBar1.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.TBIPrevPage, Me.TBINextPage})
        Me.ToolBar1.Location = New System.Drawing.Point(125, 0)
        Me.ToolBar1.Movable = False
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.Size = New System.Drawing.Size(128, 26)
        Me.ToolBar1.TabIndex = 1
        Me.ToolBar1.Tearable = False
        Me.ToolBar1.Text = "ToolBar1"
        '
        'TBIPrevPage
        '
        Me.TBIPrevPage.Image = CType(resources.GetObject("TBIPrevPage.Image"), System.Drawing.Image)
        Me.TBIPrevPage.Tag = "prevpage"
        Me.TBIPrevPage.ToolTipText = "Previous Page"
        '
        'TBINextPage
        '
        Me.TBINextPage.Image = CType(resources.GetObject("TBINextPage.Image"), System.Drawing.Image)
        Me.TBINextPage.Tag = "nextpage"
        Me.TBINextPage.ToolTipText = "Next Page"
        '
        'MiFormsComponent1
        '
        Me.MiFormsComponent1.AutoScrollOnPageChange = True
        Me.MiFormsComponent1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MiFormsComponent1.LicenseFile = ""
        Me.MiFormsComponent1.LicensePath = ""
        Me.MiFormsComponent1.Location = New System.Drawing.Point(0, 26)
        Me.MiFormsComponent1.Name = "MiFormsComponent1"
        Me.MiFormsComponent1.Size = New System.Drawing.Size(352, 372)
        Me.MiFormsComponent1.TabIndex = 4
        '
        'TestFormDlg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(352, 398)
        Me.Controls.Add(Me.MiFormsComponent1)
        Me.Controls.Add(Me.leftSandBarDock)
        Me.Controls.Add(Me.rightSandBarDock)
        Me.Controls.Add(Me.bottomSandBarDock)
        Me.Controls.Add(Me.topSandBarDock)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "TestFormDlg"
        Me.Text = "Test Form"
        Me.topSandBarDock.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MBIInspector As TD.SandBar.MenuButtonItem
    Friend WithEvents MBIViewValErr As TD.SandBar.MenuButtonItem
    Friend WithEvents MiFormsComponent1 As TalroVel.MiForms.MiFormsComponent
    Friend WithEvents MBIDatapaths As TD.SandBar.MenuButtonItem
    Friend WithEvents mbiFile As TD.SandBar.MenuBarItem
    Friend WithEvents MBITriggerAfterDatapathsRun As TD.SandBar.MenuButtonItem
    Friend WithEvents MBITriggerBeforeTemplateImport As TD.SandBar.MenuButtonItem
    Friend WithEvents MBIRepopulatePicklists As TD.SandBar.MenuButtonItem
End Class
