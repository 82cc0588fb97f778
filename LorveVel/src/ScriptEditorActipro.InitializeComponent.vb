Partial Public Class ScriptEditorActipro
    Inherits System.Windows.Forms.Form

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim document1 As ActiproSoftware.SyntaxEditor.Document = New ActiproSoftware.SyntaxEditor.Document()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ScriptEditorActipro))
        Me.redoNames = New System.Windows.Forms.ContextMenu()
        Me.redoName1MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.redoName2MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.redoName3MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.redoName4MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.redoName5MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.undoNames = New System.Windows.Forms.ContextMenu()
        Me.undoName1MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.undoName2MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.undoName3MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.undoName4MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.undoName5MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editSeparatorMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.fileMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.filePrintMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.filePageSetupMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.filePrintPreviewMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.positionPanel = New System.Windows.Forms.StatusBarPanel()
        Me.statusBar = New System.Windows.Forms.StatusBar()
        Me.languagePanel = New System.Windows.Forms.StatusBarPanel()
        Me.statePanel = New System.Windows.Forms.StatusBarPanel()
        Me.tokenPanel = New System.Windows.Forms.StatusBarPanel()
        Me.hierarchyLevelPanel = New System.Windows.Forms.StatusBarPanel()
        Me.messagePanel = New System.Windows.Forms.StatusBarPanel()
        Me.editRedoMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editNextBookmarkMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.openFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.editClearBookmarksMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editDeleteMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editCopyMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editPasteMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editUndoMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editCutMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editCutAndAppendMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editCopyAndAppendMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editSeparator3MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editMarkLineModificationsMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editHighlightCurrentLineMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editShowColumnGuideMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editSeparator4MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editAdvancedMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editIndentMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editOutdentMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.menuItem13 = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editConvertTabsToSpacesMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editConvertSpacesToTabsMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editTabifySelectedLinesMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editUntabifySelectedLinesMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.menuItem8 = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editCommentSelectionMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editUncommentSelectionMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.menuItem7 = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editMakeUppercaseMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editMakeLowercaseMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editToggleCaseMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editCapitalizeMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.menuItem9 = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editDeleteHorizontalWhitespaceMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editTrimTrailingWhitespaceMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editDeleteLineMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editDuplicateLineMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editDeleteBlankLinesMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.menuItem10 = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editTransposeLinesMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editTransposeWordsMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editTransposeCharactersMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editBookmarksMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editToggleBookmarkMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editEnableBookmarkMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editPreviousBookmarkMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editSeparator5MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editInsertFileAsTextMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editInsertCodeSnippetMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.outliningMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.outliningHideSelectionMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.outliningToggleOutliningExpansionMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.outliningToggleAllOutliningMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.outliningStopOutliningMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.outliningStopHidingCurrentMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.outliningStartAutomaticOutliningMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.editor = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
        Me.mainMenu = New ActiproSoftware.WinUICore.OwnerDrawMainMenu()
        Me.imageList = New System.Windows.Forms.ImageList(Me.components)
        Me.searchMenu = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.searchFindMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.searchBar1MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.searchIncrementalSearchMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.searchReverseIncrementalSearchMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.searchBar2MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.searchGoToLineMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.toolsMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.miCompile = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.toolsDebugUsingVSMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.toolsHighlightingStyleEditorMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.toolsBarMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.toolsSpellCheckMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.toolsMacrosMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.toolsMacrosRunMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.toolsMacrosRecordMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.toolsMacrosPauseMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.toolsMacrosCancelMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.toolsBar2MenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.toolsTextStatisticsMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.windowMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.windowSplitHorizontallyMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.windowSplitVerticallyMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.windowSplitFourWayMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.windowNoSplitsMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.helpMenuItem = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.miHelpDevelopers = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.miObjectModel = New ActiproSoftware.WinUICore.OwnerDrawMenuItem()
        Me.saveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.controlContainerPanel = New System.Windows.Forms.Panel()
        Me.horizontalSplitter = New System.Windows.Forms.Splitter()
        Me.bottomTabControl = New System.Windows.Forms.TabControl()
        Me.eventsTabPage = New System.Windows.Forms.TabPage()
        Me.consoleTextBox = New System.Windows.Forms.TextBox()
        Me.errorsTabPage = New System.Windows.Forms.TabPage()
        Me.errorsListView = New System.Windows.Forms.ListView()
        Me.lineColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.columnColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.messageColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.tpReferences = New System.Windows.Forms.TabPage()
        Me.lstViewReferences = New System.Windows.Forms.ListView()
        Me.ColumnHeader0 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.typeMemberDropDownList = New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.TypeMemberDropDownList()
        Me.rightTabControl = New System.Windows.Forms.TabControl()
        Me.tpEvents = New System.Windows.Forms.TabPage()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.documentOutlineTabPage = New System.Windows.Forms.TabPage()
        Me.documentOutlineEnabledCheckBox = New System.Windows.Forms.CheckBox()
        Me.documentOutlineTreeView = New System.Windows.Forms.TreeView()
        Me.propertiesTabPage = New System.Windows.Forms.TabPage()
        Me.rendererPropertiesRadioButton = New System.Windows.Forms.RadioButton()
        Me.syntaxEditorPropertiesRadioButton = New System.Windows.Forms.RadioButton()
        Me.propertyGrid = New System.Windows.Forms.PropertyGrid()
        Me.uiToolBarDockAreaPanel = New System.Windows.Forms.Panel()
        Me.verticalSplitter = New System.Windows.Forms.Splitter()
        Me.toolBar = New System.Windows.Forms.ToolBar()
        Me.filePrintButton = New System.Windows.Forms.ToolBarButton()
        Me.filePrintPreviewButton = New System.Windows.Forms.ToolBarButton()
        Me.separator2 = New System.Windows.Forms.ToolBarButton()
        Me.editCutButton = New System.Windows.Forms.ToolBarButton()
        Me.editCopyButton = New System.Windows.Forms.ToolBarButton()
        Me.editPasteButton = New System.Windows.Forms.ToolBarButton()
        Me.editDeleteButton = New System.Windows.Forms.ToolBarButton()
        Me.separator3 = New System.Windows.Forms.ToolBarButton()
        Me.editUndoButton = New System.Windows.Forms.ToolBarButton()
        Me.editRedoButton = New System.Windows.Forms.ToolBarButton()
        Me.separator4 = New System.Windows.Forms.ToolBarButton()
        Me.searchFindReplaceButton = New System.Windows.Forms.ToolBarButton()
        Me.toolsSpellCheckButton = New System.Windows.Forms.ToolBarButton()
        Me.separator5 = New System.Windows.Forms.ToolBarButton()
        Me.editOutdentButton = New System.Windows.Forms.ToolBarButton()
        Me.editIndentButton = New System.Windows.Forms.ToolBarButton()
        Me.separator6 = New System.Windows.Forms.ToolBarButton()
        Me.editCommentSelectionButton = New System.Windows.Forms.ToolBarButton()
        Me.editUncommentSelectionButton = New System.Windows.Forms.ToolBarButton()
        Me.separator7 = New System.Windows.Forms.ToolBarButton()
        Me.editToggleBookmarkButton = New System.Windows.Forms.ToolBarButton()
        Me.editPreviousBookmarkButton = New System.Windows.Forms.ToolBarButton()
        Me.editNextBookmarkButton = New System.Windows.Forms.ToolBarButton()
        Me.editClearBookmarksButton = New System.Windows.Forms.ToolBarButton()
        Me.separator8 = New System.Windows.Forms.ToolBarButton()
        Me.toolsMacrosRunButton = New System.Windows.Forms.ToolBarButton()
        Me.toolsMacrosRecordButton = New System.Windows.Forms.ToolBarButton()
        Me.toolsMacrosPauseButton = New System.Windows.Forms.ToolBarButton()
        Me.toolsMacrosCancelButton = New System.Windows.Forms.ToolBarButton()
        Me.separator9 = New System.Windows.Forms.ToolBarButton()
        Me.editListMembersButton = New System.Windows.Forms.ToolBarButton()
        Me.editParameterInfoButton = New System.Windows.Forms.ToolBarButton()
        Me.editQuickInfoButton = New System.Windows.Forms.ToolBarButton()
        Me.editCompleteWordButton = New System.Windows.Forms.ToolBarButton()
        Me.SandBarManager1 = New TD.SandBar.SandBarManager(Me.components)
        Me.leftSandBarDock = New TD.SandBar.ToolBarContainer()
        Me.rightSandBarDock = New TD.SandBar.ToolBarContainer()
        Me.bottomSandBarDock = New TD.SandBar.ToolBarContainer()
        Me.topSandBarDock = New TD.SandBar.ToolBarContainer()
        Me.MenuBar1 = New TD.SandBar.MenuBar()
        Me.CtxMnuReference = New TD.SandBar.ContextMenuBarItem()
        Me.MnuBtnAddReference = New TD.SandBar.MenuButtonItem()
        Me.MnuBtnDelReference = New TD.SandBar.MenuButtonItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.StatusBar1 = New TD.SandBar.StatusBar()
        Me.StatusBarItem1 = New TD.SandBar.StatusBarItem()
        CType(Me.positionPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.languagePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.statePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tokenPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hierarchyLevelPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.messagePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.controlContainerPanel.SuspendLayout()
        Me.bottomTabControl.SuspendLayout()
        Me.eventsTabPage.SuspendLayout()
        Me.errorsTabPage.SuspendLayout()
        Me.tpReferences.SuspendLayout()
        Me.rightTabControl.SuspendLayout()
        Me.tpEvents.SuspendLayout()
        Me.documentOutlineTabPage.SuspendLayout()
        Me.propertiesTabPage.SuspendLayout()
        Me.uiToolBarDockAreaPanel.SuspendLayout()
        Me.topSandBarDock.SuspendLayout()
        Me.SuspendLayout()
        '
        'redoNames
        '
        Me.redoNames.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.redoName1MenuItem, Me.redoName2MenuItem, Me.redoName3MenuItem, Me.redoName4MenuItem, Me.redoName5MenuItem})
        '
        'redoName1MenuItem
        '
        Me.redoName1MenuItem.Index = 0
        Me.redoName1MenuItem.OwnerDraw = True
        Me.redoName1MenuItem.Text = "Redo1"
        '
        'redoName2MenuItem
        '
        Me.redoName2MenuItem.Index = 1
        Me.redoName2MenuItem.OwnerDraw = True
        Me.redoName2MenuItem.Text = "Redo2"
        '
        'redoName3MenuItem
        '
        Me.redoName3MenuItem.Index = 2
        Me.redoName3MenuItem.OwnerDraw = True
        Me.redoName3MenuItem.Text = "Redo3"
        '
        'redoName4MenuItem
        '
        Me.redoName4MenuItem.Index = 3
        Me.redoName4MenuItem.OwnerDraw = True
        Me.redoName4MenuItem.Text = "Redo4"
        '
        'redoName5MenuItem
        '
        Me.redoName5MenuItem.Index = 4
        Me.redoName5MenuItem.OwnerDraw = True
        Me.redoName5MenuItem.Text = "Redo5"
        '
        'undoNames
        '
        Me.undoNames.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.undoName1MenuItem, Me.undoName2MenuItem, Me.undoName3MenuItem, Me.undoName4MenuItem, Me.undoName5MenuItem})
        '
        'undoName1MenuItem
        '
        Me.undoName1MenuItem.Index = 0
        Me.undoName1MenuItem.OwnerDraw = True
        Me.undoName1MenuItem.Text = "Undo1"
        '
        'undoName2MenuItem
        '
        Me.undoName2MenuItem.Index = 1
        Me.undoName2MenuItem.OwnerDraw = True
        Me.undoName2MenuItem.Text = "Undo2"
        '
        'undoName3MenuItem
        '
        Me.undoName3MenuItem.Index = 2
        Me.undoName3MenuItem.OwnerDraw = True
        Me.undoName3MenuItem.Text = "Undo3"
        '
        'undoName4MenuItem
        '
        Me.undoName4MenuItem.Index = 3
        Me.undoName4MenuItem.OwnerDraw = True
        Me.undoName4MenuItem.Text = "Undo4"
        '
        'undoName5MenuItem
        '
        Me.undoName5MenuItem.Index = 4
        Me.undoName5MenuItem.OwnerDraw = True
        Me.undoName5MenuItem.Text = "Undo5"
        '
        'editSeparatorMenuItem
        '
        Me.editSeparatorMenuItem.Index = 2
        Me.editSeparatorMenuItem.OwnerDraw = True
        Me.editSeparatorMenuItem.Text = "-"
        '
        'fileMenuItem
        '
        Me.fileMenuItem.Index = 0
        Me.fileMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.filePrintMenuItem, Me.filePageSetupMenuItem, Me.filePrintPreviewMenuItem})
        Me.fileMenuItem.OwnerDraw = True
        Me.fileMenuItem.Text = "&File"
        '
        'filePrintMenuItem
        '
        Me.filePrintMenuItem.ImageIndex = 3
        Me.filePrintMenuItem.Index = 0
        Me.filePrintMenuItem.OwnerDraw = True
        Me.filePrintMenuItem.Text = "&Print..."
        '
        'filePageSetupMenuItem
        '
        Me.filePageSetupMenuItem.Index = 1
        Me.filePageSetupMenuItem.OwnerDraw = True
        Me.filePageSetupMenuItem.Text = "Page Se&tup..."
        Me.filePageSetupMenuItem.Visible = False
        '
        'filePrintPreviewMenuItem
        '
        Me.filePrintPreviewMenuItem.ImageIndex = 4
        Me.filePrintPreviewMenuItem.Index = 2
        Me.filePrintPreviewMenuItem.OwnerDraw = True
        Me.filePrintPreviewMenuItem.Text = "Print Previe&w..."
        '
        'positionPanel
        '
        Me.positionPanel.Name = "positionPanel"
        Me.positionPanel.Width = 150
        '
        'statusBar
        '
        Me.statusBar.Location = New System.Drawing.Point(0, 497)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.positionPanel, Me.languagePanel, Me.statePanel, Me.tokenPanel, Me.hierarchyLevelPanel, Me.messagePanel})
        Me.statusBar.ShowPanels = True
        Me.statusBar.Size = New System.Drawing.Size(800, 21)
        Me.statusBar.TabIndex = 3
        '
        'languagePanel
        '
        Me.languagePanel.Name = "languagePanel"
        Me.languagePanel.Width = 50
        '
        'statePanel
        '
        Me.statePanel.Name = "statePanel"
        Me.statePanel.Width = 150
        '
        'tokenPanel
        '
        Me.tokenPanel.Name = "tokenPanel"
        Me.tokenPanel.Width = 250
        '
        'hierarchyLevelPanel
        '
        Me.hierarchyLevelPanel.Name = "hierarchyLevelPanel"
        Me.hierarchyLevelPanel.Width = 25
        '
        'messagePanel
        '
        Me.messagePanel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.messagePanel.Name = "messagePanel"
        Me.messagePanel.Text = "Ready"
        Me.messagePanel.Width = 158
        '
        'editRedoMenuItem
        '
        Me.editRedoMenuItem.Enabled = False
        Me.editRedoMenuItem.ImageIndex = 10
        Me.editRedoMenuItem.Index = 1
        Me.editRedoMenuItem.OwnerDraw = True
        Me.editRedoMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftZ
        Me.editRedoMenuItem.Text = "&Redo"
        '
        'editNextBookmarkMenuItem
        '
        Me.editNextBookmarkMenuItem.ImageIndex = 20
        Me.editNextBookmarkMenuItem.Index = 3
        Me.editNextBookmarkMenuItem.OwnerDraw = True
        Me.editNextBookmarkMenuItem.Text = "Next Bookmark"
        '
        'editClearBookmarksMenuItem
        '
        Me.editClearBookmarksMenuItem.ImageIndex = 21
        Me.editClearBookmarksMenuItem.Index = 4
        Me.editClearBookmarksMenuItem.OwnerDraw = True
        Me.editClearBookmarksMenuItem.Text = "Clear Bookmarks"
        '
        'editDeleteMenuItem
        '
        Me.editDeleteMenuItem.ImageIndex = 8
        Me.editDeleteMenuItem.Index = 8
        Me.editDeleteMenuItem.OwnerDraw = True
        Me.editDeleteMenuItem.Text = "&Delete"
        '
        'editCopyMenuItem
        '
        Me.editCopyMenuItem.ImageIndex = 6
        Me.editCopyMenuItem.Index = 5
        Me.editCopyMenuItem.OwnerDraw = True
        Me.editCopyMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.editCopyMenuItem.Text = "&Copy"
        '
        'editPasteMenuItem
        '
        Me.editPasteMenuItem.ImageIndex = 7
        Me.editPasteMenuItem.Index = 7
        Me.editPasteMenuItem.OwnerDraw = True
        Me.editPasteMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.editPasteMenuItem.Text = "&Paste"
        '
        'editMenuItem
        '
        Me.editMenuItem.Index = 1
        Me.editMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.editUndoMenuItem, Me.editRedoMenuItem, Me.editSeparatorMenuItem, Me.editCutMenuItem, Me.editCutAndAppendMenuItem, Me.editCopyMenuItem, Me.editCopyAndAppendMenuItem, Me.editPasteMenuItem, Me.editDeleteMenuItem, Me.editSeparator3MenuItem, Me.editMarkLineModificationsMenuItem, Me.editHighlightCurrentLineMenuItem, Me.editShowColumnGuideMenuItem, Me.editSeparator4MenuItem, Me.editAdvancedMenuItem, Me.editBookmarksMenuItem, Me.editSeparator5MenuItem, Me.editInsertFileAsTextMenuItem, Me.editInsertCodeSnippetMenuItem})
        Me.editMenuItem.OwnerDraw = True
        Me.editMenuItem.Text = "&Edit"
        '
        'editUndoMenuItem
        '
        Me.editUndoMenuItem.Enabled = False
        Me.editUndoMenuItem.ImageIndex = 9
        Me.editUndoMenuItem.Index = 0
        Me.editUndoMenuItem.OwnerDraw = True
        Me.editUndoMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.editUndoMenuItem.Text = "&Undo"
        '
        'editCutMenuItem
        '
        Me.editCutMenuItem.ImageIndex = 5
        Me.editCutMenuItem.Index = 3
        Me.editCutMenuItem.OwnerDraw = True
        Me.editCutMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.editCutMenuItem.Text = "Cu&t"
        '
        'editCutAndAppendMenuItem
        '
        Me.editCutAndAppendMenuItem.Index = 4
        Me.editCutAndAppendMenuItem.OwnerDraw = True
        Me.editCutAndAppendMenuItem.Text = "Cut/Append"
        '
        'editCopyAndAppendMenuItem
        '
        Me.editCopyAndAppendMenuItem.Index = 6
        Me.editCopyAndAppendMenuItem.OwnerDraw = True
        Me.editCopyAndAppendMenuItem.Text = "Copy/Append"
        '
        'editSeparator3MenuItem
        '
        Me.editSeparator3MenuItem.Index = 9
        Me.editSeparator3MenuItem.OwnerDraw = True
        Me.editSeparator3MenuItem.Text = "-"
        '
        'editMarkLineModificationsMenuItem
        '
        Me.editMarkLineModificationsMenuItem.Checked = True
        Me.editMarkLineModificationsMenuItem.Index = 10
        Me.editMarkLineModificationsMenuItem.OwnerDraw = True
        Me.editMarkLineModificationsMenuItem.Text = "Mark Line Modifications"
        '
        'editHighlightCurrentLineMenuItem
        '
        Me.editHighlightCurrentLineMenuItem.Index = 11
        Me.editHighlightCurrentLineMenuItem.OwnerDraw = True
        Me.editHighlightCurrentLineMenuItem.Text = "Highlight Current Line"
        '
        'editShowColumnGuideMenuItem
        '
        Me.editShowColumnGuideMenuItem.Index = 12
        Me.editShowColumnGuideMenuItem.OwnerDraw = True
        Me.editShowColumnGuideMenuItem.Text = "Show Column 80 Guide"
        '
        'editSeparator4MenuItem
        '
        Me.editSeparator4MenuItem.Index = 13
        Me.editSeparator4MenuItem.OwnerDraw = True
        Me.editSeparator4MenuItem.Text = "-"
        '
        'editAdvancedMenuItem
        '
        Me.editAdvancedMenuItem.Index = 14
        Me.editAdvancedMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.editIndentMenuItem, Me.editOutdentMenuItem, Me.menuItem13, Me.editConvertTabsToSpacesMenuItem, Me.editConvertSpacesToTabsMenuItem, Me.editTabifySelectedLinesMenuItem, Me.editUntabifySelectedLinesMenuItem, Me.menuItem8, Me.editCommentSelectionMenuItem, Me.editUncommentSelectionMenuItem, Me.menuItem7, Me.editMakeUppercaseMenuItem, Me.editMakeLowercaseMenuItem, Me.editToggleCaseMenuItem, Me.editCapitalizeMenuItem, Me.menuItem9, Me.editDeleteHorizontalWhitespaceMenuItem, Me.editTrimTrailingWhitespaceMenuItem, Me.editDeleteLineMenuItem, Me.editDuplicateLineMenuItem, Me.editDeleteBlankLinesMenuItem, Me.menuItem10, Me.editTransposeLinesMenuItem, Me.editTransposeWordsMenuItem, Me.editTransposeCharactersMenuItem})
        Me.editAdvancedMenuItem.OwnerDraw = True
        Me.editAdvancedMenuItem.Text = "Advanced"
        '
        'editIndentMenuItem
        '
        Me.editIndentMenuItem.ImageIndex = 14
        Me.editIndentMenuItem.Index = 0
        Me.editIndentMenuItem.OwnerDraw = True
        Me.editIndentMenuItem.Text = "Indent"
        '
        'editOutdentMenuItem
        '
        Me.editOutdentMenuItem.ImageIndex = 13
        Me.editOutdentMenuItem.Index = 1
        Me.editOutdentMenuItem.OwnerDraw = True
        Me.editOutdentMenuItem.Text = "Outdent"
        '
        'menuItem13
        '
        Me.menuItem13.Index = 2
        Me.menuItem13.OwnerDraw = True
        Me.menuItem13.Text = "-"
        Me.menuItem13.Visible = False
        '
        'editConvertTabsToSpacesMenuItem
        '
        Me.editConvertTabsToSpacesMenuItem.Index = 3
        Me.editConvertTabsToSpacesMenuItem.OwnerDraw = True
        Me.editConvertTabsToSpacesMenuItem.Text = "Convert Tabs to Spaces"
        Me.editConvertTabsToSpacesMenuItem.Visible = False
        '
        'editConvertSpacesToTabsMenuItem
        '
        Me.editConvertSpacesToTabsMenuItem.Index = 4
        Me.editConvertSpacesToTabsMenuItem.OwnerDraw = True
        Me.editConvertSpacesToTabsMenuItem.Text = "Convert Spaces to Tabs"
        Me.editConvertSpacesToTabsMenuItem.Visible = False
        '
        'editTabifySelectedLinesMenuItem
        '
        Me.editTabifySelectedLinesMenuItem.Index = 5
        Me.editTabifySelectedLinesMenuItem.OwnerDraw = True
        Me.editTabifySelectedLinesMenuItem.Text = "Tabify Selected Lines"
        Me.editTabifySelectedLinesMenuItem.Visible = False
        '
        'editUntabifySelectedLinesMenuItem
        '
        Me.editUntabifySelectedLinesMenuItem.Index = 6
        Me.editUntabifySelectedLinesMenuItem.OwnerDraw = True
        Me.editUntabifySelectedLinesMenuItem.Text = "Untabify Selected Lines"
        Me.editUntabifySelectedLinesMenuItem.Visible = False
        '
        'menuItem8
        '
        Me.menuItem8.Index = 7
        Me.menuItem8.OwnerDraw = True
        Me.menuItem8.Text = "-"
        '
        'editCommentSelectionMenuItem
        '
        Me.editCommentSelectionMenuItem.ImageIndex = 15
        Me.editCommentSelectionMenuItem.Index = 8
        Me.editCommentSelectionMenuItem.OwnerDraw = True
        Me.editCommentSelectionMenuItem.Text = "Comment Selection"
        '
        'editUncommentSelectionMenuItem
        '
        Me.editUncommentSelectionMenuItem.ImageIndex = 16
        Me.editUncommentSelectionMenuItem.Index = 9
        Me.editUncommentSelectionMenuItem.OwnerDraw = True
        Me.editUncommentSelectionMenuItem.Text = "Uncomment Selection"
        '
        'menuItem7
        '
        Me.menuItem7.Index = 10
        Me.menuItem7.OwnerDraw = True
        Me.menuItem7.Text = "-"
        '
        'editMakeUppercaseMenuItem
        '
        Me.editMakeUppercaseMenuItem.Index = 11
        Me.editMakeUppercaseMenuItem.OwnerDraw = True
        Me.editMakeUppercaseMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftU
        Me.editMakeUppercaseMenuItem.Text = "Make Uppercase"
        '
        'editMakeLowercaseMenuItem
        '
        Me.editMakeLowercaseMenuItem.Index = 12
        Me.editMakeLowercaseMenuItem.OwnerDraw = True
        Me.editMakeLowercaseMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.editMakeLowercaseMenuItem.Text = "Make Lowercase"
        '
        'editToggleCaseMenuItem
        '
        Me.editToggleCaseMenuItem.Index = 13
        Me.editToggleCaseMenuItem.OwnerDraw = True
        Me.editToggleCaseMenuItem.Text = "Toggle Case"
        '
        'editCapitalizeMenuItem
        '
        Me.editCapitalizeMenuItem.Index = 14
        Me.editCapitalizeMenuItem.OwnerDraw = True
        Me.editCapitalizeMenuItem.Text = "Capitalize"
        '
        'menuItem9
        '
        Me.menuItem9.Index = 15
        Me.menuItem9.OwnerDraw = True
        Me.menuItem9.Text = "-"
        '
        'editDeleteHorizontalWhitespaceMenuItem
        '
        Me.editDeleteHorizontalWhitespaceMenuItem.Index = 16
        Me.editDeleteHorizontalWhitespaceMenuItem.OwnerDraw = True
        Me.editDeleteHorizontalWhitespaceMenuItem.Text = "Delete Horizontal Whitespace"
        '
        'editTrimTrailingWhitespaceMenuItem
        '
        Me.editTrimTrailingWhitespaceMenuItem.Index = 17
        Me.editTrimTrailingWhitespaceMenuItem.OwnerDraw = True
        Me.editTrimTrailingWhitespaceMenuItem.Text = "Trim Trailing Whitespace"
        '
        'editDeleteLineMenuItem
        '
        Me.editDeleteLineMenuItem.Index = 18
        Me.editDeleteLineMenuItem.OwnerDraw = True
        Me.editDeleteLineMenuItem.Text = "Delete Line"
        '
        'editDuplicateLineMenuItem
        '
        Me.editDuplicateLineMenuItem.Index = 19
        Me.editDuplicateLineMenuItem.OwnerDraw = True
        Me.editDuplicateLineMenuItem.Text = "Duplicate Line"
        '
        'editDeleteBlankLinesMenuItem
        '
        Me.editDeleteBlankLinesMenuItem.Index = 20
        Me.editDeleteBlankLinesMenuItem.OwnerDraw = True
        Me.editDeleteBlankLinesMenuItem.Text = "Delete Blank Lines"
        '
        'menuItem10
        '
        Me.menuItem10.Index = 21
        Me.menuItem10.OwnerDraw = True
        Me.menuItem10.Text = "-"
        '
        'editTransposeLinesMenuItem
        '
        Me.editTransposeLinesMenuItem.Index = 22
        Me.editTransposeLinesMenuItem.OwnerDraw = True
        Me.editTransposeLinesMenuItem.Text = "Transpose Lines"
        '
        'editTransposeWordsMenuItem
        '
        Me.editTransposeWordsMenuItem.Index = 23
        Me.editTransposeWordsMenuItem.OwnerDraw = True
        Me.editTransposeWordsMenuItem.Text = "Transpose Words"
        '
        'editTransposeCharactersMenuItem
        '
        Me.editTransposeCharactersMenuItem.Index = 24
        Me.editTransposeCharactersMenuItem.OwnerDraw = True
        Me.editTransposeCharactersMenuItem.Text = "Transpose Characters"
        '
        'editBookmarksMenuItem
        '
        Me.editBookmarksMenuItem.Index = 15
        Me.editBookmarksMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.editToggleBookmarkMenuItem, Me.editEnableBookmarkMenuItem, Me.editPreviousBookmarkMenuItem, Me.editNextBookmarkMenuItem, Me.editClearBookmarksMenuItem})
        Me.editBookmarksMenuItem.OwnerDraw = True
        Me.editBookmarksMenuItem.Text = "Bookmarks"
        Me.editBookmarksMenuItem.Visible = False
        '
        'editToggleBookmarkMenuItem
        '
        Me.editToggleBookmarkMenuItem.ImageIndex = 17
        Me.editToggleBookmarkMenuItem.Index = 0
        Me.editToggleBookmarkMenuItem.OwnerDraw = True
        Me.editToggleBookmarkMenuItem.Text = "Toggle Bookmark"
        '
        'editEnableBookmarkMenuItem
        '
        Me.editEnableBookmarkMenuItem.ImageIndex = 18
        Me.editEnableBookmarkMenuItem.Index = 1
        Me.editEnableBookmarkMenuItem.OwnerDraw = True
        Me.editEnableBookmarkMenuItem.Text = "Enable Bookmark"
        '
        'editPreviousBookmarkMenuItem
        '
        Me.editPreviousBookmarkMenuItem.ImageIndex = 19
        Me.editPreviousBookmarkMenuItem.Index = 2
        Me.editPreviousBookmarkMenuItem.OwnerDraw = True
        Me.editPreviousBookmarkMenuItem.Text = "Previous Bookmark"
        '
        'editSeparator5MenuItem
        '
        Me.editSeparator5MenuItem.Index = 16
        Me.editSeparator5MenuItem.OwnerDraw = True
        Me.editSeparator5MenuItem.Text = "-"
        '
        'editInsertFileAsTextMenuItem
        '
        Me.editInsertFileAsTextMenuItem.Index = 17
        Me.editInsertFileAsTextMenuItem.OwnerDraw = True
        Me.editInsertFileAsTextMenuItem.Text = "Insert File as Text..."
        '
        'editInsertCodeSnippetMenuItem
        '
        Me.editInsertCodeSnippetMenuItem.Index = 18
        Me.editInsertCodeSnippetMenuItem.OwnerDraw = True
        Me.editInsertCodeSnippetMenuItem.Text = "Insert Code Snippet"
        Me.editInsertCodeSnippetMenuItem.Visible = False
        '
        'outliningMenuItem
        '
        Me.outliningMenuItem.Index = 3
        Me.outliningMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.outliningHideSelectionMenuItem, Me.outliningToggleOutliningExpansionMenuItem, Me.outliningToggleAllOutliningMenuItem, Me.outliningStopOutliningMenuItem, Me.outliningStopHidingCurrentMenuItem, Me.outliningStartAutomaticOutliningMenuItem})
        Me.outliningMenuItem.OwnerDraw = True
        Me.outliningMenuItem.Text = "Outlining"
        '
        'outliningHideSelectionMenuItem
        '
        Me.outliningHideSelectionMenuItem.Index = 0
        Me.outliningHideSelectionMenuItem.OwnerDraw = True
        Me.outliningHideSelectionMenuItem.Text = "Hide Selection"
        '
        'outliningToggleOutliningExpansionMenuItem
        '
        Me.outliningToggleOutliningExpansionMenuItem.Index = 1
        Me.outliningToggleOutliningExpansionMenuItem.OwnerDraw = True
        Me.outliningToggleOutliningExpansionMenuItem.Text = "Toggle Outlining Expansion"
        '
        'outliningToggleAllOutliningMenuItem
        '
        Me.outliningToggleAllOutliningMenuItem.Index = 2
        Me.outliningToggleAllOutliningMenuItem.OwnerDraw = True
        Me.outliningToggleAllOutliningMenuItem.Text = "Toggle All Outlining"
        '
        'outliningStopOutliningMenuItem
        '
        Me.outliningStopOutliningMenuItem.Index = 3
        Me.outliningStopOutliningMenuItem.OwnerDraw = True
        Me.outliningStopOutliningMenuItem.Text = "Stop Outlining"
        '
        'outliningStopHidingCurrentMenuItem
        '
        Me.outliningStopHidingCurrentMenuItem.Index = 4
        Me.outliningStopHidingCurrentMenuItem.OwnerDraw = True
        Me.outliningStopHidingCurrentMenuItem.Text = "Stop Hiding Current"
        '
        'outliningStartAutomaticOutliningMenuItem
        '
        Me.outliningStartAutomaticOutliningMenuItem.Index = 5
        Me.outliningStartAutomaticOutliningMenuItem.OwnerDraw = True
        Me.outliningStartAutomaticOutliningMenuItem.Text = "Start Automatic Outlining"
        '
        'editor
        '
        Me.editor.AllowDrop = True
        Me.editor.BracketHighlightingVisible = True
        Me.editor.Dock = System.Windows.Forms.DockStyle.Fill
        document1.Filename = "Sample.txt"
        document1.LineModificationMarkingEnabled = True
        document1.Outlining.Mode = ActiproSoftware.SyntaxEditor.OutliningMode.Automatic
        Me.editor.Document = document1
        Me.editor.IntelliPrompt.DropShadowEnabled = True
        Me.editor.IntelliPrompt.SmartTag.ClearOnDocumentModification = True
        Me.editor.IntelliPrompt.SmartTag.MultipleSmartTagsEnabled = False
        Me.editor.LineNumberMarginVisible = True
        Me.editor.Location = New System.Drawing.Point(0, 25)
        Me.editor.Name = "editor"
        Me.editor.Size = New System.Drawing.Size(541, 303)
        Me.editor.TabIndex = 1
        '
        'mainMenu
        '
        Me.mainMenu.ImageList = Me.imageList
        Me.mainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.fileMenuItem, Me.editMenuItem, Me.searchMenu, Me.outliningMenuItem, Me.toolsMenuItem, Me.windowMenuItem, Me.helpMenuItem})
        '
        'imageList
        '
        Me.imageList.ImageStream = CType(resources.GetObject("imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList.Images.SetKeyName(0, "")
        Me.imageList.Images.SetKeyName(1, "")
        Me.imageList.Images.SetKeyName(2, "")
        Me.imageList.Images.SetKeyName(3, "")
        Me.imageList.Images.SetKeyName(4, "")
        Me.imageList.Images.SetKeyName(5, "")
        Me.imageList.Images.SetKeyName(6, "")
        Me.imageList.Images.SetKeyName(7, "")
        Me.imageList.Images.SetKeyName(8, "")
        Me.imageList.Images.SetKeyName(9, "")
        Me.imageList.Images.SetKeyName(10, "")
        Me.imageList.Images.SetKeyName(11, "")
        Me.imageList.Images.SetKeyName(12, "")
        Me.imageList.Images.SetKeyName(13, "")
        Me.imageList.Images.SetKeyName(14, "")
        Me.imageList.Images.SetKeyName(15, "")
        Me.imageList.Images.SetKeyName(16, "")
        Me.imageList.Images.SetKeyName(17, "")
        Me.imageList.Images.SetKeyName(18, "")
        Me.imageList.Images.SetKeyName(19, "")
        Me.imageList.Images.SetKeyName(20, "")
        Me.imageList.Images.SetKeyName(21, "")
        Me.imageList.Images.SetKeyName(22, "")
        Me.imageList.Images.SetKeyName(23, "")
        Me.imageList.Images.SetKeyName(24, "")
        Me.imageList.Images.SetKeyName(25, "")
        Me.imageList.Images.SetKeyName(26, "")
        Me.imageList.Images.SetKeyName(27, "")
        Me.imageList.Images.SetKeyName(28, "")
        Me.imageList.Images.SetKeyName(29, "")
        Me.imageList.Images.SetKeyName(30, "")
        '
        'searchMenu
        '
        Me.searchMenu.Index = 2
        Me.searchMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.searchFindMenuItem, Me.searchBar1MenuItem, Me.searchIncrementalSearchMenuItem, Me.searchReverseIncrementalSearchMenuItem, Me.searchBar2MenuItem, Me.searchGoToLineMenuItem})
        Me.searchMenu.OwnerDraw = True
        Me.searchMenu.Text = "&Search"
        '
        'searchFindMenuItem
        '
        Me.searchFindMenuItem.ImageIndex = 11
        Me.searchFindMenuItem.Index = 0
        Me.searchFindMenuItem.OwnerDraw = True
        Me.searchFindMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.searchFindMenuItem.Text = "&Find/Replace..."
        '
        'searchBar1MenuItem
        '
        Me.searchBar1MenuItem.Index = 1
        Me.searchBar1MenuItem.OwnerDraw = True
        Me.searchBar1MenuItem.Text = "-"
        Me.searchBar1MenuItem.Visible = False
        '
        'searchIncrementalSearchMenuItem
        '
        Me.searchIncrementalSearchMenuItem.Index = 2
        Me.searchIncrementalSearchMenuItem.OwnerDraw = True
        Me.searchIncrementalSearchMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlI
        Me.searchIncrementalSearchMenuItem.Text = "&Incremental Search"
        Me.searchIncrementalSearchMenuItem.Visible = False
        '
        'searchReverseIncrementalSearchMenuItem
        '
        Me.searchReverseIncrementalSearchMenuItem.Index = 3
        Me.searchReverseIncrementalSearchMenuItem.OwnerDraw = True
        Me.searchReverseIncrementalSearchMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftI
        Me.searchReverseIncrementalSearchMenuItem.Text = "&Reverse Incremental Search"
        Me.searchReverseIncrementalSearchMenuItem.Visible = False
        '
        'searchBar2MenuItem
        '
        Me.searchBar2MenuItem.Index = 4
        Me.searchBar2MenuItem.OwnerDraw = True
        Me.searchBar2MenuItem.Text = "-"
        '
        'searchGoToLineMenuItem
        '
        Me.searchGoToLineMenuItem.Index = 5
        Me.searchGoToLineMenuItem.OwnerDraw = True
        Me.searchGoToLineMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlG
        Me.searchGoToLineMenuItem.Text = "&Go To Line..."
        '
        'toolsMenuItem
        '
        Me.toolsMenuItem.Index = 4
        Me.toolsMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miCompile, Me.toolsDebugUsingVSMenuItem, Me.toolsHighlightingStyleEditorMenuItem, Me.toolsBarMenuItem, Me.toolsSpellCheckMenuItem, Me.toolsMacrosMenuItem, Me.toolsBar2MenuItem, Me.toolsTextStatisticsMenuItem})
        Me.toolsMenuItem.OwnerDraw = True
        Me.toolsMenuItem.Text = "&Tools"
        '
        'miCompile
        '
        Me.miCompile.Index = 0
        Me.miCompile.OwnerDraw = True
        Me.miCompile.Shortcut = System.Windows.Forms.Shortcut.F7
        Me.miCompile.Text = "&Compile"
        '
        'toolsDebugUsingVSMenuItem
        '
        Me.toolsDebugUsingVSMenuItem.Index = 1
        Me.toolsDebugUsingVSMenuItem.OwnerDraw = True
        Me.toolsDebugUsingVSMenuItem.Text = "&Debug using Visual Studio"
        '
        'toolsHighlightingStyleEditorMenuItem
        '
        Me.toolsHighlightingStyleEditorMenuItem.Index = 2
        Me.toolsHighlightingStyleEditorMenuItem.OwnerDraw = True
        Me.toolsHighlightingStyleEditorMenuItem.Text = "&Highlighting Style Editor..."
        '
        'toolsBarMenuItem
        '
        Me.toolsBarMenuItem.Index = 3
        Me.toolsBarMenuItem.OwnerDraw = True
        Me.toolsBarMenuItem.Text = "-"
        Me.toolsBarMenuItem.Visible = False
        '
        'toolsSpellCheckMenuItem
        '
        Me.toolsSpellCheckMenuItem.ImageIndex = 12
        Me.toolsSpellCheckMenuItem.Index = 4
        Me.toolsSpellCheckMenuItem.OwnerDraw = True
        Me.toolsSpellCheckMenuItem.Text = "&Spell Check"
        Me.toolsSpellCheckMenuItem.Visible = False
        '
        'toolsMacrosMenuItem
        '
        Me.toolsMacrosMenuItem.Index = 5
        Me.toolsMacrosMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.toolsMacrosRunMenuItem, Me.toolsMacrosRecordMenuItem, Me.toolsMacrosPauseMenuItem, Me.toolsMacrosCancelMenuItem})
        Me.toolsMacrosMenuItem.OwnerDraw = True
        Me.toolsMacrosMenuItem.Text = "&Macros"
        Me.toolsMacrosMenuItem.Visible = False
        '
        'toolsMacrosRunMenuItem
        '
        Me.toolsMacrosRunMenuItem.Enabled = False
        Me.toolsMacrosRunMenuItem.ImageIndex = 22
        Me.toolsMacrosRunMenuItem.Index = 0
        Me.toolsMacrosRunMenuItem.OwnerDraw = True
        Me.toolsMacrosRunMenuItem.Text = "Run &Macro"
        '
        'toolsMacrosRecordMenuItem
        '
        Me.toolsMacrosRecordMenuItem.ImageIndex = 23
        Me.toolsMacrosRecordMenuItem.Index = 1
        Me.toolsMacrosRecordMenuItem.OwnerDraw = True
        Me.toolsMacrosRecordMenuItem.Text = "&Record Macro"
        '
        'toolsMacrosPauseMenuItem
        '
        Me.toolsMacrosPauseMenuItem.Enabled = False
        Me.toolsMacrosPauseMenuItem.ImageIndex = 25
        Me.toolsMacrosPauseMenuItem.Index = 2
        Me.toolsMacrosPauseMenuItem.OwnerDraw = True
        Me.toolsMacrosPauseMenuItem.Text = "&Pause Recording"
        '
        'toolsMacrosCancelMenuItem
        '
        Me.toolsMacrosCancelMenuItem.Enabled = False
        Me.toolsMacrosCancelMenuItem.ImageIndex = 26
        Me.toolsMacrosCancelMenuItem.Index = 3
        Me.toolsMacrosCancelMenuItem.OwnerDraw = True
        Me.toolsMacrosCancelMenuItem.Text = "&Cancel Recording"
        '
        'toolsBar2MenuItem
        '
        Me.toolsBar2MenuItem.Index = 6
        Me.toolsBar2MenuItem.OwnerDraw = True
        Me.toolsBar2MenuItem.Text = "-"
        '
        'toolsTextStatisticsMenuItem
        '
        Me.toolsTextStatisticsMenuItem.Index = 7
        Me.toolsTextStatisticsMenuItem.OwnerDraw = True
        Me.toolsTextStatisticsMenuItem.Text = "&Text Statistics..."
        '
        'windowMenuItem
        '
        Me.windowMenuItem.Index = 5
        Me.windowMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.windowSplitHorizontallyMenuItem, Me.windowSplitVerticallyMenuItem, Me.windowSplitFourWayMenuItem, Me.windowNoSplitsMenuItem})
        Me.windowMenuItem.OwnerDraw = True
        Me.windowMenuItem.Text = "&Window"
        '
        'windowSplitHorizontallyMenuItem
        '
        Me.windowSplitHorizontallyMenuItem.Index = 0
        Me.windowSplitHorizontallyMenuItem.OwnerDraw = True
        Me.windowSplitHorizontallyMenuItem.RadioCheck = True
        Me.windowSplitHorizontallyMenuItem.Text = "Split &Horizontally"
        '
        'windowSplitVerticallyMenuItem
        '
        Me.windowSplitVerticallyMenuItem.Index = 1
        Me.windowSplitVerticallyMenuItem.OwnerDraw = True
        Me.windowSplitVerticallyMenuItem.RadioCheck = True
        Me.windowSplitVerticallyMenuItem.Text = "Split &Vertically"
        '
        'windowSplitFourWayMenuItem
        '
        Me.windowSplitFourWayMenuItem.Index = 2
        Me.windowSplitFourWayMenuItem.OwnerDraw = True
        Me.windowSplitFourWayMenuItem.RadioCheck = True
        Me.windowSplitFourWayMenuItem.Text = "Split &Four-Way"
        '
        'windowNoSplitsMenuItem
        '
        Me.windowNoSplitsMenuItem.Checked = True
        Me.windowNoSplitsMenuItem.Index = 3
        Me.windowNoSplitsMenuItem.OwnerDraw = True
        Me.windowNoSplitsMenuItem.RadioCheck = True
        Me.windowNoSplitsMenuItem.Text = "&No Splits"
        '
        'helpMenuItem
        '
        Me.helpMenuItem.Index = 6
        Me.helpMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miHelpDevelopers, Me.miObjectModel})
        Me.helpMenuItem.OwnerDraw = True
        Me.helpMenuItem.Text = "&Help"
        '
        'miHelpDevelopers
        '
        Me.miHelpDevelopers.Index = 0
        Me.miHelpDevelopers.OwnerDraw = True
        Me.miHelpDevelopers.Text = "&Developer's Guide"
        '
        'miObjectModel
        '
        Me.miObjectModel.Index = 1
        Me.miObjectModel.OwnerDraw = True
        Me.miObjectModel.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.miObjectModel.Text = "&ElroVel Object Model"
        '
        'controlContainerPanel
        '
        Me.controlContainerPanel.Controls.Add(Me.editor)
        Me.controlContainerPanel.Controls.Add(Me.horizontalSplitter)
        Me.controlContainerPanel.Controls.Add(Me.bottomTabControl)
        Me.controlContainerPanel.Controls.Add(Me.typeMemberDropDownList)
        Me.controlContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.controlContainerPanel.Location = New System.Drawing.Point(0, 28)
        Me.controlContainerPanel.Name = "controlContainerPanel"
        Me.controlContainerPanel.Size = New System.Drawing.Size(541, 469)
        Me.controlContainerPanel.TabIndex = 8
        '
        'horizontalSplitter
        '
        Me.horizontalSplitter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.horizontalSplitter.Location = New System.Drawing.Point(0, 328)
        Me.horizontalSplitter.Name = "horizontalSplitter"
        Me.horizontalSplitter.Size = New System.Drawing.Size(541, 5)
        Me.horizontalSplitter.TabIndex = 10
        Me.horizontalSplitter.TabStop = False
        '
        'bottomTabControl
        '
        Me.bottomTabControl.Controls.Add(Me.eventsTabPage)
        Me.bottomTabControl.Controls.Add(Me.errorsTabPage)
        Me.bottomTabControl.Controls.Add(Me.tpReferences)
        Me.bottomTabControl.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bottomTabControl.Location = New System.Drawing.Point(0, 333)
        Me.bottomTabControl.Name = "bottomTabControl"
        Me.bottomTabControl.SelectedIndex = 0
        Me.bottomTabControl.Size = New System.Drawing.Size(541, 136)
        Me.bottomTabControl.TabIndex = 9
        '
        'eventsTabPage
        '
        Me.eventsTabPage.Controls.Add(Me.consoleTextBox)
        Me.eventsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.eventsTabPage.Name = "eventsTabPage"
        Me.eventsTabPage.Size = New System.Drawing.Size(533, 110)
        Me.eventsTabPage.TabIndex = 0
        Me.eventsTabPage.Text = "Events"
        Me.eventsTabPage.UseVisualStyleBackColor = True
        '
        'consoleTextBox
        '
        Me.consoleTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.consoleTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.consoleTextBox.Font = New System.Drawing.Font("Courier New", 8.0!)
        Me.consoleTextBox.Location = New System.Drawing.Point(0, 0)
        Me.consoleTextBox.Multiline = True
        Me.consoleTextBox.Name = "consoleTextBox"
        Me.consoleTextBox.ReadOnly = True
        Me.consoleTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.consoleTextBox.Size = New System.Drawing.Size(533, 110)
        Me.consoleTextBox.TabIndex = 7
        Me.consoleTextBox.WordWrap = False
        '
        'errorsTabPage
        '
        Me.errorsTabPage.Controls.Add(Me.errorsListView)
        Me.errorsTabPage.Location = New System.Drawing.Point(4, 22)
        Me.errorsTabPage.Name = "errorsTabPage"
        Me.errorsTabPage.Size = New System.Drawing.Size(533, 110)
        Me.errorsTabPage.TabIndex = 1
        Me.errorsTabPage.Text = "Errors"
        Me.errorsTabPage.UseVisualStyleBackColor = True
        '
        'errorsListView
        '
        Me.errorsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lineColumnHeader, Me.columnColumnHeader, Me.messageColumnHeader})
        Me.errorsListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.errorsListView.FullRowSelect = True
        Me.errorsListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.errorsListView.Location = New System.Drawing.Point(0, 0)
        Me.errorsListView.MultiSelect = False
        Me.errorsListView.Name = "errorsListView"
        Me.errorsListView.Size = New System.Drawing.Size(533, 110)
        Me.errorsListView.TabIndex = 0
        Me.errorsListView.UseCompatibleStateImageBehavior = False
        Me.errorsListView.View = System.Windows.Forms.View.Details
        '
        'lineColumnHeader
        '
        Me.lineColumnHeader.Text = "Line"
        Me.lineColumnHeader.Width = 40
        '
        'columnColumnHeader
        '
        Me.columnColumnHeader.Text = "Col"
        Me.columnColumnHeader.Width = 40
        '
        'messageColumnHeader
        '
        Me.messageColumnHeader.Text = "Message"
        Me.messageColumnHeader.Width = 430
        '
        'tpReferences
        '
        Me.tpReferences.Controls.Add(Me.lstViewReferences)
        Me.tpReferences.Location = New System.Drawing.Point(4, 22)
        Me.tpReferences.Name = "tpReferences"
        Me.tpReferences.Size = New System.Drawing.Size(533, 110)
        Me.tpReferences.TabIndex = 2
        Me.tpReferences.Text = "References"
        Me.tpReferences.UseVisualStyleBackColor = True
        '
        'lstViewReferences
        '
        Me.lstViewReferences.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstViewReferences.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader0, Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.lstViewReferences.Location = New System.Drawing.Point(0, 0)
        Me.lstViewReferences.Name = "lstViewReferences"
        Me.MenuBar1.SetSandBarMenu(Me.lstViewReferences, Me.CtxMnuReference)
        Me.lstViewReferences.ShowItemToolTips = True
        Me.lstViewReferences.Size = New System.Drawing.Size(534, 110)
        Me.lstViewReferences.TabIndex = 0
        Me.lstViewReferences.UseCompatibleStateImageBehavior = False
        Me.lstViewReferences.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader0
        '
        Me.ColumnHeader0.Text = "Reference Name"
        Me.ColumnHeader0.Width = 175
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Version"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Embedded"
        Me.ColumnHeader2.Width = 68
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Auto-Update"
        Me.ColumnHeader3.Width = 76
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Date"
        Me.ColumnHeader4.Width = 84
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Full Path"
        Me.ColumnHeader5.Width = 218
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Comments"
        Me.ColumnHeader6.Width = 200
        '
        'typeMemberDropDownList
        '
        Me.typeMemberDropDownList.Dock = System.Windows.Forms.DockStyle.Top
        Me.typeMemberDropDownList.Location = New System.Drawing.Point(0, 0)
        Me.typeMemberDropDownList.Name = "typeMemberDropDownList"
        Me.typeMemberDropDownList.Size = New System.Drawing.Size(541, 25)
        Me.typeMemberDropDownList.TabIndex = 11
        Me.typeMemberDropDownList.Tag = ""
        '
        'rightTabControl
        '
        Me.rightTabControl.Controls.Add(Me.tpEvents)
        Me.rightTabControl.Controls.Add(Me.documentOutlineTabPage)
        Me.rightTabControl.Controls.Add(Me.propertiesTabPage)
        Me.rightTabControl.Dock = System.Windows.Forms.DockStyle.Right
        Me.rightTabControl.Location = New System.Drawing.Point(546, 28)
        Me.rightTabControl.Multiline = True
        Me.rightTabControl.Name = "rightTabControl"
        Me.rightTabControl.SelectedIndex = 0
        Me.rightTabControl.Size = New System.Drawing.Size(254, 469)
        Me.rightTabControl.TabIndex = 8
        '
        'tpEvents
        '
        Me.tpEvents.Controls.Add(Me.TreeView1)
        Me.tpEvents.Location = New System.Drawing.Point(4, 22)
        Me.tpEvents.Name = "tpEvents"
        Me.tpEvents.Size = New System.Drawing.Size(246, 443)
        Me.tpEvents.TabIndex = 2
        Me.tpEvents.Text = "Events"
        Me.tpEvents.UseVisualStyleBackColor = True
        '
        'TreeView1
        '
        Me.TreeView1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TreeView1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList2
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(246, 443)
        Me.TreeView1.TabIndex = 0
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
        Me.ImageList2.Images.SetKeyName(25, "")
        Me.ImageList2.Images.SetKeyName(26, "table.png")
        Me.ImageList2.Images.SetKeyName(27, "")
        '
        'documentOutlineTabPage
        '
        Me.documentOutlineTabPage.Controls.Add(Me.documentOutlineEnabledCheckBox)
        Me.documentOutlineTabPage.Controls.Add(Me.documentOutlineTreeView)
        Me.documentOutlineTabPage.Location = New System.Drawing.Point(4, 22)
        Me.documentOutlineTabPage.Name = "documentOutlineTabPage"
        Me.documentOutlineTabPage.Size = New System.Drawing.Size(246, 443)
        Me.documentOutlineTabPage.TabIndex = 1
        Me.documentOutlineTabPage.Text = "Document Outline"
        Me.documentOutlineTabPage.UseVisualStyleBackColor = True
        '
        'documentOutlineEnabledCheckBox
        '
        Me.documentOutlineEnabledCheckBox.Checked = True
        Me.documentOutlineEnabledCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.documentOutlineEnabledCheckBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.documentOutlineEnabledCheckBox.Location = New System.Drawing.Point(6, 6)
        Me.documentOutlineEnabledCheckBox.Name = "documentOutlineEnabledCheckBox"
        Me.documentOutlineEnabledCheckBox.Size = New System.Drawing.Size(101, 17)
        Me.documentOutlineEnabledCheckBox.TabIndex = 1
        Me.documentOutlineEnabledCheckBox.Text = "Outline Enabled"
        '
        'documentOutlineTreeView
        '
        Me.documentOutlineTreeView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.documentOutlineTreeView.HideSelection = False
        Me.documentOutlineTreeView.Location = New System.Drawing.Point(3, 29)
        Me.documentOutlineTreeView.Name = "documentOutlineTreeView"
        Me.documentOutlineTreeView.Size = New System.Drawing.Size(240, 411)
        Me.documentOutlineTreeView.TabIndex = 0
        '
        'propertiesTabPage
        '
        Me.propertiesTabPage.Controls.Add(Me.rendererPropertiesRadioButton)
        Me.propertiesTabPage.Controls.Add(Me.syntaxEditorPropertiesRadioButton)
        Me.propertiesTabPage.Controls.Add(Me.propertyGrid)
        Me.propertiesTabPage.Location = New System.Drawing.Point(4, 22)
        Me.propertiesTabPage.Name = "propertiesTabPage"
        Me.propertiesTabPage.Size = New System.Drawing.Size(246, 406)
        Me.propertiesTabPage.TabIndex = 0
        Me.propertiesTabPage.Text = "Properties"
        Me.propertiesTabPage.UseVisualStyleBackColor = True
        '
        'rendererPropertiesRadioButton
        '
        Me.rendererPropertiesRadioButton.Location = New System.Drawing.Point(96, 6)
        Me.rendererPropertiesRadioButton.Name = "rendererPropertiesRadioButton"
        Me.rendererPropertiesRadioButton.Size = New System.Drawing.Size(69, 17)
        Me.rendererPropertiesRadioButton.TabIndex = 1
        Me.rendererPropertiesRadioButton.Text = "Renderer"
        '
        'syntaxEditorPropertiesRadioButton
        '
        Me.syntaxEditorPropertiesRadioButton.Checked = True
        Me.syntaxEditorPropertiesRadioButton.Location = New System.Drawing.Point(6, 6)
        Me.syntaxEditorPropertiesRadioButton.Name = "syntaxEditorPropertiesRadioButton"
        Me.syntaxEditorPropertiesRadioButton.Size = New System.Drawing.Size(94, 17)
        Me.syntaxEditorPropertiesRadioButton.TabIndex = 0
        Me.syntaxEditorPropertiesRadioButton.TabStop = True
        Me.syntaxEditorPropertiesRadioButton.Text = "SyntaxEditor"
        '
        'propertyGrid
        '
        Me.propertyGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.propertyGrid.HelpVisible = False
        Me.propertyGrid.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.propertyGrid.Location = New System.Drawing.Point(3, 29)
        Me.propertyGrid.Name = "propertyGrid"
        Me.propertyGrid.Size = New System.Drawing.Size(240, 374)
        Me.propertyGrid.TabIndex = 2
        Me.propertyGrid.ToolbarVisible = False
        '
        'uiToolBarDockAreaPanel
        '
        Me.uiToolBarDockAreaPanel.Controls.Add(Me.controlContainerPanel)
        Me.uiToolBarDockAreaPanel.Controls.Add(Me.verticalSplitter)
        Me.uiToolBarDockAreaPanel.Controls.Add(Me.rightTabControl)
        Me.uiToolBarDockAreaPanel.Controls.Add(Me.toolBar)
        Me.uiToolBarDockAreaPanel.Controls.Add(Me.statusBar)
        Me.uiToolBarDockAreaPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.uiToolBarDockAreaPanel.Location = New System.Drawing.Point(0, 0)
        Me.uiToolBarDockAreaPanel.Name = "uiToolBarDockAreaPanel"
        Me.uiToolBarDockAreaPanel.Size = New System.Drawing.Size(800, 518)
        Me.uiToolBarDockAreaPanel.TabIndex = 13
        '
        'verticalSplitter
        '
        Me.verticalSplitter.Dock = System.Windows.Forms.DockStyle.Right
        Me.verticalSplitter.Location = New System.Drawing.Point(541, 28)
        Me.verticalSplitter.Name = "verticalSplitter"
        Me.verticalSplitter.Size = New System.Drawing.Size(5, 469)
        Me.verticalSplitter.TabIndex = 10
        Me.verticalSplitter.TabStop = False
        '
        'toolBar
        '
        Me.toolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.toolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.filePrintButton, Me.filePrintPreviewButton, Me.separator2, Me.editCutButton, Me.editCopyButton, Me.editPasteButton, Me.editDeleteButton, Me.separator3, Me.editUndoButton, Me.editRedoButton, Me.separator4, Me.searchFindReplaceButton, Me.toolsSpellCheckButton, Me.separator5, Me.editOutdentButton, Me.editIndentButton, Me.separator6, Me.editCommentSelectionButton, Me.editUncommentSelectionButton, Me.separator7, Me.editToggleBookmarkButton, Me.editPreviousBookmarkButton, Me.editNextBookmarkButton, Me.editClearBookmarksButton, Me.separator8, Me.toolsMacrosRunButton, Me.toolsMacrosRecordButton, Me.toolsMacrosPauseButton, Me.toolsMacrosCancelButton, Me.separator9, Me.editListMembersButton, Me.editParameterInfoButton, Me.editQuickInfoButton, Me.editCompleteWordButton})
        Me.toolBar.DropDownArrows = True
        Me.toolBar.ImageList = Me.imageList
        Me.toolBar.Location = New System.Drawing.Point(0, 0)
        Me.toolBar.Name = "toolBar"
        Me.toolBar.ShowToolTips = True
        Me.toolBar.Size = New System.Drawing.Size(800, 28)
        Me.toolBar.TabIndex = 9
        '
        'filePrintButton
        '
        Me.filePrintButton.ImageIndex = 3
        Me.filePrintButton.Name = "filePrintButton"
        Me.filePrintButton.Tag = "FilePrint"
        Me.filePrintButton.ToolTipText = "Print"
        '
        'filePrintPreviewButton
        '
        Me.filePrintPreviewButton.ImageIndex = 4
        Me.filePrintPreviewButton.Name = "filePrintPreviewButton"
        Me.filePrintPreviewButton.Tag = "FilePrintPreview"
        Me.filePrintPreviewButton.ToolTipText = "Print Preview"
        '
        'separator2
        '
        Me.separator2.Name = "separator2"
        Me.separator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editCutButton
        '
        Me.editCutButton.ImageIndex = 5
        Me.editCutButton.Name = "editCutButton"
        Me.editCutButton.Tag = "EditCut"
        Me.editCutButton.ToolTipText = "Cut"
        '
        'editCopyButton
        '
        Me.editCopyButton.ImageIndex = 6
        Me.editCopyButton.Name = "editCopyButton"
        Me.editCopyButton.Tag = "EditCopy"
        Me.editCopyButton.ToolTipText = "Copy"
        '
        'editPasteButton
        '
        Me.editPasteButton.ImageIndex = 7
        Me.editPasteButton.Name = "editPasteButton"
        Me.editPasteButton.Tag = "EditPaste"
        Me.editPasteButton.ToolTipText = "Paste"
        '
        'editDeleteButton
        '
        Me.editDeleteButton.ImageIndex = 8
        Me.editDeleteButton.Name = "editDeleteButton"
        Me.editDeleteButton.Tag = "EditDelete"
        Me.editDeleteButton.ToolTipText = "Delete"
        '
        'separator3
        '
        Me.separator3.Name = "separator3"
        Me.separator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editUndoButton
        '
        Me.editUndoButton.DropDownMenu = Me.undoNames
        Me.editUndoButton.Enabled = False
        Me.editUndoButton.ImageIndex = 9
        Me.editUndoButton.Name = "editUndoButton"
        Me.editUndoButton.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.editUndoButton.Tag = "EditUndo"
        Me.editUndoButton.ToolTipText = "Undo"
        '
        'editRedoButton
        '
        Me.editRedoButton.DropDownMenu = Me.redoNames
        Me.editRedoButton.Enabled = False
        Me.editRedoButton.ImageIndex = 10
        Me.editRedoButton.Name = "editRedoButton"
        Me.editRedoButton.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.editRedoButton.Tag = "EditRedo"
        Me.editRedoButton.ToolTipText = "Redo"
        '
        'separator4
        '
        Me.separator4.Name = "separator4"
        Me.separator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'searchFindReplaceButton
        '
        Me.searchFindReplaceButton.ImageIndex = 11
        Me.searchFindReplaceButton.Name = "searchFindReplaceButton"
        Me.searchFindReplaceButton.Tag = "SearchFindReplace"
        Me.searchFindReplaceButton.ToolTipText = "Find/Replace"
        '
        'toolsSpellCheckButton
        '
        Me.toolsSpellCheckButton.ImageIndex = 12
        Me.toolsSpellCheckButton.Name = "toolsSpellCheckButton"
        Me.toolsSpellCheckButton.Tag = "ToolsSpellCheck"
        Me.toolsSpellCheckButton.ToolTipText = "Spell Check"
        Me.toolsSpellCheckButton.Visible = False
        '
        'separator5
        '
        Me.separator5.Name = "separator5"
        Me.separator5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editOutdentButton
        '
        Me.editOutdentButton.ImageIndex = 13
        Me.editOutdentButton.Name = "editOutdentButton"
        Me.editOutdentButton.Tag = "EditOutdent"
        Me.editOutdentButton.ToolTipText = "Outdent"
        '
        'editIndentButton
        '
        Me.editIndentButton.ImageIndex = 14
        Me.editIndentButton.Name = "editIndentButton"
        Me.editIndentButton.Tag = "EditIndent"
        Me.editIndentButton.ToolTipText = "Indent"
        '
        'separator6
        '
        Me.separator6.Name = "separator6"
        Me.separator6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editCommentSelectionButton
        '
        Me.editCommentSelectionButton.ImageIndex = 15
        Me.editCommentSelectionButton.Name = "editCommentSelectionButton"
        Me.editCommentSelectionButton.Tag = "EditCommentSelection"
        Me.editCommentSelectionButton.ToolTipText = "Comment Selection"
        '
        'editUncommentSelectionButton
        '
        Me.editUncommentSelectionButton.ImageIndex = 16
        Me.editUncommentSelectionButton.Name = "editUncommentSelectionButton"
        Me.editUncommentSelectionButton.Tag = "EditUncommentSelection"
        Me.editUncommentSelectionButton.ToolTipText = "Uncomment Selection"
        '
        'separator7
        '
        Me.separator7.Name = "separator7"
        Me.separator7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editToggleBookmarkButton
        '
        Me.editToggleBookmarkButton.ImageIndex = 17
        Me.editToggleBookmarkButton.Name = "editToggleBookmarkButton"
        Me.editToggleBookmarkButton.Tag = "EditToggleBookmark"
        Me.editToggleBookmarkButton.ToolTipText = "Toggle Bookmark"
        Me.editToggleBookmarkButton.Visible = False
        '
        'editPreviousBookmarkButton
        '
        Me.editPreviousBookmarkButton.ImageIndex = 19
        Me.editPreviousBookmarkButton.Name = "editPreviousBookmarkButton"
        Me.editPreviousBookmarkButton.Tag = "EditPreviousBookmark"
        Me.editPreviousBookmarkButton.ToolTipText = "Previous Bookmark"
        Me.editPreviousBookmarkButton.Visible = False
        '
        'editNextBookmarkButton
        '
        Me.editNextBookmarkButton.ImageIndex = 20
        Me.editNextBookmarkButton.Name = "editNextBookmarkButton"
        Me.editNextBookmarkButton.Tag = "EditNextBookmark"
        Me.editNextBookmarkButton.ToolTipText = "Next Bookmark"
        Me.editNextBookmarkButton.Visible = False
        '
        'editClearBookmarksButton
        '
        Me.editClearBookmarksButton.ImageIndex = 21
        Me.editClearBookmarksButton.Name = "editClearBookmarksButton"
        Me.editClearBookmarksButton.Tag = "EditClearBookmarks"
        Me.editClearBookmarksButton.ToolTipText = "Clear Bookmarks"
        Me.editClearBookmarksButton.Visible = False
        '
        'separator8
        '
        Me.separator8.Name = "separator8"
        Me.separator8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.separator8.Visible = False
        '
        'toolsMacrosRunButton
        '
        Me.toolsMacrosRunButton.Enabled = False
        Me.toolsMacrosRunButton.ImageIndex = 22
        Me.toolsMacrosRunButton.Name = "toolsMacrosRunButton"
        Me.toolsMacrosRunButton.Tag = "ToolsMacrosRun"
        Me.toolsMacrosRunButton.ToolTipText = "Run Recorded Macro"
        Me.toolsMacrosRunButton.Visible = False
        '
        'toolsMacrosRecordButton
        '
        Me.toolsMacrosRecordButton.ImageIndex = 23
        Me.toolsMacrosRecordButton.Name = "toolsMacrosRecordButton"
        Me.toolsMacrosRecordButton.Tag = "ToolsMacrosRecord"
        Me.toolsMacrosRecordButton.ToolTipText = "Record Macro"
        Me.toolsMacrosRecordButton.Visible = False
        '
        'toolsMacrosPauseButton
        '
        Me.toolsMacrosPauseButton.Enabled = False
        Me.toolsMacrosPauseButton.ImageIndex = 25
        Me.toolsMacrosPauseButton.Name = "toolsMacrosPauseButton"
        Me.toolsMacrosPauseButton.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.toolsMacrosPauseButton.Tag = "ToolsMacrosPause"
        Me.toolsMacrosPauseButton.ToolTipText = "Pause Recording"
        Me.toolsMacrosPauseButton.Visible = False
        '
        'toolsMacrosCancelButton
        '
        Me.toolsMacrosCancelButton.Enabled = False
        Me.toolsMacrosCancelButton.ImageIndex = 26
        Me.toolsMacrosCancelButton.Name = "toolsMacrosCancelButton"
        Me.toolsMacrosCancelButton.Tag = "ToolsMacrosCancel"
        Me.toolsMacrosCancelButton.ToolTipText = "Cancel Recording"
        Me.toolsMacrosCancelButton.Visible = False
        '
        'separator9
        '
        Me.separator9.Name = "separator9"
        Me.separator9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.separator9.Visible = False
        '
        'editListMembersButton
        '
        Me.editListMembersButton.ImageIndex = 27
        Me.editListMembersButton.Name = "editListMembersButton"
        Me.editListMembersButton.Tag = "EditListMembers"
        Me.editListMembersButton.ToolTipText = "Display an Object Member List"
        '
        'editParameterInfoButton
        '
        Me.editParameterInfoButton.ImageIndex = 28
        Me.editParameterInfoButton.Name = "editParameterInfoButton"
        Me.editParameterInfoButton.Tag = "EditParameterInfo"
        Me.editParameterInfoButton.ToolTipText = "Display Parameter Info"
        '
        'editQuickInfoButton
        '
        Me.editQuickInfoButton.ImageIndex = 29
        Me.editQuickInfoButton.Name = "editQuickInfoButton"
        Me.editQuickInfoButton.Tag = "EditQuickInfo"
        Me.editQuickInfoButton.ToolTipText = "Display Quick Info"
        '
        'editCompleteWordButton
        '
        Me.editCompleteWordButton.ImageIndex = 30
        Me.editCompleteWordButton.Name = "editCompleteWordButton"
        Me.editCompleteWordButton.Tag = "EditCompleteWord"
        Me.editCompleteWordButton.ToolTipText = "Display Word Completion"
        '
        'SandBarManager1
        '
        Me.SandBarManager1.OwnerForm = Me
        '
        'leftSandBarDock
        '
        Me.leftSandBarDock.Dock = System.Windows.Forms.DockStyle.Left
        Me.leftSandBarDock.Guid = New System.Guid("788f85eb-3dc7-4cea-8e6e-28fea0994795")
        Me.leftSandBarDock.Location = New System.Drawing.Point(0, 0)
        Me.leftSandBarDock.Manager = Me.SandBarManager1
        Me.leftSandBarDock.Name = "leftSandBarDock"
        Me.leftSandBarDock.Size = New System.Drawing.Size(0, 518)
        Me.leftSandBarDock.TabIndex = 14
        Me.leftSandBarDock.Visible = False
        '
        'rightSandBarDock
        '
        Me.rightSandBarDock.Dock = System.Windows.Forms.DockStyle.Right
        Me.rightSandBarDock.Guid = New System.Guid("eb8eb5b3-673a-4cea-86e8-1c93c5bd660e")
        Me.rightSandBarDock.Location = New System.Drawing.Point(800, 0)
        Me.rightSandBarDock.Manager = Me.SandBarManager1
        Me.rightSandBarDock.Name = "rightSandBarDock"
        Me.rightSandBarDock.Size = New System.Drawing.Size(0, 518)
        Me.rightSandBarDock.TabIndex = 15
        Me.rightSandBarDock.Visible = False
        '
        'bottomSandBarDock
        '
        Me.bottomSandBarDock.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bottomSandBarDock.Guid = New System.Guid("78121328-2b85-477b-91c6-bed4f33a6cb3")
        Me.bottomSandBarDock.Location = New System.Drawing.Point(0, 518)
        Me.bottomSandBarDock.Manager = Me.SandBarManager1
        Me.bottomSandBarDock.Name = "bottomSandBarDock"
        Me.bottomSandBarDock.Size = New System.Drawing.Size(800, 0)
        Me.bottomSandBarDock.TabIndex = 16
        Me.bottomSandBarDock.Visible = False
        '
        'topSandBarDock
        '
        Me.topSandBarDock.Controls.Add(Me.MenuBar1)
        Me.topSandBarDock.Dock = System.Windows.Forms.DockStyle.Top
        Me.topSandBarDock.Guid = New System.Guid("3b629903-2459-493e-8a3a-87054460b2d7")
        Me.topSandBarDock.Location = New System.Drawing.Point(0, 0)
        Me.topSandBarDock.Manager = Me.SandBarManager1
        Me.topSandBarDock.Name = "topSandBarDock"
        Me.topSandBarDock.Size = New System.Drawing.Size(800, 0)
        Me.topSandBarDock.TabIndex = 17
        Me.topSandBarDock.Visible = False
        '
        'MenuBar1
        '
        Me.MenuBar1.Guid = New System.Guid("dd6aac62-a52a-4cb7-b1bd-bdb8022ec21f")
        Me.MenuBar1.ImageList = Me.ImageList1
        Me.MenuBar1.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.CtxMnuReference})
        Me.MenuBar1.Location = New System.Drawing.Point(2, 0)
        Me.MenuBar1.Name = "MenuBar1"
        Me.MenuBar1.OwnerForm = Me
        Me.MenuBar1.Size = New System.Drawing.Size(798, 23)
        Me.MenuBar1.TabIndex = 0
        Me.MenuBar1.Text = "MenuBar1"
        Me.MenuBar1.Visible = False
        '
        'CtxMnuReference
        '
        Me.CtxMnuReference.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MnuBtnAddReference, Me.MnuBtnDelReference})
        '
        'MnuBtnAddReference
        '
        Me.MnuBtnAddReference.ImageIndex = 8
        Me.MnuBtnAddReference.Text = "Add Reference"
        '
        'MnuBtnDelReference
        '
        Me.MnuBtnDelReference.ImageIndex = 9
        Me.MnuBtnDelReference.Text = "Delete Reference"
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
        '
        'StatusBar1
        '
        Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StatusBar1.Guid = New System.Guid("d8f52af0-33db-4681-9655-c89dcc9afde7")
        Me.StatusBar1.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.StatusBarItem1})
        Me.StatusBar1.Location = New System.Drawing.Point(0, 518)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.OwnerForm = Me
        Me.StatusBar1.Size = New System.Drawing.Size(800, 19)
        Me.StatusBar1.TabIndex = 18
        Me.StatusBar1.Text = "StatusBar1"
        Me.StatusBar1.Visible = False
        '
        'StatusBarItem1
        '
        Me.StatusBarItem1.Stretch = True
        '
        'ScriptEditorActipro
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(800, 537)
        Me.Controls.Add(Me.uiToolBarDockAreaPanel)
        Me.Controls.Add(Me.leftSandBarDock)
        Me.Controls.Add(Me.rightSandBarDock)
        Me.Controls.Add(Me.bottomSandBarDock)
        Me.Controls.Add(Me.topSandBarDock)
        Me.Controls.Add(Me.StatusBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mainMenu
        Me.Name = "ScriptEditorActipro"
        Me.Text = "Script Editor"
        CType(Me.positionPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.languagePanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.statePanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tokenPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.hierarchyLevelPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.messagePanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.controlContainerPanel.ResumeLayout(False)
        Me.bottomTabControl.ResumeLayout(False)
        Me.eventsTabPage.ResumeLayout(False)
        Me.eventsTabPage.PerformLayout()
        Me.errorsTabPage.ResumeLayout(False)
        Me.tpReferences.ResumeLayout(False)
        Me.rightTabControl.ResumeLayout(False)
        Me.tpEvents.ResumeLayout(False)
        Me.documentOutlineTabPage.ResumeLayout(False)
        Me.propertiesTabPage.ResumeLayout(False)
        Me.uiToolBarDockAreaPanel.ResumeLayout(False)
        Me.uiToolBarDockAreaPanel.PerformLayout()
        Me.topSandBarDock.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
