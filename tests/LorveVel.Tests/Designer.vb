Imports System.IO
Imports System.Reflection
Imports LorveVel

''' <summary>
''' Starts the designer as mMain.Main does once its licence check has passed, and works its
''' menus and modal dialogs the way a user does.
''' </summary>
Friend Module Designer
    Friend ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "LorveVelTests" & Process.GetCurrentProcess().Id)

    Friend Function StartDesigner() As MainForm
        ' Drops the recent-files items of main windows that earlier tests disposed without closing.
        Dim ary As ArrayList = DirectCast(GetType(RegMgr).GetField("m_aryMRUMnuItms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), ArrayList)
        For Each mi As TD.SandBar.MenuButtonItem In ary.ToArray()
            RegMgr.DeleteMRUMenuItem(mi)
        Next
        Directory.CreateDirectory(Work)
        Globals.Logger = New TalroVel.MiForms.Storage.Logger(Path.Combine(Work, "DesignerLog.txt"))
        Dim mf As New MainForm()
        mf.Show()
        Application.DoEvents()
        Return mf
    End Function

    ''' <summary>Clicks a menu item by its path of texts (without the &amp; marks).</summary>
    Friend Sub ClickMenu(ByVal mf As MainForm, ByVal ParamArray path() As String)
        ClickMenu(CType(mf.MenuBar1, MenuStrip), path)
    End Sub

    Friend Sub ClickMenu(ByVal strip As MenuStrip, ByVal ParamArray path() As String)
        Dim items As ToolStripItemCollection = strip.Items
        Dim it As ToolStripMenuItem = Nothing
        For Each strText As String In path
            it = items.OfType(Of ToolStripMenuItem)().First(Function(x) If(x.Text, "").Replace("&", "").TrimEnd("."c) = strText)
            it.ShowDropDown()
            items = it.DropDownItems
        Next
        it.HideDropDown()
        it.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs the action on the next form of type T that opens (a modal dialog shown by the
    ''' command that follows), from the dialog's own message loop.
    ''' </summary>
    Friend Sub OnDialog(Of T As Form)(ByVal action As Action(Of T))
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim dlg As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                 If dlg Is Nothing OrElse Not dlg.Visible Then Return
                                 tmr.Stop()
                                 tmr.Dispose()
                                 action(dlg)
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>
    ''' Answers the next message box (Mono's MessageBoxForm) with the given result and adds its text to texts, if given.
    ''' </summary>
    Friend Sub OnMessageBox(ByVal result As DialogResult, Optional ByVal texts As List(Of String) = Nothing)
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim dlg As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
                                 If dlg Is Nothing Then Return
                                 tmr.Stop()
                                 tmr.Dispose()
                                 If texts IsNot Nothing Then texts.Add(CStr(dlg.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)))
                                 dlg.DialogResult = result
                                 dlg.Close()
                             End Sub
        tmr.Start()
    End Sub

    ' Picks strFile in the next open or save file dialog (Mono's, a CommonDialog.DialogForm).
    Friend Sub OnFileDialog(ByVal strFile As String)
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim frm As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible)
                                 If frm Is Nothing Then Return
                                 tmr.Stop()
                                 tmr.Dispose()
                                 Dim fd As Object = frm.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)
                                 Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                                 DirectCast(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(fd), ComboBox).Text = strFile
                                 GetType(FileDialog).GetMethod("OnClickOpenSaveButton", flags).Invoke(fd, New Object() {Nothing, EventArgs.Empty})
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>File > New, the form named in its Form Properties dialog.</summary>
    Friend Function NewForm(ByVal mf As MainForm, Optional ByVal strName As String = "Intake") As FormView
        OnDialog(Of MFFormProp)(Sub(dlg)
                                    dlg.TBName.Text = strName
                                    dlg.TBDescription.Text = strName
                                    dlg.BtnOK.PerformClick()
                                End Sub)
        ClickMenu(mf, "File", "New")
        Return ActiveView(mf)
    End Function

    Friend Function ActiveView(ByVal mf As MainForm) As FormView
        Return DirectCast(mf.ActiveMdiChild, FormView)
    End Function
End Module
