' Sets up and tears down a script editor form built on the SyntaxEditor control. The constructor
' builds the designer controls, links the window-state persister, prepares a snippet folder under
' the temp directory, starts the shared semantic parser service and loads the VB language, then
' sets the registry and program-folder paths. Dispose stops that parser service and releases the
' project resolver and designer components, so the two methods must stay paired.
Imports System.IO
Imports System.Threading
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Text
Imports ActiproSoftware.Text.Parsing
Imports ActiproSoftware.Text.Utility
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom
Imports ActiproSoftware.Shared

Partial Public Class ScriptEditorActipro
    Inherits Form

#Region " Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then

            ' Stopped only on the disposing path, matching the Start call made in the constructor.
            SemanticParserService.Stop()

            ' Code added for snippets
            dotNetProjectResolver.Dispose()
            dotNetProjectResolver.PruneCache()

            If Not (components Is Nothing) Then
                components.Dispose()
            End If

        End If
        ' Called whether or not disposing is true, so the base Form always runs its own cleanup.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    Private WithEvents SandBarManager1 As TD.SandBar.SandBarManager
    Private WithEvents leftSandBarDock As TD.SandBar.ToolBarContainer
    Private WithEvents rightSandBarDock As TD.SandBar.ToolBarContainer
    Private WithEvents bottomSandBarDock As TD.SandBar.ToolBarContainer
    Private WithEvents topSandBarDock As TD.SandBar.ToolBarContainer
    Private WithEvents MenuBar1 As TD.SandBar.MenuBar
    Private WithEvents StatusBar1 As TD.SandBar.StatusBar
#End Region

    Private m_pws As New PersistWindowState()

    Private m_fropt As New FindReplaceOptions()
    Private m_strAssemblyPath As String = ""
    Private m_strAppPath As String = ""

    Dim findReplaceOptions As New FindReplaceOptions()
    Private lastLanguageWasPlainText As Boolean = False
    Private lastLanguageUsedAutoCaseCorrection As Boolean = False

    ' Used to store the snippets on disk

    ' Create the project resolver used for resolving snippet references
    Dim dotNetProjectResolver As New DotNetProjectResolver()


    Public Property InitialSig() As ScriptSignature = Nothing

    Private bAutoUpdate As Boolean = True

    Private _bMobile As Boolean = False

    Private _NodeHash As Hashtable = New Hashtable
    Private _AssemblyNameHash As Hashtable = New Hashtable

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Linked after InitializeComponent, once the form's controls exist.
        m_pws.Parent = Me

        ' CreateDirectory does nothing when the folder already exists, so each new form reuses the
        ' same snippet folder.
        Dim snippetFolderPath As String = Path.Combine(Path.Combine(Path.GetTempPath(), "MFD"), "Snippets")
        Directory.CreateDirectory(snippetFolderPath)
        vbCodeSnippetFolder = New CodeSnippetFolder("VB", snippetFolderPath)

        SemanticParserService.Start()

        LoadLanguageDefinition(Language.VBAddon)

        propertyGrid.SelectedObject = editor
        documentOutlineTreeView.ImageList = SyntaxEditor.ReflectionImageList

        ' Window state is kept under a ScriptEditor subkey of the shared root registry key.
        m_pws.RegistryPath = RegMgr.m_strRootKey & "\ScriptEditor"

        ' The program's folder, where the runtime assemblies the script compiles against sit (also when another process hosts the designer).
        m_strAppPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(System.IO.Path.DirectorySeparatorChar)
    End Sub

End Class
