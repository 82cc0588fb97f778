Imports System.IO
Imports System.Reflection
Imports LorveVel

''' <summary>
''' Puts these tests in the Designer collection so that xUnit runs them one after another. They
''' share the Work folder, the registry values they change and restore, and the static recent-files
''' list that StartDesigner clears.
''' </summary>
<Collection("Designer")>
Public Class DocumentTests
    ''' <summary>
    ''' Lies under Work, whose name includes the process ID, so separate test runs never share
    ''' files; NewFile creates the folder on demand.
    ''' </summary>
    Private Shared ReadOnly DocDir As String = Path.Combine(Work, "doc")

    ''' <summary>
    ''' Cancelling the properties dialog must create no view. OK must create a one-page form with
    ''' the typed name. That form is then saved and opened again through HandleCommand.
    ''' </summary>
    <Fact>
    Public Sub NewFormAsksForItsPropertiesThenSavesAndReopens()
        Dim strFile As String = Path.Combine(Work, "newform.mfd")
        ' Removes a file left by an earlier run; File.Delete does not throw when the file is
        ' absent, so a first run passes too.
        File.Delete(strFile)
        ' Using disposes the main window even when an assertion throws; the next StartDesigner
        ' removes the recent-files items this window added.
        Using mf As MainForm = StartDesigner()
            ' Cancelling the properties of a new form makes no form.
            OnDialog(Of MFFormProp)(Sub(dlg) dlg.BtnCancel.PerformClick())
            ' The handler must be armed before the click, because File > New shows a modal dialog
            ' and ClickMenu only returns once it has closed; the timer ticks inside that dialog's
            ' message loop.
            ClickMenu(mf, "File", "New")
            ' After Cancel no MDI child may exist, not even a hidden or empty one.
            Assert.Empty(mf.MdiChildren)
            OnDialog(Of MFFormProp)(Sub(dlg)
                                        dlg.TBName.Text = "Intake"
                                        dlg.TBDescription.Text = "Patient intake"
                                        dlg.BtnOK.PerformClick()
                                    End Sub)
            ClickMenu(mf, "File", "New")
            ' ActiveView casts ActiveMdiChild, so it gives Nothing when no form is open and throws
            ' if the active child is not a FormView.
            Dim fv As FormView = ActiveView(mf)
            Assert.Equal("Intake", fv.Form.Name)
            Assert.Equal(1, fv.Form.Pages.Count)

            ' Saves directly rather than through the menu, so no file dialog has to be answered; a
            ' successful save must clear Dirty.
            fv.SaveMFForm(strFile, False)
            Assert.False(fv.Dirty)
            ' Passes the path as a one-item array; the test expects a second view to open, not the
            ' first one to be activated again.
            mf.HandleCommand(New String() {strFile})
            Dim fv2 As FormView = ActiveView(mf)
            Assert.NotSame(fv, fv2)
            ' Description was only typed in the dialog, so its value here shows that it survived
            ' the save and the load.
            Assert.Equal("Patient intake", fv2.Form.Description)
        End Using
    End Sub

    ''' <summary>
    ''' Covers the first Save As without backups and a later Save with backups. It also checks the
    ''' recent-files entry, the window title, and that every part NewTestForm builds reads back
    ''' equal.
    ''' </summary>
    <Fact>
    Public Sub SaveAsAndSaveKeepBackupsRecentFilesAndTitleAndTheFormReopensTheSame()
        ' NewFile also deletes every survey.mfd.bak* file from earlier runs, so the backup checks
        ' start from an empty folder.
        Dim strFile As String = NewFile("survey.mfd")
        ' Kept so that Finally can restore the user's setting whatever happens in between.
        Dim strBackups As String = RegMgr.ReadStrValue("SaveBackups")
        Try
            RegMgr.WriteStrValue("SaveBackups", "")
            Using mf As MainForm = StartDesigner()
                Dim fv As FormView = NewTestForm(mf)
                ' A new, unsaved form shows " *" at the end of its title.
                Assert.EndsWith(" *", fv.Text)

                ' Arms the file dialog before Save As opens it; strFile is typed in and accepted
                ' as if by a user.
                OnFileDialog(strFile)
                ClickMenu(mf, "File", "Save As")
                Assert.Equal(strFile, fv.FileName)
                ' Once saved, the title is the form name plus the abbreviated path, and the " *"
                ' is gone.
                Assert.Equal("Survey - " & RegMgr.AbbreviatePath(strFile), fv.Text)
                ' The saved file must begin with the same fixed two-byte signature that every
                ' saved form carries.
                Assert.Equal(New Byte() {31, 139}, File.ReadAllBytes(strFile).Take(2).ToArray())
                Assert.Empty(Directory.GetFiles(DocDir, "survey.mfd.bak*"))
                ' The file just saved must be the newest recent-files entry.
                Assert.Equal(strFile, RegMgr.MRUFiles(0))

                ' With SaveBackups the numbered backup stays beside the saved file.
                RegMgr.WriteStrValue("SaveBackups", "1")
                ' Marks the form changed so that Save has work to do; Save reuses fv.FileName, so
                ' no dialog is armed.
                fv.Dirty = True
                ClickMenu(mf, "File", "Save")
                Assert.False(fv.Dirty)
                ' The test expects the backup with the .bak2 suffix to hold the same bytes as the
                ' file written by this Save.
                Assert.Equal(File.ReadAllBytes(strFile), File.ReadAllBytes(strFile & ".bak2"))

                ' Keeps the old form and its script text, because after Close they can no longer
                ' be reached through a view.
                Dim xold As MFForm = fv.Form
                Dim strScript As String = xold.Script.Source
                ' The form was just saved and is not dirty, so no save prompt is expected; none is
                ' armed to be answered.
                ClickMenu(mf, "File", "Close")
                Assert.Null(ActiveView(mf))
                ' ClickMenu removes & marks and trailing dots from each item's text, so the entry
                ' must read exactly "1 " followed by the abbreviated path.
                ClickMenu(mf, "File", "Recent Files", "1 " & RegMgr.AbbreviatePath(strFile))
                Dim xnew As MFForm = ActiveView(mf).Form
                ' A different object proves the form was read from disk and not reused from
                ' memory.
                Assert.NotSame(xold, xnew)
                Assert.Equal(2, xnew.PageCount)
                ' Compares both pages by name, vector representation and the Describe string of
                ' their fields.
                For i As Integer = 0 To 1
                    Dim pold As MFFormPage = xold.Pages(i), pnew As MFFormPage = xnew.Pages(i)
                    Assert.Equal(pold.Name, pnew.Name)
                    Assert.Equal(pold.VectorRepresentation, pnew.VectorRepresentation)
                    Assert.Equal(Describe(pold), Describe(pnew))
                Next
                Assert.Equal("[Surname]", xnew.Descriptor)
                ' The checkbox values must come back in the order they were added: yes, then no.
                Assert.Equal("yes,no", String.Join(",", DirectCast(xnew.Pages(0), MFFormPage).ControlList.OfType(Of MFCheckboxGroup)().Single().Checkboxes.Cast(Of MFCheckbox)().Select(Function(c) c.Value)))
                Dim vr As MFValidationRule = xnew.ValidationRules.Cast(Of MFValidationRule)().Single()
                ' The rule ID must survive unchanged, and the short description must read "Surname
                ' is required".
                Assert.Equal(DirectCast(xold.ValidationRules(0), MFValidationRule).ID & " Surname is required", vr.ID & " " & vr.ShortDescription)
                Dim dp As MFDatapath = xnew.Datapaths.Cast(Of MFDatapath)().Single()
                Assert.Equal("Archive LAST_NAME", dp.Name & " " & DirectCast(dp.Datamaps(0), MFDatamap).CustField)
                Dim att As MFAttachmentData = xnew.AttachmentData.Cast(Of MFAttachmentData)().Single()
                Assert.Equal("terms.txt", att.Name)
                ' The attachment bytes decode to the exact text that NewTestForm wrote into
                ' terms.txt.
                Assert.Equal("Terms of the survey", Text.Encoding.ASCII.GetString(att.Data))
                ' Carriage returns are removed from both scripts, so a change of line endings
                ' between saving and loading does not fail the comparison.
                Assert.Equal(strScript.Replace(vbCr, ""), xnew.Script.Source.Replace(vbCr, ""))
            End Using
        Finally
            ' If the value was absent, strBackups is Nothing, and Nothing & "" gives "", so an
            ' empty string is written back instead of Nothing.
            RegMgr.WriteStrValue("SaveBackups", strBackups & "")
        End Try
    End Sub

    ''' <summary>
    ''' Plain uncompressed XML must open as it is, while an older version needs an upgrade. Whether
    ''' the upgrade is forced depends on EnableSystemVersioning, and the test counts and compares
    ''' the prompt texts for both cases.
    ''' </summary>
    <Fact>
    Public Sub OpensPlainXmlAndUpgradesOlderVersions()
        Dim strPlain As String = NewFile("plain.mfd"), strOld As String = NewFile("old.mfd")
        ' The plain file is already at Version10_0 and names its page "Plain"; the old file is at
        ' Version4_x and leaves the page name empty.
        File.WriteAllText(strPlain, OldForm("Version10_0", "Plain"))
        File.WriteAllText(strOld, OldForm("Version4_x", ""))
        Dim strVersioning As String = RegMgr.ReadStrValue("EnableSystemVersioning")
        Dim texts As New List(Of String)
        Try
            ' With this value empty the upgrade cannot be declined, as the next block checks.
            RegMgr.WriteStrValue("EnableSystemVersioning", "")
            Using mf As MainForm = StartDesigner()
                OnFileDialog(strPlain)
                ClickMenu(mf, "File", "Open")
                Dim fv As FormView = ActiveView(mf)
                ' The title uses the form name "Old survey" taken from the XML.
                Assert.Equal("Old survey - " & RegMgr.AbbreviatePath(strPlain), fv.Text)
                Assert.Equal("Plain", DirectCast(fv.Form.Pages(0), MFFormPage).Name)
                ' Opening through the dialog must remember the file's folder under "OpenForm".
                Assert.Equal(DocDir, RegMgr.ReadDir("OpenForm"))

                ' The update is forced: declining closes the form.
                OnMessageBox(DialogResult.No, texts)
                ' OpenFile is called directly, so only the upgrade prompt has to be answered.
                mf.OpenFile(strOld)
                ' After No, the plain form is still the only open view; the old form is not kept
                ' open.
                Assert.Same(fv, ActiveView(mf))
                Assert.Equal(1, mf.MdiChildren.Length)

                OnMessageBox(DialogResult.Yes, texts)
                mf.OpenFile(strOld)
                Dim xform As MFForm = ActiveView(mf).Form
                ' After Yes the form is raised to the current version, Version10_0.
                Assert.Equal(MFForm.SystemVersions.Version10_0, xform.SystemVersion)
                ' The page whose Name element was empty comes back named "Page 1".
                Assert.Equal("Page 1", DirectCast(xform.Pages(0), MFFormPage).Name)
                ' The XML carries 75, yet the upgraded form is expected to hold 60.
                Assert.Equal(60.0F, xform.RecoThreshold)
                Dim pl As MFPicklist = DirectCast(xform.Pages(0), MFFormPage).ControlList.OfType(Of MFPicklist)().Single()
                ' The value "North", written in the old Values list, must appear as the first item
                ' of the first tuple.
                Assert.Equal("North", DirectCast(DirectCast(pl.ValueTuples(0), MFPicklistValueTuple).Tuples(0), MFPicklistValueTupleItem).Value)
                ' The form business rule "Region given" must now appear in the script, together
                ' with an OnValidate handler.
                Assert.Contains("Business rule: Region given", xform.Script.Source)
                Assert.Contains("OnValidate", xform.Script.Source)
                Assert.Equal(2, texts.Count)
                ' Both forced prompts (after No and after Yes) show the same text.
                Assert.Equal(texts(0), texts(1))

                ' With system versioning on, declining keeps the form at its version.
                RegMgr.WriteStrValue("EnableSystemVersioning", "1")
                OnMessageBox(DialogResult.No, texts)
                mf.OpenFile(strOld)
                ' With versioning on, No keeps the form at Version4_x instead of closing it.
                Assert.Equal(MFForm.SystemVersions.Version4_x, ActiveView(mf).Form.SystemVersion)
                ' This third prompt must read differently from the forced one.
                Assert.NotEqual(texts(0), texts(2))
            End Using
        Finally
            RegMgr.WriteStrValue("EnableSystemVersioning", strVersioning & "")
        End Try
    End Sub

    ''' <summary>
    ''' Checks the autosave timer setup, a forced autosave tick, and the Cancel, Yes and No answers
    ''' to the save prompt on Close. It also checks that an autosave file left behind is offered
    ''' when the next designer starts.
    ''' </summary>
    <Fact>
    Public Sub CloseAsksToSaveAndAutosaveIsRecovered()
        Dim strConfig As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Dim key As Microsoft.Win32.RegistryKey = RegMgr.OpenOrCreateMFDSubKey("AutoSave")
        ' GetValue gives Nothing for a missing value; the Finally block then deletes the value
        ' instead of writing it back.
        Dim oldOn As Object = key.GetValue("AutoSave"), oldMinutes As Object = key.GetValue("AutoSave_Interval")
        key.Close()
        Dim strFile As String = NewFile("closed.mfd")
        Dim strLeft As String = NewFile("left.mfd")
        Try
            ' Autosave files go under the user's application data, here a folder of this test's own.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(DocDir, "config"))
            key = RegMgr.OpenOrCreateMFDSubKey("AutoSave")
            ' An interval of "1" is expected to become a timer of 60000 milliseconds, that is 1 ×
            ' 60 × 1000.
            key.SetValue("AutoSave", True) : key.SetValue("AutoSave_Interval", "1")
            key.Close()
            ' Declared outside the first Using so that the folder is still known once that
            ' designer is gone.
            Dim strAutoDir As String
            Using mf As MainForm = StartDesigner()
                ' The autosave timer is private, so reflection reads the _m_autoSaveTimer field.
                Dim tmr As Timer = DirectCast(GetType(MainForm).GetField("_m_autoSaveTimer", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mf), Timer)
                Assert.True(tmr.Enabled)
                Assert.Equal(60000, tmr.Interval)
                Dim fv As FormView = NewTestForm(mf)
                ' Calls Timer's protected OnTick so the Tick handler runs at once instead of after
                ' a minute.
                GetType(Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tmr, New Object() {EventArgs.Empty})
                Dim strAuto As String = fv.AutoSaveFileName
                strAutoDir = Path.GetDirectoryName(strAuto)
                Assert.True(File.Exists(strAuto))
                ' An autosave must leave the form dirty and without a file name; FileName & ""
                ' turns Nothing into "".
                Assert.True(fv.Dirty)
                Assert.Equal("", fv.FileName & "")
                File.Copy(strAuto, strLeft, True)

                Dim texts As New List(Of String)
                ' Cancel on the save prompt must keep the view open, and the prompt text must name
                ' the form.
                OnMessageBox(DialogResult.Cancel, texts)
                ClickMenu(mf, "File", "Close")
                Assert.Same(fv, ActiveView(mf))
                Assert.Contains("Survey", texts(0))

                ' Yes saves first, through the Save As dialog for a form never saved.
                OnMessageBox(DialogResult.Yes)
                ' Two handlers run at the same time; each looks only for its own dialog type, so
                ' the Save As dialog after Yes is answered whichever timer ticks first.
                OnFileDialog(strFile)
                ClickMenu(mf, "File", "Close")
                Assert.Null(ActiveView(mf))
                Assert.True(File.Exists(strFile))
                ' After a real save, the form's autosave file is removed.
                Assert.False(File.Exists(strAuto))
            End Using

            ' A file left by a session that ended without closing its forms is offered at the next start.
            File.Copy(strLeft, Path.Combine(strAutoDir, "left.mfd"))
            ' Armed before StartDesigner, because the recovery offer appears while the main window
            ' starts and is shown.
            OnMessageBox(DialogResult.Yes)
            Using mf As MainForm = StartDesigner()
                Dim fv As FormView = ActiveView(mf)
                Assert.Equal("Survey", fv.Form.Name)
                Assert.True(fv.Dirty)
                ' The recovered form is dirty and has no file name, exactly "" and not Nothing.
                Assert.Equal("", fv.FileName)
                OnMessageBox(DialogResult.No)
                ClickMenu(mf, "File", "Close")
                Assert.Null(ActiveView(mf))
                ' Answering No on Close must also remove the recovered file from the autosave
                ' folder.
                Assert.Empty(Directory.GetFiles(strAutoDir))
            End Using
        Finally
            ' Restores the environment variable and the registry values; DeleteValue with False
            ' does not throw when the value is missing.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", strConfig)
            key = RegMgr.OpenOrCreateMFDSubKey("AutoSave")
            If oldOn Is Nothing Then key.DeleteValue("AutoSave", False) Else key.SetValue("AutoSave", oldOn)
            If oldMinutes Is Nothing Then key.DeleteValue("AutoSave_Interval", False) Else key.SetValue("AutoSave_Interval", oldMinutes)
            key.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Opens Form Properties on a form filled with known values, reads what every tab shows, edits
    ''' many fields and presses OK. Then it checks that the edits reached the MFForm, and that a
    ''' second opening followed by Cancel leaves the form unchanged.
    ''' </summary>
    <Fact>
    Public Sub FormPropertiesShowsTheFormAndOkWritesItBackWhileCancelLeavesIt()
        Dim strPad As String = NewFile("range.pad")
        File.WriteAllText(strPad, "<pad><page address=""7.8.9.40""><a/></page><page address=""7.8.9.41""><a/></page></pad>")
        Dim strOal As String = NewFile("ranges.oal")
        File.WriteAllText(strOal, "7.8.10.100-103" & vbCrLf)
        Dim strTool As String = NewFile("tool.exe")
        File.WriteAllText(strTool, "MZ")
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewTestForm(mf)
            Dim xform As MFForm = fv.Form
            xform.SystemVersion = MFForm.SystemVersions.Version4_x ' offers extension datapaths
            xform.CustomLexica.Add(New MFCustomLexicon With {.Name = "Towns", .Wordlist = "Leeds"})
            xform.SubformTemplates.Add(New MFSubformTemplate With {.FormName = "Visit", .FormID = "17"})
            xform.ExtensionData.Add(New MFExtensionData With {.Name = "ext.dll"})
            xform.AllowSharedSessions = True
            xform.HTTPS = 2
            xform.RecoThreshold = 75

            ' Readings are collected here and asserted only after the dialog has closed.
            ' Exceptions go to err, and BtnOK is clicked in every case, so the modal dialog always
            ' ends and ClickMenu returns.
            Dim seen As New Dictionary(Of String, String)
            Dim err As Exception = Nothing
            OnDialog(Of MFFormProp)(
                Sub(dlg)
                    Try
                        dlg.TabControl1.SelectedTab = dlg.TPAttachments
                        Application.DoEvents()
                        ' Expected: name, description, descriptor and the form's own FormID,
                        ' joined by "|".
                        seen("general") = dlg.TBName.Text & "|" & dlg.TBDescription.Text & "|" & dlg.CBDescriptor.Text & "|" & dlg.MEFormID.Text
                        ' The first item of five lists: datapaths, lexica, subforms, extensions
                        ' and attachments.
                        seen("lists") = dlg.ucd.LBDatapaths.Items(0).ToString() & "|" & dlg.LBLexica.Items(0).ToString() & "|" & dlg.ucSubForms.lstSubForms.Items(0).ToString() & "|" & dlg.ucext.lstExtensions.Items(0).ToString() & "|" & dlg.ucatt.lstAttachments.Items(0).ToString()
                        ' CBHTTPS must show index 2 to match HTTPS = 2, and the threshold box must
                        ' show 75.
                        seen("sessions") = dlg.CBSharedSessions.Checked & "|" & dlg.CBHTTPS.SelectedIndex & "|" & dlg.TBRecoThreshold.Text

                        dlg.TBName.Text = "Survey 2"
                        dlg.CBCustomSize.Checked = True
                        dlg.TBCustomWidth.Text = "10"
                        dlg.TBCustomHeight.Text = "20"
                        dlg.CBSharedSessions.Checked = False
                        dlg.CBAuthType.SelectedIndex = 1
                        dlg.CBBGRes150.Checked = True
                        dlg.TabControl1.SelectedTab = dlg.TPLexica
                        dlg.BtnAddLexicon.PerformClick()
                        dlg.TBLexiconName.Text = "Rivers"
                        dlg.TBLexicon.Text = "Aire"

                        ' A datapath's file typed and cleared, then a second datapath that runs a picked extension.
                        Dim nShown As Integer
                        ' Counts how often ucd changes visibility; selecting the datapath tab must
                        ' show it exactly once.
                        AddHandler dlg.ucd.VisibleChanged, Sub() nShown += 1
                        dlg.TabControl1.SelectedTab = dlg.TPDatapath
                        seen("shown") = nShown.ToString()
                        dlg.ucd.BtnDPAddNew.PerformClick()
                        ' While it is MS Jet, a source cell cleared in its map reads as empty.
                        dlg.ucd.CBDPType.SelectedIndex = 2
                        ' A row is added to the datamap table, its cell is cleared to DBNull and
                        ' the row is deleted; none of this may throw, so err stays Nothing.
                        Dim dm As System.Data.DataRow = CType(dlg.ucd.DGDatamap.DataSource, System.Data.DataTable).Rows.Add("MF:Name")
                        dm(0) = DBNull.Value
                        dm.Delete()
                        dlg.ucd.CBDPType.SelectedIndex = 0
                        ' A path is typed and then cleared again before the next datapath is
                        ' added.
                        dlg.ucd.TBDPDatabase.Text = strPad
                        dlg.ucd.TBDPDatabase.Text = ""
                        dlg.ucd.cbAllFields.Checked = True
                        dlg.ucd.BtnDPAddNew.PerformClick()
                        dlg.ucd.CBDPType.SelectedIndex = 8
                        OnFileDialog(strTool)
                        dlg.ucd.BNAddExtension.PerformClick()
                        ' The extension combo box must show only the picked file's name, tool.exe.
                        seen("extension") = dlg.ucd.CBDPExtension.Text

                        ' A pad file of one form's addresses; its range then moves to 7.8.9.253 and asks for five instances.
                        dlg.TabControl1.SelectedTab = dlg.TPAnoto
                        OnFileDialog(strPad)
                        dlg.BtnAddPadFile.PerformClick()
                        dlg.LBAnotoInfo.SelectedIndex = 0
                        dlg.MEAnotoBeginOct4.TextBox.Text = "253"
                        dlg.TBInstances.Text = "5"
                        seen("range") = dlg.LBAnotoInfo.Items(0).ToString()
                        OnFileDialog(strOal)
                        dlg.btnAddOALFile.PerformClick()

                        ' Armed before the click, so the password dialog is answered from inside
                        ' the properties dialog's own modal loop.
                        OnDialog(Of FormLockEditPasswordDlg)(Sub(pw)
                                                                 pw.tbPWNew.Text = "s3cret"
                                                                 pw.tbPWConfirmNew.Text = "s3cret"
                                                                 pw.OK_Button.PerformClick()
                                                             End Sub)
                        dlg.TabControl1.SelectedTab = dlg.tpFormLock
                        dlg.btnEditPassword.PerformClick()
                        ' After setting a password, cbLockForm is expected to be disabled.
                        seen("locked") = dlg.cbLockForm.Enabled.ToString()
                    Catch ex As Exception
                        err = ex
                    End Try
                    dlg.BtnOK.PerformClick()
                End Sub)
            ClickMenu(mf, "Form", "Form Properties")
            Assert.Null(err)
            Assert.Equal("Survey|Site survey|[Surname]|" & xform.FormID, seen("general"))
            Assert.Equal("Archive|Towns|Visit (17)|ext.dll|terms.txt", seen("lists"))
            Assert.Equal("True|2|75", seen("sessions"))
            Assert.Equal("7.8.9.253-254", seen("range"))
            Assert.Equal("False", seen("locked"))
            Assert.Equal("tool.exe", seen("extension"))
            Assert.Equal("1", seen("shown"))

            Assert.Equal("Survey 2", xform.Name)
            Assert.True(xform.CustomPageSize)
            ' Compared to two decimal places, because the typed 10 is converted with
            ' ConvertToTwips.
            Assert.Equal(fv.ConvertToTwips(10), xform.CustomWidth, 2)
            Assert.False(xform.AllowSharedSessions)
            Assert.Equal(1, xform.AuthType)
            Assert.Contains(150UI, xform.BGResolutions)
            Assert.Equal("Towns,Rivers", String.Join(",", xform.CustomLexica.Cast(Of MFCustomLexicon)().Select(Function(l) l.Name)))
            Assert.Equal("Aire", DirectCast(xform.CustomLexica(1), MFCustomLexicon).Wordlist)
            Dim ai As MFAnotoInfo = xform.AnotoInfo(0), ai2 As MFAnotoInfo = xform.AnotoInfo(1)
            ' Begin 253, end 254, and an instance count of 1, although 5 was typed.
            Assert.Equal("253 254 1", ai.BeginOct4 & " " & ai.EndOct4 & " " & ai.Instances)
            ' The stored pad data is expected to contain the moved address 7.8.9.254.
            Assert.Contains("7.8.9.254", ai.PadData)
            Assert.Equal("10 100 103 2", ai2.BeginOct3 & " " & ai2.BeginOct4 & " " & ai2.EndOct4 & " " & ai2.Instances)
            Assert.Equal("s3cret", xform.FormLock.Password)
            Assert.True(fv.Dirty)
            Assert.StartsWith("Survey 2", fv.Text)
            ' The new size is applied page by page; the page shown again keeps filling the view.
            Assert.Equal(DockStyle.Fill, fv.PDCtl.Dock)

            OnDialog(Of MFFormProp)(Sub(dlg)
                                        dlg.TBName.Text = "Dropped"
                                        dlg.CBCustomSize.Checked = False
                                        dlg.TabControl1.SelectedTab = dlg.TPLexica
                                        dlg.LBLexica.SelectedIndex = 1
                                        dlg.BtnDelLexicon.PerformClick()
                                        dlg.ucext.lstExtensions.SelectedItem = "tool.exe"
                                        ' Selecting tool.exe shows the folder the file was picked
                                        ' from, DocDir with a trailing "/".
                                        seen("location") = dlg.ucext.lblLocation.Text
                                        dlg.BtnCancel.PerformClick()
                                    End Sub)
            ClickMenu(mf, "Form", "Form Properties")
            Assert.Equal("Survey 2", xform.Name)
            Assert.True(xform.CustomPageSize)
            Assert.Equal(2, xform.CustomLexica.Count)
            Assert.Equal(DocDir & "/", seen("location"))
        End Using
    End Sub

#Region "Helpers"
    ''' <summary>
    ''' Creates DocDir if needed and deletes every file whose name starts with strName, including
    ''' backups such as name.bak2. It returns the path without creating the file.
    ''' </summary>
    Private Shared Function NewFile(ByVal strName As String) As String
        Directory.CreateDirectory(DocDir)
        Dim strFile As String = Path.Combine(DocDir, strName)
        For Each s As String In Directory.GetFiles(DocDir, strName & "*")
            File.Delete(s)
        Next
        Return strFile
    End Function

    ' Each field of a page: name, type and shape.
    Private Shared Function Describe(ByVal p As MFFormPage) As String
        ' Joins name, shape type and shape ID of each field with ";", so two pages compare equal
        ' only if their fields match in order.
        Return String.Join(";", p.ControlList.Cast(Of MFFormControl)().Select(Function(c) c.Name & " " & c.ShapeType.ToString() & " " & c.ShapeID))
    End Function

    ' A new form of two pages: a text field and a checkbox group, then a freeform and a picklist;
    ' the text field is required, mapped by a datapath and named in the descriptor; one attachment.
    Private Shared Function NewTestForm(ByVal mf As MainForm) As FormView
        OnDialog(Of MFFormProp)(Sub(dlg)
                                    dlg.TBName.Text = "Survey"
                                    dlg.TBDescription.Text = "Site survey"
                                    dlg.BtnOK.PerformClick()
                                End Sub)
        ' File > New opens the properties dialog armed above, and the new view becomes the active
        ' MDI child.
        ClickMenu(mf, "File", "New")
        Dim fv As FormView = ActiveView(mf)
        Dim tg As New MFCTextGroup With {.Name = "Surname", .Template = "AAAAAA", .SizeX = 360, .SizeY = 400, .Inset = 40}
        fv.AddCTextGroup(1440, 1440, tg)
        Dim cb As New MFCheckboxGroup With {.Name = "Visited", .SizeX = 300, .SizeY = 300, .Inset = 40}
        cb.Checkboxes.Add(New MFCheckbox With {.Value = "yes", .Caption = "Yes"})
        cb.Checkboxes.Add(New MFCheckbox With {.Value = "no", .Caption = "No"})
        fv.AddCheckboxGroup(1440, 3000, cb)
        ' Goes through the menu like a user; the test expects the freeform and the picklist on the
        ' second page.
        ClickMenu(mf, "Page", "Insert Page Last")
        fv.AddBasicShape(New MFFreeform(), "Notes", 1440, 1440, 5000, 3000, True)
        fv.AddBasicShape(New MFPicklist(), "Region", 1440, 4000, 5000, 4500, True)
        fv.Form.Descriptor = "[Surname]"
        fv.Form.ValidationRules.Add(MFValidationRule.NewRequiredRule(tg))
        Dim dp As New MFDatapath With {.Name = "Archive", .Type = MFDatapath.DPType.DPStatic}
        dp.Datamaps.Add(New MFDatamap With {.MiField = "Surname", .CustField = "LAST_NAME"})
        fv.Form.Datapaths.Add(dp)
        Dim strAtt As String = Path.Combine(DocDir, "terms.txt")
        File.WriteAllText(strAtt, "Terms of the survey")
        Dim att As New MFAttachmentData()
        ' The attachment data is read from the file just written into DocDir.
        att.LoadData(strAtt)
        fv.Form.AddAttachmentData(att)
        Return fv
    End Function

    ' A form as XmlSerializer writes MFForm, uncompressed: one page with a text field and a
    ' picklist whose values are in the list older versions kept, and a form business rule.
    Private Shared Function OldForm(ByVal strVersion As String, ByVal strPage As String) As String
        ' Empty strPage gives an empty Name element. In the Expression, &lt;&gt; is the escaped
        ' "<>", and each "" inside the VB string becomes one quote, so the rule reads [Region] <>
        ' "".
        Return "<?xml version=""1.0""?>
<MFForm xmlns:xsd=""http://www.w3.org/2001/XMLSchema"" xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"">
  <SystemVersion>" & strVersion & "</SystemVersion>
  <Pages>
    <anyType xsi:type=""MFFormPage"">
      <Name>" & strPage & "</Name>
      <ControlList>
        <anyType xsi:type=""MFCTextGroup""><ShapeID>1</ShapeID><Name>Town</Name><Template>AAAA</Template></anyType>
        <anyType xsi:type=""MFPicklist""><ShapeID>2</ShapeID><Name>Region</Name>
          <ValueTuples><anyType xsi:type=""MFPicklistValueTuple""><Values><anyType xsi:type=""xsd:string"">North</anyType></Values></anyType></ValueTuples>
        </anyType>
      </ControlList>
    </anyType>
  </Pages>
  <FormID>4711</FormID>
  <Name>Old survey</Name>
  <Description>Survey of 2004</Description>
  <RecoThreshold>75</RecoThreshold>
  <BusinessRules>
    <anyType xsi:type=""MFBusinessRule""><Name>Region given</Name><Type>Validation</Type><Expression>[Region] &lt;&gt; """"</Expression></anyType>
  </BusinessRules>
</MFForm>"
    End Function
#End Region
End Class
