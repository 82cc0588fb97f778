Imports System.IO
Imports TD.SandBar

''' <summary>
''' The designer's MDI main window. Each open form is a FormView child. The window owns the menus
''' and toolbars, the clipboard and undo buffer the views share, the recent-files list and the
''' autosave timer, and it sets up the drawing preferences, styles and spell checker at start.
''' </summary>
Public Class MainForm
    Implements mMain.SingleInstance.ISingleInstanceForm

    ' Shape id -> serialized form control, shared by every view for copy and paste.
    Public ReadOnly Clipboard As New Hashtable()
    ' Undo commands the views record; the index goes to the canvas as the client command id.
    Public ReadOnly UndoBuffer As New ArrayList()

    ''' <summary>
    ''' Views this window tracks. CreateView adds to it, and FinishView and RemoveFormView take
    ''' views out. ActiveView ignores any child that is not listed here.
    ''' </summary>
    Private ReadOnly m_views As New List(Of FormView)
    ''' <summary>
    ''' The recent-file items in menu order. An item's index is the index of its file in
    ''' RegMgr.MRUFiles.
    ''' </summary>
    Private ReadOnly m_mru As New List(Of MenuButtonItem)
    ' Each toolbar button and the menu item whose command, state and check it mirrors.
    Private ReadOnly m_buttons As New Dictionary(Of ButtonItem, MenuButtonItem)
    ''' <summary>
    ''' The interval and on/off state come from ReadAutoSaveSettings. The timer is disposed in
    ''' FormClosed.
    ''' </summary>
    Private WithEvents m_autoSaveTimer As New System.Windows.Forms.Timer()

    ''' <summary>
    ''' Raised from WndProc, so the single-instance helper sees every window message first and can
    ''' stop it.
    ''' </summary>
    Private Event SIWndProc As mMain.SingleInstance.ISingleInstanceForm._WndProc Implements mMain.SingleInstance.ISingleInstanceForm.WndProc

    Public Sub New()
        InitializeComponent()
        Text = rm.GetBrandedString("ProductName")
        ' Globals, styles, spell checker and licence are set up before any menu or view is built.
        InitGlobals()

        ' Recent files: eight leaf items the registry manager fills and hides.
        For i As Integer = 1 To 8
            ' These items get their handler here, not through Handles, because they are created at
            ' run time.
            Dim mi As New MenuButtonItem("(empty)", AddressOf MnuItmMRU_Activate)
            m_mru.Add(mi)
            MnuItmFileRecent.Items.Add(mi)
            RegMgr.AddMRUMenuItem(mi)
        Next
        ' Every item is registered before InitMRUMenu runs, so it can fill all eight at once.
        RegMgr.InitMRUMenu()

        ' Each Btn call adds one button in this order. A True last argument starts a new group on
        ' the toolbar.
        Btn(ActionsToolbar, MnuItmFileNew, AddressOf MnuItmFileNew_Activate)
        Btn(ActionsToolbar, MnuItmFileOpen, AddressOf MnuItmFileOpen_Activate)
        Btn(ActionsToolbar, MnuItmFileSave, AddressOf MnuItmFileSave_Activate)
        Btn(ActionsToolbar, MnuItmFilePrint, AddressOf MnuItmFilePrint_Activate)
        Btn(ActionsToolbar, MnuItmEditUndo, AddressOf MnuItmEditUndo_Activate, True)
        Btn(ActionsToolbar, MnuItmEditRedo, AddressOf MnuItmEditRedo_Activate)
        Btn(ActionsToolbar, MnuItmEditCut, AddressOf MnuItmEditCut_Activate, True)
        Btn(ActionsToolbar, MnuItmEditCopy, AddressOf MnuItmEditCopy_Activate)
        Btn(ActionsToolbar, MnuItmEditPaste, AddressOf MnuItmEditPaste_Activate)
        Btn(ActionsToolbar, MnuItmEditDelete, AddressOf MnuItmEditDelete_Activate)
        Btn(ActionsToolbar, MnuItmEditGroup, AddressOf MnuItmEditGroup_Activate, True)
        Btn(ActionsToolbar, MnuItmEditUngroup, AddressOf MnuItmEditUngroup_Activate)
        Btn(ActionsToolbar, MnuItmAlignLeft, AddressOf MnuItmAlignLeft_Activate, True)
        Btn(ActionsToolbar, MnuItmAlignCenter, AddressOf MnuItmAlignCenter_Activate)
        Btn(ActionsToolbar, MnuItmAlignRight, AddressOf MnuItmAlignRight_Activate)
        Btn(ActionsToolbar, MnuItmAlignTop, AddressOf MnuItmAlignTop_Activate)
        Btn(ActionsToolbar, MnuItmAlignMiddle, AddressOf MnuItmAlignMiddle_Activate)
        Btn(ActionsToolbar, MnuItmAlignBottom, AddressOf MnuItmAlignBottom_Activate)
        Btn(ViewToolBar, MnuItmViewZoomIn, AddressOf MnuItmViewZoomIn_Activate)
        Btn(ViewToolBar, MnuItmViewZoomOut, AddressOf MnuItmViewZoomOut_Activate)
        Btn(ViewToolBar, MnuItmViewFitWidth, AddressOf MnuItmViewFitWidth_Activate)
        Btn(ViewToolBar, MnuItmViewFitHeight, AddressOf MnuItmViewFitHeight_Activate)
        Btn(ViewToolBar, MnuItmViewFitWindow, AddressOf MnuItmViewFitWindow_Activate)
        Btn(ViewToolBar, MnuItmViewGrid, AddressOf MnuItmViewGrid_Activate, True)
        Btn(ViewToolBar, MnuItmViewGuidelines, AddressOf MnuItmViewGuidelines_Activate)
        Btn(ViewToolBar, MnuItmViewSnap, AddressOf MnuItmViewSnap_Activate)
        Btn(ViewToolBar, MnuItmViewRulers, AddressOf MnuItmViewRulers_Activate)
        Btn(ViewToolBar, MnuItmViewPrevPage, AddressOf MnuItmViewPrevPage_Activate, True)
        Btn(ViewToolBar, MnuItmViewNextPage, AddressOf MnuItmViewNextPage_Activate)
        For Each mi As MenuButtonItem In MnuInsert.Items
            ' The tool buttons copy the Insert menu's own grouping and all run MnuItmIns_Activate.
            Btn(ToolsToolbar, mi, AddressOf MnuItmIns_Activate, mi.BeginGroup)
        Next

        ReadAutoSaveSettings()
        ' Start-up selects the selection tool and then disables everything that needs a view,
        ' since none is open yet.
        SetMode(FormView.FPMode.Sel)
        UpdateActionMenuItems()
    End Sub

#Region "Start-up state"
    Private Sub InitGlobals()
        ' Each global is created only while it is Nothing, so a second MainForm reuses what the
        ' first one made.
        If dprefs Is Nothing Then dprefs = New DrawingPrefs()
        If dstyles Is Nothing Then
            ' The named style library DrawingPrefsFrm writes, an ArrayList of DrawingPrefs.
            dstyles = New ArrayList()
            Dim strStyles As String = RegMgr.ReadStrValue("DrawingStyles5")
            If strStyles <> "" Then
                Try
                    ' DrawingPrefs is passed as an extra type because the list's elements are
                    ' DrawingPrefs. If parsing fails, the exception is logged and dstyles stays
                    ' the empty list made above.
                    dstyles = CType(XMLStringToObject(strStyles, GetType(ArrayList), New Type() {GetType(DrawingPrefs)}), ArrayList)
                Catch ex As Exception
                    DumpException(ex)
                End Try
            End If
        End If
        If g_spell Is Nothing Then g_spell = New SpellChecker()
        ' Seeds the background resolutions the exports read until Options is first opened.
        OptionsDlg.InitializePreferences()
        ApplyLicense()
    End Sub

    ' Feature level and print-on-demand come from the licence mMain checked, when there is one.
    Private Sub ApplyLicense()
        If _License Is Nothing Then Return
        ' Only the exact string "1" turns print-on-demand on; any other or missing value turns it
        ' off.
        POD = (_License.GetApplicationParameter("POD") = "1")
        Dim lvl As TalroVel.MiForms.LicenseLevel
        ' The level name is matched ignoring case. If it does not parse, FeatureLevel keeps its
        ' previous value.
        If [Enum].TryParse(_License.GetApplicationParameter("LicenseLevel"), True, lvl) Then FeatureLevel = lvl
    End Sub

    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        m_autoSaveTimer.Dispose()
        ' The items are unregistered so RegMgr no longer updates menu items of a closed window.
        For Each mi As MenuButtonItem In m_mru
            RegMgr.DeleteMRUMenuItem(mi)
        Next
    End Sub
#End Region

#Region "Single instance"
    Private ReadOnly Property SIHandle As IntPtr Implements mMain.SingleInstance.ISingleInstanceForm.Handle
        Get
            Return Handle
        End Get
    End Property

    Protected Overrides Sub WndProc(ByRef m As Message)
        Dim bCancel As Boolean = False
        ' If the handler sets bCancel to True, the message is swallowed and never reaches the base
        ' form.
        RaiseEvent SIWndProc(m, bCancel)
        If Not bCancel Then MyBase.WndProc(m)
    End Sub

    ' A later instance's command line, a String() sent as Base64.
    Public Sub HandleCommand(ByVal strCmd As String) Implements mMain.SingleInstance.ISingleInstanceForm.HandleCommand
        ' The window is restored and brought forward before the files open.
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        Activate()
        Try
            ' Anything that is not a String() gives Nothing from TryCast, which the overload
            ' ignores. Deserialization errors are logged, not shown.
            HandleCommand(TryCast(mMain.SerialHelper.DeserializeFromBase64String(strCmd), String()))
        Catch ex As Exception
            DumpException(ex)
        End Try
    End Sub

    ' Each file named on the command line opens.
    Public Sub HandleCommand(ByVal args As String())
        If args Is Nothing Then Return
        For Each s As String In args
            ' Empty arguments are skipped; OpenFile reports names that do not exist.
            If s <> "" Then OpenFile(s)
        Next
    End Sub
#End Region

#Region "Views"
    Private ReadOnly Property ActiveView As FormView
        Get
            Dim fv As FormView = TryCast(ActiveMdiChild, FormView)
            ' A child counts only if it is a FormView, is still in m_views and already holds a
            ' form. A view that is being built, or has been removed, is never treated as active.
            If fv IsNot Nothing AndAlso m_views.Contains(fv) AndAlso fv.Form IsNot Nothing Then Return fv
            Return Nothing
        End Get
    End Property

    ' A hidden view (its constructor sets up the canvas) with its window, which Dirty invokes on.
    Private Function CreateView() As FormView
        Dim fv As New FormView()
        fv.MdiParent = Me
        m_views.Add(fv)
        Dim h As IntPtr = fv.Handle
        Return fv
    End Function

    ' Shows a view whose form was made, or drops one whose form was not.
    Private Sub FinishView(ByVal fv As FormView, ByVal bMade As Boolean)
        ' A view disposed during loading or import is treated as not made, even if the result was
        ' True.
        If bMade AndAlso Not fv.IsDisposed Then
            fv.Show()
        Else
            m_views.Remove(fv)
            If Not fv.IsDisposed Then
                ' Dirty is cleared before the failed view is closed.
                fv.Dirty = False
                fv.Close()
            End If
        End If
        ' Menus are refreshed either way, since a new view may now be active.
        UpdateActionMenuItems()
    End Sub

    Public Sub OpenFile(ByVal strFile As String)
        If Not File.Exists(strFile) Then
            MFDMsgBox(String.Format(rm.GetString("Err_CouldNotOpen"), strFile))
            Return
        End If
        Dim fv As FormView = CreateView()
        ' The second argument is False for an ordinary open; autosave recovery passes True.
        FinishView(fv, fv.LoadMFForm(strFile, False))
    End Sub

    Public Sub RemoveFormView(ByVal fv As FormView)
        m_views.Remove(fv)
        ' The view leaves m_views before Cleanup, so ActiveView stops returning it at once.
        fv.Cleanup()
        UpdateActionMenuItems()
    End Sub

    Private Sub MainForm_MdiChildActivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MdiChildActivate
        ' Switching forms resets the tool to selection on the newly active view, then refreshes
        ' menus for its selection and page.
        If ActiveView IsNot Nothing Then SetMode(FormView.FPMode.Sel)
        UpdateActionMenuItems()
    End Sub
#End Region

#Region "Members the views call"
    ' Shows the chosen tool and sets it on the active view.
    Public Sub SetMode(ByVal m As FormView.FPMode)
        ' The check marks change even with no view open; the view is told only when one exists.
        ShowMode(m)
        If ActiveView IsNot Nothing Then ActiveView.SetMode(m)
    End Sub

    Private Sub ShowMode(ByVal m As FormView.FPMode)
        For Each mi As MenuButtonItem In MnuInsert.Items
            ' Only the item whose Tag equals m is checked, or none if no item carries that mode.
            ' SyncButtons then copies the checks onto the tool buttons.
            mi.Checked = (CType(mi.Tag, FormView.FPMode) = m)
        Next
        SyncButtons()
    End Sub

    ' Picks a picture file; the active view then places it on the next click.
    Public Sub AddPicture()
        Dim fv As FormView = ActiveView
        If fv Is Nothing Then Return
        Dim strFile As String = AskOpenFile("Pictures (*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff)|*.bmp;*.gif;*.jpg;*.jpeg;*.png;*.tif;*.tiff|All files (*.*)|*.*", "OpenImage")
        ' Cancelling the file dialog leaves the current tool as it was.
        If strFile = "" Then Return
        ' Only the check marks switch to the picture tool here; the view gets the file through its
        ' own AddPicture, not through SetMode.
        ShowMode(FormView.FPMode.AddPicture)
        fv.AddPicture(strFile)
    End Sub

    ' Everything off while a view builds a polygon.
    Public Sub EnableMenusAndToolbars(ByVal bEnable As Boolean)
        MenuBar1.Enabled = bEnable
        ActionsToolbar.Enabled = bEnable
        ViewToolBar.Enabled = bEnable
        ToolsToolbar.Enabled = bEnable
    End Sub

    Public Sub UpdateActionMenuItems()
        Dim fv As FormView = ActiveView
        Dim bView As Boolean = fv IsNot Nothing
        Dim n As Integer = 0
        ' First, every item of these six menus follows whether a view exists. The calls below then
        ' override this, so their order matters.
        For Each mnu As MenuBarItem In New MenuBarItem() {MnuFile, MnuEdit, MnuView, MnuInsert, MnuPage, MnuForm}
            SetEnabled(bView, mnu.Items.ToArray())
        Next
        SetEnabled(True, MnuItmFileNew, MnuItmFileOpen, MnuItmFileImport, MnuItmFileRecent, MnuItmFileExit)
        MnuDataPalettes.Enabled = bView
        If bView Then
            Try
                ' If the page or selection is unavailable, the exception is swallowed and n stays
                ' 0.
                n = fv.PDCtl.ActivePage.Selection.ShapeRange.Count
            Catch
            End Try
        End If
        ' For example, two selected shapes enable Cut, Copy, Delete, Group, the align commands and
        ' Same Size, but not Distribute, which needs three.
        SetEnabled(n > 0, MnuItmEditCut, MnuItmEditCopy, MnuItmEditDelete, MnuItmEditUngroup, MnuItmEditUngroupAll)
        SetEnabled(n > 1, MnuItmEditGroup, MnuItmAlignLeft, MnuItmAlignCenter, MnuItmAlignRight, MnuItmAlignTop, MnuItmAlignMiddle, MnuItmAlignBottom, MnuItmSameWidth, MnuItmSameHeight, MnuItmSameSize)
        SetEnabled(n > 2, MnuItmDistributeH, MnuItmDistributeV)
        ' Page numbers start at 0. With NumPages = 1, both Next and Previous stay disabled.
        SetEnabled(bView AndAlso fv.PageNum < fv.NumPages - 1, MnuItmViewNextPage)
        SetEnabled(bView AndAlso fv.PageNum > 0, MnuItmViewPrevPage)
        SetEnabled(bView AndAlso fv.NumPages > 1, MnuItmPageDelete)
        MnuItmViewGrid.Checked = bView AndAlso fv.ShowingGrid
        MnuItmViewGuidelines.Checked = bView AndAlso fv.ShowingGuidelines
        MnuItmViewSnap.Checked = bView AndAlso fv.SnappingGrid
        MnuItmViewRulers.Checked = bView AndAlso fv.ShowingRuler
        ' The buttons are synced last so they copy the final enabled and checked states.
        SyncButtons()
    End Sub

    Private Shared Sub SetEnabled(ByVal bEnable As Boolean, ByVal ParamArray items() As ToolbarItemBase)
        For Each it As ToolbarItemBase In items
            it.Enabled = bEnable
        Next
    End Sub
#End Region

#Region "Toolbars"
    ' A button that runs a menu item's handler (with that item as sender) and shows its state.
    Private Sub Btn(ByVal bar As TD.SandBar.ToolBar, ByVal mi As MenuButtonItem, ByVal handler As EventHandler, Optional ByVal bGroup As Boolean = False)
        Dim b As New ButtonItem()
        ' Access-key marks and ellipses are removed from the caption. For example, "&Open..."
        ' becomes "Open".
        b.Text = mi.Text.Replace("&", "").Replace("...", "")
        b.ToolTipText = b.Text
        b.BeginGroup = bGroup
        ' The handler is kept in Tag. The dictionary records which menu item the button stands
        ' for, so both its state and its sender come from that item.
        b.Tag = handler
        bar.Items.Add(b)
        m_buttons(b) = mi
    End Sub

    Private Sub SyncButtons()
        For Each kv As KeyValuePair(Of ButtonItem, MenuButtonItem) In m_buttons
            kv.Key.Enabled = kv.Value.Enabled
            kv.Key.Checked = kv.Value.Checked
        Next
    End Sub

    Private Sub Toolbar_ButtonClick(ByVal sender As Object, ByVal e As ToolBarItemEventArgs) Handles ActionsToolbar.ButtonClick, ViewToolBar.ButtonClick, ToolsToolbar.ButtonClick
        Dim b As ButtonItem = DirectCast(e.Item, ButtonItem)
        ' The handler is invoked with the mirrored menu item as sender, which MnuItmIns_Activate
        ' needs to read the tool's Tag.
        DirectCast(b.Tag, EventHandler)(m_buttons(b), EventArgs.Empty)
    End Sub
#End Region

#Region "Autosave"
    Private Shared ReadOnly Property AutoSaveFolder As String
        Get
            ' The folder is ApplicationData, then the branded File_Path folder, then AutoSave.
            Return Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), rm.GetBrandedString("File_Path")), "AutoSave")
        End Get
    End Property

    ' The AutoSave settings OptionsDlg writes: on/off (default on) and the interval in minutes.
    Private Sub ReadAutoSaveSettings()
        Dim key As Microsoft.Win32.RegistryKey = RegMgr.OpenOrCreateMFDSubKey("AutoSave")
        ' Val reads the leading number of the stored value, and "5" minutes is the default.
        Dim nMinutes As Integer = CInt(Val(key.GetValue("AutoSave_Interval", "5")))
        ' The timer is stopped before being set up again, so a changed interval restarts its
        ' count, and a turned-off setting leaves it stopped.
        m_autoSaveTimer.Enabled = False
        If CBool(key.GetValue("AutoSave", True)) AndAlso nMinutes > 0 Then
            ' Minutes become milliseconds: 5 gives 300000. Zero or negative values leave the timer
            ' off.
            m_autoSaveTimer.Interval = nMinutes * 60000
            m_autoSaveTimer.Enabled = True
        End If
        key.Close()
    End Sub

    ' Each changed view goes to its own autosave file; closing the view deletes it.
    Private Sub m_autoSaveTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_autoSaveTimer.Tick
        If Not CanFocus Then Return ' a modal dialog is open
        ' The loop runs over a copy, so a view removed while saving cannot break it.
        For Each fv As FormView In m_views.ToArray()
            If fv.Form Is Nothing OrElse Not fv.Dirty Then Continue For
            Try
                ' The file name is chosen on a view's first autosave and kept after that, so later
                ' saves overwrite the same file. The "N" format gives 32 hex digits with no
                ' hyphens.
                If fv.AutoSaveFileName = "" Then
                    Directory.CreateDirectory(AutoSaveFolder)
                    fv.AutoSaveFileName = Path.Combine(AutoSaveFolder, Guid.NewGuid().ToString("N") & ".mfd")
                End If
                Dim strFile As String = fv.AutoSaveFileName
                fv.SaveMFForm(strFile, True)
            Catch ex As Exception
                ' Each view's failure is logged alone, so the other views still get saved.
                DumpException(ex)
            End Try
        Next
    End Sub

    ' Autosave files left by a session that did not close its forms are offered for recovery.
    Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If Not Directory.Exists(AutoSaveFolder) Then Return
        For Each strFile As String In Directory.GetFiles(AutoSaveFolder, "*.mfd")
            If MFDMsgBox(String.Format("An automatically saved form was found:{0}{1}{0}{0}Do you want to recover it?", vbCrLf, strFile), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim fv As FormView = CreateView()
                ' A recovered form keeps the autosave file as its own. FileName is cleared and
                ' Dirty is set, so the form is saved again on the next tick.
                If fv.LoadMFForm(strFile, True) Then
                    fv.FileName = ""
                    fv.AutoSaveFileName = strFile
                    fv.Dirty = True
                    FinishView(fv, True)
                    ' Continue For skips the delete below, so the recovered file stays until its
                    ' view closes.
                    Continue For
                End If
                FinishView(fv, False)
            End If
            ' Files the user declines, or that fail to load, are deleted so they are not offered
            ' again.
            File.Delete(strFile)
        Next
    End Sub
#End Region

#Region "File dialogs"
    Private Function AskOpenFile(ByVal strFilter As String, ByVal strDirKey As String) As String
        Using dlg As New OpenFileDialog()
            dlg.Filter = strFilter
            ' The starting folder comes from RegMgr under the given key, and "" is returned on
            ' cancel.
            dlg.InitialDirectory = RegMgr.ReadDir(strDirKey)
            If dlg.ShowDialog(Me) = DialogResult.OK Then Return dlg.FileName
        End Using
        Return ""
    End Function

    ' The default name is the form's file name with the export's extension.
    Private Function AskSaveFile(ByVal strFilter As String, ByVal strExt As String) As String
        Using dlg As New SaveFileDialog()
            dlg.Filter = strFilter
            ' Every export starts in the folder stored under the "OpenForm" key. A proposed name
            ' is set only when the form already has a file name.
            dlg.InitialDirectory = RegMgr.ReadDir("OpenForm")
            If ActiveView.FileName <> "" Then dlg.FileName = Path.ChangeExtension(Path.GetFileName(ActiveView.FileName), strExt)
            If dlg.ShowDialog(Me) = DialogResult.OK Then Return dlg.FileName
        End Using
        Return ""
    End Function
#End Region

End Class
