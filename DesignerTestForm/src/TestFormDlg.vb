' Hosts a MiForms component in a test window that opens one form definition file and lets the user
' page through it, run its data paths, toggle floating validation and view its script log. The
' caller sets FormToLoad, and optionally MFL, ScriptAssembly and ScriptClassNameSpace, before the
' window is shown. The constructor initializes the component, and the first activation or showing
' calls LoadForm. LoadForm reads and opens the file, fills the picklists, builds the data path
' menu and applies any MFL data. UpdateToolbar recomputes the page buttons whenever the active
' form, the current page or a page's visibility changes.
Imports TalroVel
Imports TalroVel.MiForms
Imports System.IO

Public Class TestFormDlg
    Inherits System.Windows.Forms.Form

    Private m_strResPath As String
    Private m_strLicPath As String
    Public FormToLoad As String

    Public Sub New()
        MyBase.New()

        ' The recognition resource folder is the machine-wide application data folder joined with
        ' the branded subfolder name, so it does not depend on the current user.
        m_strResPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        m_strResPath = Path.Combine(m_strResPath, Designer.Resources.Branding.Get("File_Path"))

        m_strLicPath = TalroVel.MiForms.License.DefaultLicensePath()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        MiFormsComponent1.RecognitionResourcePath = m_strResPath


        ' Both paths are assigned before Init is called, so initialization sees them.
        MiFormsComponent1.LicensePath = m_strLicPath

        ' The handler is attached before Init, so active-form changes raised from this point on
        ' refresh the page buttons.
        AddHandler MiFormsComponent1.ActiveFormChanged, AddressOf mfcActiveFormChanged
        ' A failed Init is only reported to the user. The window is still constructed, and callers
        ' can check the Init property.
        m_bInit = MiFormsComponent1.Init(True, True, Scope.EDITOR)
        If m_bInit = False Then
            MsgBox("Could not initialize component: " + MiFormsComponent1.InitError)
        End If
    End Sub

    Private Sub mfcActiveFormChanged()
        UpdateToolbar()
    End Sub

    ''' <summary>
    ''' This field is declared after the constructor, but VB runs field initializers before the
    ''' constructor body, so the value stored by Init in the constructor is the one that remains.
    ''' </summary>
    Private m_bInit As Boolean = False

    ''' <summary>
    ''' Holds at most one viewer. ScriptLogClosed resets it to Nothing, so the next menu activation
    ''' creates a fresh viewer.
    ''' </summary>
    Private _ScriptLogViewer As ScriptLogViewer = Nothing
    ''' <summary>
    ''' Path of an optional data file. LoadForm reads it and passes its text to LoadXFDF after the
    ''' form opens. An empty string skips that step.
    ''' </summary>
    Private _strMFL As String = ""
    Private _strScriptAssembly As String = ""
    Private _strScriptClassNameSpace As String = ""
    Private _bAttemptedLoad As Boolean = False

    Public ReadOnly Property Init() As Boolean
        Get
            Return m_bInit
        End Get
    End Property

    ''' <summary>
    ''' The log text is copied only when the viewer is created. While the viewer stays open, later
    ''' activations just show the existing window without refreshing its text.
    ''' </summary>
    Private Sub MBIViewScriptLog_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MBIViewScriptLog.Activate
        If _ScriptLogViewer Is Nothing Then
            _ScriptLogViewer = New ScriptLogViewer()
            _ScriptLogViewer.Form = MiFormsComponent1.ActiveForm
            _ScriptLogViewer.TextBox1.Text = MiFormsComponent1.ActiveForm.ScriptLog
            ' Placing the caret at the end of the text and scrolling to it shows the newest log
            ' entries first.
            _ScriptLogViewer.TextBox1.SelectionStart = _ScriptLogViewer.TextBox1.Text.Length
            _ScriptLogViewer.TextBox1.ScrollToCaret()
            AddHandler _ScriptLogViewer.FormClosed, AddressOf ScriptLogClosed
        End If
        _ScriptLogViewer.Show()

    End Sub

    Private Sub ScriptLogClosed()
        _ScriptLogViewer = Nothing
    End Sub

    Public Property MFL() As String
        Get
            Return _strMFL
        End Get
        Set(ByVal Value As String)
            _strMFL = Value
        End Set
    End Property

    Public Property ScriptAssembly() As String
        Get
            Return _strScriptAssembly
        End Get
        Set(ByVal Value As String)
            _strScriptAssembly = Value
        End Set
    End Property

    Public Property ScriptClassNameSpace() As String
        Get
            Return _strScriptClassNameSpace
        End Get
        Set(ByVal Value As String)
            _strScriptClassNameSpace = Value
        End Set
    End Property

    ''' <summary>
    ''' Sizes the window so that the component's area becomes the requested size times 72. The
    ''' current difference between the window and the component, which covers borders, menus and
    ''' toolbars, is added back. For example, with fWidth 8.5 the component width becomes 612, and
    ''' if the window is 40 wider than the component, the new window width is 652.
    ''' </summary>
    Public Sub SetCanvasSize(ByVal fWidth As Single, ByVal fHeight As Single)
        Dim iDelta As Integer
        Dim iDeltaX As Integer
        iDelta = Me.Size.Height - MiFormsComponent1.Size.Height
        iDeltaX = Me.Size.Width - MiFormsComponent1.Size.Width
        ' CInt rounds to the nearest whole number, and exact halves go to the even neighbor.
        Dim iWidth As Integer = CInt(fWidth * 72)
        Dim iHeight As Integer = CInt(fHeight * 72)
        Me.Size = New System.Drawing.Size(iWidth + iDeltaX, iHeight + iDelta)

    End Sub

    ''' <summary>
    ''' Refills every picklist on every page of the active form from the first data path attached to
    ''' that picklist. Only ODBC paths, and CSV paths with a non-empty file name, are imported.
    ''' Other paths are skipped.
    ''' </summary>
    Private Sub PopulatePicklists()
        For Each page As FormPage In Me.MiFormsComponent1.ActiveForm.Form.Pages
            For Each ctl As FormControl In page.Controls
                If TypeOf ctl Is Picklist Then
                    Dim plist As Picklist = DirectCast(ctl, Picklist)
                    If plist.DataPaths.Count > 0 Then
                        Dim dp As DataPath = DirectCast(plist.DataPaths(0), DataPath)
                        If TypeOf dp Is ODBCDataPath Then
                            Dim odbcDP As ODBCDataPath = DirectCast(dp, ODBCDataPath)
                            Dim odbcImporter As New DataPaths.ODBCImporter()
                            Dim listItems As ArrayList = odbcImporter.ImportFromODBC(Me.MiFormsComponent1.ActiveForm.Form, odbcDP)
                            ' A Nothing result leaves the current items unchanged. Otherwise the
                            ' items are cleared and replaced inside BeginUpdate/EndUpdate, and
                            ' each imported row is an ArrayList.
                            If Not listItems Is Nothing Then
                                plist.BeginUpdate()
                                plist.ClearItems()
                                For Each item As ArrayList In listItems
                                    plist.AddItem(item)
                                Next
                                plist.EndUpdate()
                            End If
                        Else
                          If TypeOf dp Is CSVDataPath Then
                            Dim CSVDP As CSVDataPath = DirectCast(dp, CSVDataPath)
                            If Not CSVDP.FileName = "" Then
                              Dim CSVImporter As New DataPaths.CSVImporter()
                              Dim listItems AS ArrayList = CSVImporter.ImportFromCSV(Me.MiFormsComponent1.ActiveForm.Form, CSVDP)
                              if not listItems Is Nothing Then
                                plist.BeginUpdate()
                                plist.ClearItems()
                                For Each item As ArrayList In listItems
                                  plist.AddItem(item)
                                Next
                                plist.EndUpdate()
                              End If
                            End If
                          End If
                        End If
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Reads the whole file as text and hands it to Form.Load before opening it. The text reader is
    ''' closed before the form is parsed.
    ''' </summary>
    Private Sub LoadForm(ByVal strFilename As String)
        Me.MiFormsComponent1.ScriptLogVerbose = True
        Me._bAttemptedLoad = True
        ' Read the mfd file
        Dim mfd As New TalroVel.MiForms.Form()
        Dim strMFD As String
        Dim sr As TextReader = File.OpenText(strFilename)
        strMFD = sr.ReadToEnd()
        sr.Close()
        mfd.Load(strMFD)
        ' The form is opened with the configured script assembly and namespace. An empty string is
        ' passed as the last argument.
        Dim Form As TalroVel.MiForms.LoadedForm = Me.MiFormsComponent1.OpenForm(mfd, False, Me._strScriptAssembly, Me._strScriptClassNameSpace, "")
        ' Setup continues only if the component lists the returned form among its open forms. Each
        ' page's visibility event is then hooked so that hiding or showing a page refreshes the
        ' navigation buttons.
        If Me.MiFormsComponent1.Forms.Contains(Form) = True Then
            If Not Form Is Nothing Then
                Me.MiFormsComponent1.ActiveForm = Form
                For Each page As FormPage In Form.Form.Pages
                    AddHandler page.VisibilityChanged, AddressOf PageVisibilityChange
                Next

                PopulatePicklists()
                AddDatapathMenuItems()
            End If
            ' MFL data is loaded only after picklists and menus are set up, and only when an MFL
            ' path was given.
            If Not Me._strMFL = "" Then
                Dim srMFL As TextReader = File.OpenText(Me._strMFL)
                Dim strMFL As String = srMFL.ReadToEnd()
                srMFL.Close()
                Me.MiFormsComponent1.LoadXFDF(strMFL, Form)
            End If
        End If
        UpdateToolbar()

    End Sub

    Private Sub PageVisibilityChange()
        Me.UpdateToolbar()

    End Sub

    ''' <summary>
    ''' Rebuilds the data path menu from scratch. Clearing it first keeps repeated calls, such as
    ''' one on every popup, from adding duplicate items.
    ''' </summary>
    Private Sub AddDatapathMenuItems()

        Me.MBIDatapaths.Items.Clear()
        If Me.MiFormsComponent1.ActiveForm Is Nothing Then Return
        ' With no data paths the menu is disabled and left empty.
        If Me.MiFormsComponent1.ActiveForm.Form.DataPaths.Count < 1 Then
            Me.MBIDatapaths.Enabled = False
            Return
        End If

        ' loop over the datapaths and add menuitems
        Dim dp As DataPath
        For Each dp In Me.MiFormsComponent1.ActiveForm.Form.DataPaths
            Dim mbi As New TD.SandBar.MenuButtonItem()
            mbi.Text = dp.Name
            ' Each menu item carries its data path in Tag, and RunDatapath reads it back from
            ' there.
            mbi.Tag = dp
            AddHandler mbi.Activate, AddressOf RunDatapath
            Me.MBIDatapaths.Items.Add(mbi)
        Next
        Return

    End Sub

    ''' <summary>
    ''' Enables Next only if some visible page follows the current one, and Prev only if some
    ''' visible page precedes it. Hidden pages are ignored when deciding this.
    ''' </summary>
    Private Sub UpdateToolbar()
        ' reset states
        Me.MBIInspector.Visible = False
        If Me.MiFormsComponent1.ActiveForm Is Nothing Then
            Me.TBINextPage.Enabled = False
            Me.TBIPrevPage.Enabled = False
            Return
        End If
        Me.TBINextPage.Enabled = False
        Dim i As Integer
        Dim page As FormPage
        ' CurrentPage acts as a one-based page number, as the i + 1 passed to GotoPage in
        ' ToolBar1_ButtonClick shows. So index CurrentPage is the page after the current one. With
        ' 5 pages and CurrentPage 3, this loop checks indexes 3 and 4.
        For i = Me.MiFormsComponent1.ActiveForm.CurrentPage To Me.MiFormsComponent1.ActiveForm.Form.Pages.Count - 1 Step 1
            page = DirectCast(Me.MiFormsComponent1.ActiveForm.Form.Pages(i), FormPage)
            If page.Hidden = False Then
                Me.TBINextPage.Enabled = True
            End If
        Next
        Me.TBIPrevPage.Enabled = False
        ' Index CurrentPage - 2 is the page before the current one. With CurrentPage 3 this checks
        ' indexes 1 and 0, and on the first page the loop does not run.
        For i = Me.MiFormsComponent1.ActiveForm.CurrentPage - 2 To 0 Step -1
            page = DirectCast(Me.MiFormsComponent1.ActiveForm.Form.Pages(i), FormPage)
            If page.Hidden = False Then
                Me.TBIPrevPage.Enabled = True
            End If
        Next
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As TD.SandBar.ToolBarItemEventArgs) Handles ToolBar1.ButtonClick
        Dim i As Integer
        Dim page As FormPage
        ' Next jumps to the first visible page after the current one, and Prev jumps to the
        ' nearest visible page before it. Each loop stops at the first match.
        If e.Item.Tag = "nextpage" Then

            For i = Me.MiFormsComponent1.ActiveForm.CurrentPage To Me.MiFormsComponent1.ActiveForm.Form.Pages.Count - 1 Step 1
                page = DirectCast(Me.MiFormsComponent1.ActiveForm.Form.Pages(i), FormPage)
                If page.Hidden = False Then
                    ' The zero-based index is converted back to the one-based page number that
                    ' GotoPage takes.
                    Me.MiFormsComponent1.GotoPage(Me.MiFormsComponent1.ActiveForm, i + 1)
                    Exit For
                End If
            Next
        ElseIf e.Item.Tag = "prevpage" Then

            For i = Me.MiFormsComponent1.ActiveForm.CurrentPage - 2 To 0 Step -1
                page = DirectCast(Me.MiFormsComponent1.ActiveForm.Form.Pages(i), FormPage)
                If page.Hidden = False Then
                    Me.MiFormsComponent1.GotoPage(Me.MiFormsComponent1.ActiveForm, i + 1)
                    Exit For
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' The component is cleaned up before the base close handling runs.
    ''' </summary>
    Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
        Me.MiFormsComponent1.Cleanup()
        MyBase.OnClosed(e)
    End Sub

    Private Sub MBIViewValErr_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MBIViewValErr.Activate
        ' toggle the "show validation errors"
        Me.MiFormsComponent1.ShowFloatingValidation = Not Me.MiFormsComponent1.ShowFloatingValidation
        ' The floating validation icon is reset to Nothing each time validation is toggled.
        Me.MiFormsComponent1.FloatingValidationWindowIcon = Nothing
    End Sub

    Private Sub MiFormsComponent1_AfterPageChange(ByVal sender As Object, ByVal e As TalroVel.MiForms.MiFormsComponent.AfterPageChangeEventArgs) Handles MiFormsComponent1.AfterPageChange
        Me.UpdateToolbar()
    End Sub

    Private Sub TestFormDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Designer.Resources.Branding.GetIcon("appicon.ico")
    End Sub


    ''' <summary>
    ''' The cancel result of SignalBeforeDataPathRun is checked before exporting. The after-run
    ''' signal is raised even when the export returns Nothing, and the user is then told the
    ''' outcome.
    ''' </summary>
    Private Sub RunDatapath(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dp As DataPath = DirectCast(DirectCast(sender, TD.SandBar.MenuButtonItem).Tag, DataPath)
        Dim module1 As New DataPaths.DataPathExportModule()
        Dim bCancel As Boolean = Me.MiFormsComponent1.SignalBeforeDataPathRun(Me.MiFormsComponent1.ActiveForm, dp)
        If bCancel = True Then
            MsgBox(Globals.rm.GetString("Datapath_Cancel"), MsgBoxStyle.Information)
            Return
        End If
        Dim result As ExportResult = module1.ExportDataPath(Me.MiFormsComponent1.ActiveForm, dp)
        Me.MiFormsComponent1.SignalAfterDataPathRun(Me.MiFormsComponent1.ActiveForm, dp, result)
        If Not result Is Nothing Then
            If result.Success Then
                MsgBox(Globals.rm.GetString("Datapath_Success"), MsgBoxStyle.Information)
            Else
                ' On failure, the export's own message is shown on a new line below the localized
                ' failure text.
                MsgBox(Globals.rm.GetString("Datapath_Failure") + Chr(13) & Chr(10) + result.ResultMessage, MsgBoxStyle.Exclamation)

            End If
        Else
            MsgBox(Globals.rm.GetString("Datapath_Failure"), MsgBoxStyle.Exclamation)

        End If
    End Sub

    ''' <summary>
    ''' Keeps the menu check mark in step with the component's current floating validation setting
    ''' each time the menu opens.
    ''' </summary>
    Private Sub mbiFile_BeforePopup(ByVal sender As System.Object, ByVal e As TD.SandBar.MenuPopupEventArgs) Handles mbiFile.BeforePopup
        If Me.MiFormsComponent1.ShowFloatingValidation = True Then
            Me.MBIViewValErr.Checked = True
        Else
            Me.MBIViewValErr.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Loading waits for the first activation, or the first showing where no window manager
    ''' activates the window. LoadForm sets _bAttemptedLoad before it does
    ''' anything else, so a load that throws is not retried on every later activation.
    ''' </summary>
    Private Sub TestFormDlg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated, MyBase.Shown
        If Me._bAttemptedLoad = False Then
            LoadForm(FormToLoad)
        End If
    End Sub

    ''' <summary>
    ''' Reruns the picklist imports for the active form, replacing the items shown now.
    ''' </summary>
    Private Sub MBIRepopulatePicklists_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MBIRepopulatePicklists.Activate
        PopulatePicklists()
    End Sub

    ''' <summary>
    ''' Rebuilding on every popup keeps the menu in step with the data paths the active form has at
    ''' that moment.
    ''' </summary>
    Private Sub MBIDatapaths_BeforePopup(ByVal sender As System.Object, ByVal e As TD.SandBar.MenuPopupEventArgs) Handles MBIDatapaths.BeforePopup
        AddDatapathMenuItems()

    End Sub


    ''' <summary>
    ''' Once no form remains active, the File menu and toolbar are disabled because their actions
    ''' all act on the active form.
    ''' </summary>
    Private Sub MiFormsComponent1_FormClose(ByVal sender As System.Object, ByVal e As TalroVel.MiForms.MiFormsComponent.FormCloseEventArgs) Handles MiFormsComponent1.FormClose
        If Me.MiFormsComponent1.ActiveForm Is Nothing Then
            Me.mbiFile.Enabled = False
            Me.ToolBar1.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Raises the data-paths-run signal for the active form without running any data path, so
    ''' script handlers for it can be tested.
    ''' </summary>
    Private Sub MBITriggerAfterDatapathsRun_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MBITriggerAfterDatapathsRun.Activate
        Me.MiFormsComponent1.SignalDataPathsRun(Me.MiFormsComponent1.ActiveForm)
    End Sub

    ''' <summary>
    ''' Raises the before-import signal for the active form with a cancel flag that starts as False,
    ''' so its handlers can be tested.
    ''' </summary>
    Private Sub MBITriggerBeforeTemplateImport_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MBITriggerBeforeTemplateImport.Activate
        Dim bCancel As Boolean
        Me.MiFormsComponent1.SignalBeforeImport(Me.MiFormsComponent1.ActiveForm, bCancel)
    End Sub

End Class
