Imports System.Drawing
Imports System.Windows.Forms
Imports ActiproSoftware.WinUICore
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom
Imports TD.SandBar
Imports TD.StatusBar
Imports TD.ToolBar
Imports TD.Common

Imports TalroVel.MiForms
Imports TalroVel.MiForms.Designer
Imports TalroVel.MiForms.DataSource
Imports TalroVel.i18n
Imports TalroVel.MiForms.Storage

Imports TalroVel.MiForms.Scripting

Imports System.Reflection


Partial Public Class ScriptEditorActipro
    Inherits System.Windows.Forms.Form


    Private m_xform As MFForm                   ' Reference to form
    Private m_engine As ScriptEngine
    Private m_aryAssemblies() As System.Reflection.Assembly ' Referenced assemblies as .NET objects
    Private m_xScript As MFScript

    Private m_FindForm As FindReplaceForm

#Region " Windows Form Designer generated code "

    Friend WithEvents MnuItmAdvanced As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmAdvancedComment As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuItmUncomment As TD.SandBar.MenuButtonItem
    Private m_dlgAsmPicker As LorveVel.AssemblyPicker
#End Region

#Region " Starting VS "

    Public Event StartVisualStudio As ehStartVisualStudio

#End Region

    Private Const EncryptionKey As Integer = 5800141


    Private findReplaceForm As FindReplaceForm



    Private cSharpCodeSnippetFolder As CodeSnippetFolder
    Private vbCodeSnippetFolder As CodeSnippetFolder

    Private components As System.ComponentModel.IContainer
    Private positionPanel As System.Windows.Forms.StatusBarPanel
    Private statusBar As System.Windows.Forms.StatusBar
    Private messagePanel As System.Windows.Forms.StatusBarPanel
    Private openFileDialog As System.Windows.Forms.OpenFileDialog
    Private mainMenu As ActiproSoftware.WinUICore.OwnerDrawMainMenu
    Private fileMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private editSeparatorMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private saveFileDialog As System.Windows.Forms.SaveFileDialog
    Private languagePanel As System.Windows.Forms.StatusBarPanel
    Private statePanel As System.Windows.Forms.StatusBarPanel
    Private tokenPanel As System.Windows.Forms.StatusBarPanel
    Private searchMenu As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private searchBar1MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private hierarchyLevelPanel As System.Windows.Forms.StatusBarPanel
    Private searchBar2MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private consoleTextBox As System.Windows.Forms.TextBox
    Private propertyGrid As System.Windows.Forms.PropertyGrid
    Private controlContainerPanel As System.Windows.Forms.Panel
    Private editCutButton As System.Windows.Forms.ToolBarButton
    Private editCopyButton As System.Windows.Forms.ToolBarButton
    Private editPasteButton As System.Windows.Forms.ToolBarButton
    Private editDeleteButton As System.Windows.Forms.ToolBarButton
    Private separator2 As System.Windows.Forms.ToolBarButton
    Private editUndoButton As System.Windows.Forms.ToolBarButton
    Private editRedoButton As System.Windows.Forms.ToolBarButton
    Private separator3 As System.Windows.Forms.ToolBarButton
    Private editToggleBookmarkButton As System.Windows.Forms.ToolBarButton
    Private editNextBookmarkButton As System.Windows.Forms.ToolBarButton
    Private editPreviousBookmarkButton As System.Windows.Forms.ToolBarButton
    Private editClearBookmarksButton As System.Windows.Forms.ToolBarButton
    Private separator4 As System.Windows.Forms.ToolBarButton
    Private filePrintButton As System.Windows.Forms.ToolBarButton
    Private filePrintPreviewButton As System.Windows.Forms.ToolBarButton
    Private toolsMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private editSeparator3MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private helpMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private separator5 As System.Windows.Forms.ToolBarButton
    Private editIndentButton As System.Windows.Forms.ToolBarButton
    Private editOutdentButton As System.Windows.Forms.ToolBarButton
    Private separator6 As System.Windows.Forms.ToolBarButton
    Private editCommentSelectionButton As System.Windows.Forms.ToolBarButton
    Private editUncommentSelectionButton As System.Windows.Forms.ToolBarButton
    Private editSeparator4MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private editBookmarksMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private toolsBarMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private separator7 As System.Windows.Forms.ToolBarButton
    Private toolsMacrosRunButton As System.Windows.Forms.ToolBarButton
    Private toolsMacrosRecordButton As System.Windows.Forms.ToolBarButton
    Private toolsMacrosPauseButton As System.Windows.Forms.ToolBarButton
    Private toolsMacrosCancelButton As System.Windows.Forms.ToolBarButton
    Private toolsMacrosMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private toolsBar2MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private separator8 As System.Windows.Forms.ToolBarButton
    Private toolsSpellCheckButton As System.Windows.Forms.ToolBarButton
    Private searchFindReplaceButton As System.Windows.Forms.ToolBarButton
    Private editSeparator5MenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private rightTabControl As System.Windows.Forms.TabControl
    Private propertiesTabPage As System.Windows.Forms.TabPage
    Private documentOutlineTabPage As System.Windows.Forms.TabPage
    Private bottomTabControl As System.Windows.Forms.TabControl
    Private eventsTabPage As System.Windows.Forms.TabPage
    Private errorsTabPage As System.Windows.Forms.TabPage
    Private lineColumnHeader As System.Windows.Forms.ColumnHeader
    Private columnColumnHeader As System.Windows.Forms.ColumnHeader
    Private messageColumnHeader As System.Windows.Forms.ColumnHeader
    Private verticalSplitter As System.Windows.Forms.Splitter
    Private horizontalSplitter As System.Windows.Forms.Splitter
    Private editListMembersButton As System.Windows.Forms.ToolBarButton
    Private editCompleteWordButton As System.Windows.Forms.ToolBarButton
    Private separator9 As System.Windows.Forms.ToolBarButton
    Private editParameterInfoButton As System.Windows.Forms.ToolBarButton
    Private editQuickInfoButton As System.Windows.Forms.ToolBarButton
    Private editAdvancedMenuItem As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private menuItem8 As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private menuItem7 As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private menuItem9 As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private menuItem10 As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Private menuItem13 As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Friend WithEvents miCompile As ActiproSoftware.WinUICore.OwnerDrawMenuItem
    Friend WithEvents tpReferences As System.Windows.Forms.TabPage
    Friend WithEvents lstViewReferences As System.Windows.Forms.ListView
    Friend WithEvents tpEvents As System.Windows.Forms.TabPage
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents ColumnHeader0 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents CtxMnuReference As TD.SandBar.ContextMenuBarItem
    Friend WithEvents MnuBtnAddReference As TD.SandBar.MenuButtonItem
    Friend WithEvents MnuBtnDelReference As TD.SandBar.MenuButtonItem
    Friend WithEvents StatusBarItem1 As TD.SandBar.StatusBarItem
    Private uiToolBarDockAreaPanel As System.Windows.Forms.Panel
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader

#Region "Private Fields"

    Private initialAddTimer As System.Threading.Timer
    Private addEventHandler As AddEventDelegate

    Private compileHandler As CompileDelegate

    Private compileTimer As System.Threading.Timer

    Private syntaxCheckTimer As System.Threading.Timer

#End Region

End Class
