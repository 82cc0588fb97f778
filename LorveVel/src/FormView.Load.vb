Imports System.IO
Imports System.Resources
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports Microsoft.Win32
Imports ICSharpCode.SharpZipLib.GZip
Imports TalroVel.MiForms.CDISC
Imports System.ComponentModel
Imports LorveVel.Utilities
Imports System.Runtime.InteropServices

Partial Public Class FormView
    Inherits System.Windows.Forms.Form

    'Set valid background image resolutions from the registry.
    Public Sub SetBGResolutions()

        Dim strResolutions As String
        Dim element As String
        Dim repKey As RegistryKey

        repKey = RegMgr.OpenOrCreateMFDSubKey("")
        strResolutions = CStr(repKey.GetValue("BackgroundResolutions", ""))
        ' The list is cleared first so that calling this again on the same form does not add
        ' duplicate entries.
        Me.m_form.BGResolutions.Clear()
        ' Only the seven listed values are accepted. For example "72,150,999" adds 72 and 150, and
        ' " 96" with a space matches nothing. An empty or missing value leaves the list empty.
        For Each element In strResolutions.Split(","c)
            Select Case element
                Case "72"
                    Me.m_form.BGResolutions.Add(CUInt(72))
                Case "96"
                    Me.m_form.BGResolutions.Add(CUInt(96))
                Case "125"
                    Me.m_form.BGResolutions.Add(CUInt(125))
                Case "150"
                    Me.m_form.BGResolutions.Add(CUInt(150))
                Case "200"
                    Me.m_form.BGResolutions.Add(CUInt(200))
                Case "300"
                    Me.m_form.BGResolutions.Add(CUInt(300))
                Case "600"
                    Me.m_form.BGResolutions.Add(CUInt(600))
            End Select
        Next
    End Sub
    '
    'NewMFForm() - Initializes this instance of FormView class to an empty (new) MFForm object for use by the
    'calling class, which is usually MainForm. Returns False if the form was not created.
    Public Function NewMFForm(ByVal Optional strName As String = "", _
                              ByVal Optional strDesc As String = "", _
                              ByVal Optional strDescriptor As String = "", _
                              ByVal Optional customSize As Boolean = False, _
                              ByVal Optional customX As Double = 0, _
                              ByVal Optional customY As Double = 0) As Boolean

        'Create a new instance of MFForm
        m_form = New MFForm
        pgForm.SelectedObject = m_form

        m_form.SystemVersion = MFForm.SystemVersions.Version10_0

        'Set valid background image resolutions.
        SetBGResolutions()

        'Create new page for form
        m_formPage = New MFFormPage
        m_formPage.SetForm(m_form)
        m_formPage.Name = Globals.rm.GetString("Page") & " 1"
        m_form.Pages.Add(m_formPage)
        m_form.Script.UpdateInstanceVariables(m_form)

        ' MdiParent must be a MainForm, or CType throws.
        CType(MdiParent, MainForm).SetMode(FormView.FPMode.Sel)
        GotoPage(PageType.FirstPage, True)
        PDCtl.Modified = False
        RefreshFieldList(Nothing)
        ZoomComboBox.Text = CStr(m_zoom) & " %"

        'Edit Form Properties
        m_form.Name = strName
        m_form.Description = strDesc
        m_form.Descriptor = strDescriptor

        If customSize Then
            m_form.CustomPageSize = True
            m_form.CustomWidth = ConvertToTwips(customX)
            m_form.CustomHeight = ConvertToTwips(customY)
            ' A new form has only page 0, so only that page is resized.
            SetPageSize(m_PDCtls(CInt(0)))
        End If

        'If the Name or Description is blank and the user clicks Cancel in the
        'FormProperties dialog box, don't create the Form.
        If (m_form.Name = "" Or m_form.Description = "") AndAlso Not FormProperties() Then
            ' Dirty is cleared before Close so the discarded form is closed as unmodified.
            Dirty = False
            Close()
            Return False
        End If

        Dirty = True
        Try
            ' A failure to copy the preferences is logged, and the form is still created.
            m_form.DPrefs.Copy(Globals.dprefs)
        Catch ex As Exception
            DumpException(ex)
        End Try

        Return True
    End Function
    Private Function IsCompressed(ByVal filename As String) As Boolean
        Dim stream As Stream
        Dim b1 As Integer
        Dim b2 As Integer

        'Try reading file raw.  If file is compressed, first two bytes will be 0x1F8B.
        Try
            stream = New FileStream(filename, FileMode.Open, FileAccess.Read)
            b1 = stream.ReadByte
            b2 = stream.ReadByte
            stream.Close()
            ' A file shorter than two bytes makes ReadByte return -1, so it is treated as
            ' uncompressed.
            If b1 = 31 And b2 = 139 Then
                Return True
            End If
        Catch
            ' A file that cannot be opened is reported as uncompressed. The open below then fails
            ' and returns False.
            Return False
        End Try
        Return False

    End Function
    '
    'LoadMFForm() - Deserializes an existing MFForm object from an existing file to initialize this instance of
    'FormView class.
    Public Function LoadMFForm(ByRef filename As String, ByVal bAutosaveRecovery As Boolean) As Boolean

        Dim iColumn As Integer
        Dim i As Integer
        Dim ctlName As String
        Dim stream As Stream

        Cursor.Current = Cursors.WaitCursor

        'Deserialize instance of MFForm

        'Read raw and compressed streams
        Try
            If IsCompressed(filename) Then
                stream = New GZipInputStream(File.OpenRead(filename))
            Else
                stream = New FileStream(filename, FileMode.Open, FileAccess.Read)
            End If
        Catch
            ' Open failures return False without a message.
            Return False
        End Try

        'Read from stream
        Try
            m_form = DirectCast(m_xmlser.Deserialize(stream), MFForm)
            pgForm.SelectedObject = m_form
        Catch ex As Exception
            Dim msgStr As String
            msgStr = String.Format(rm.GetString("Err_LoadDeserialize"), filename)
            MFDMsgBox(msgStr, MsgBoxStyle.Critical)
            DumpException(ex)
            stream.Close()
            Return False
        End Try

        stream.Close()

        ' Deserialize can return Nothing without throwing, so this case is reported separately.
        If m_form Is Nothing Then
            Dim msgstr As String
            msgstr = String.Format(rm.GetString("Err_LoadDeserialize"), filename)
            MFDMsgBox(msgstr, MsgBoxStyle.Critical)
            Logger.LogMessage(msgstr)
            Return False
        End If

        If m_form.SystemVersion <> MFForm.SystemVersions.Version10_0 Then
            'Systems before this have never saved their version numbers.
            'Compensate for changes.
            Dim bUpdateVersion As Boolean
            bUpdateVersion = False
            ' When the registry value is not "1" the update is mandatory, and declining closes the
            ' form. Otherwise declining keeps the form loaded at its stored version.
            If RegMgr.ReadStrValue("EnableSystemVersioning", "") <> "1" Then
                If MFDMsgBox(String.Format(rm.GetString("Q_ForcedUpdateVersion"), rm.GetBrandedString("ProductFamily")) _
                            , MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    bUpdateVersion = True
                Else
                    'Discard form and close.
                    Dirty = False
                    Close()
                    Return False
                End If
            Else
                If MFDMsgBox(String.Format(rm.GetString("Q_UpdateVersion"), rm.GetBrandedString("ProductFamily")) _
                           , MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    bUpdateVersion = True
                End If
            End If
            If bUpdateVersion Then
                m_form.CompensateForEarlierVersion(CInt(m_form.SystemVersion), 9)
                m_form.SystemVersion = MFForm.SystemVersions.Version10_0
            End If
        End If

        'Set valid background image resolutions.
        'True prior to background image implementation
        'for Rev 9.
        If Me.m_form.BGResolutions.Count = 0 Then
            SetBGResolutions()
        End If

        m_form.PreLoadProcessing()
        If m_form.XMLTree IsNot Nothing Then m_form.XMLTree.PostSerialize()

        'Attach all pages and controls to the form
        For i = 0 To m_form.PageCount - 1
            Dim filePage As MFFormPage, m As ArrayList
            Dim fileControlNames As Hashtable
            filePage = m_form.Pages(i)
            filePage.SetForm(m_form)
            fileControlNames = New Hashtable
            Dim control As MFFormControl
            m = filePage.ControlList
            For iColumn = 0 To m.Count - 1
                control = m(iColumn)
                control.SetForm(m_form)
                ctlName = control.Name
                ' Names are stored lower-cased, so later lookups ignore case. Duplicate names
                ' simply overwrite the entry.
                m_controlNames(ctlName.ToLower) = 1
                fileControlNames.Add(iColumn, control)
            Next
            ' Hashtable.Add throws on a duplicate key, so m_shapeToControl must not already hold
            ' this page index. Loading runs once per view.
            m_shapeToControl.Add(i, fileControlNames)
            If filePage.Name = "" Then
                'OK, this is a saved file from a previous version.  Now we set a page name.
                Dim pn As Integer
                pn = i + 1
                filePage.Name = rm.GetString("Page") & " " & CStr(pn)
            End If
        Next i

        ' If the first page cannot be shown, the form is closed without saving.
        If Not GotoPage(PageType.FirstPage, False) Then
            MFDMsgBox(rm.GetString("Err_LoadFormLoadPD"), MsgBoxStyle.OkOnly)
            Dirty = False
            Close()
            Return False
        End If

        'Set grid and snap using stored form attributes
        m_bShowGrid = PDCtl.ShowGrid
        m_bShowGuidelines = PDCtl.ShowGuidelines
        m_bSnapGrid = PDCtl.SnapToGrid
        m_bShowRuler = PDCtl.ShowHorizontalRuler

        RefreshFieldList(Nothing)
        ZoomComboBox.Text = CStr(m_zoom) & " %"

        m_filename = filename
        Dirty = False

        'Set to False here.  It will be monitored once the form is drawn.
        PDCtl.Modified = False

        ' Recovered autosave files are kept out of the recent-file list and the last-opened
        ' folder.
        If Not bAutosaveRecovery Then
            RegMgr.AddMRUFilename(filename)
            RegMgr.WriteDir("OpenForm", filename)
        End If

        Cursor.Current = Cursors.Default

        Return True

    End Function
    ''' <summary>
    ''' Moves the open Visual Studio temp project to the folder and solution names for the new form
    ''' ID. Errors are logged, and the launched flag stays set.
    ''' </summary>
    Private Sub FixFormIDIssues(strOldFormID As String)
        'If the Form ID was changed, make sure that everything is OK.
        'First, fix VS.Net-related issues.
        If _VSNetLaunched Then
            Try
                Dim strTemp As String
                Dim strDeleteDir As String

                strTemp = Path.Combine(Path.GetTempPath, "VSNet_" & strOldFormID)
                strDeleteDir = Path.Combine(Path.GetTempPath, "VSNet_" & m_form.FormID)
                ' Directory.Move fails if the destination exists, so any old folder for the new ID
                ' is deleted first.
                If Directory.Exists(strDeleteDir) Then Directory.Delete(strDeleteDir, True)

                Directory.Move(strTemp, strDeleteDir)
                File.Move(Path.Combine(strDeleteDir, "MFDProject_" & strOldFormID & ".sln"), Path.Combine(strDeleteDir, "MFDProject_" & m_form.FormID & ".sln"))
                File.Move(Path.Combine(strDeleteDir, "MFDProject_" & strOldFormID & ".suo"), Path.Combine(strDeleteDir, "MFDProject_" & m_form.FormID & ".suo"))
                ' With the flag kept set, RepackageVSNetProject packs this folder under the new
                ' ID, and the next launch reuses it.
                _VSNetLaunched = True
            Catch ex As Exception
                DumpException(ex)
            End Try
        End If

        If _VSNetLaunchedWM Then
            Try
                Dim strTempWM As String
                Dim strDeleteDirWM As String

                strTempWM = Path.Combine(Path.GetTempPath, "VSNetWM_" & strOldFormID)
                strDeleteDirWM = Path.Combine(Path.GetTempPath, "VSNetWM_" & m_form.FormID)
                If Directory.Exists(strDeleteDirWM) Then Directory.Delete(strDeleteDirWM, True)

                Directory.Move(strTempWM, strDeleteDirWM)
                File.Move(Path.Combine(strDeleteDirWM, "MFDProjectWM_" & strOldFormID & ".sln"), Path.Combine(strDeleteDirWM, "MFDProjectWM_" & m_form.FormID & ".sln"))
                File.Move(Path.Combine(strDeleteDirWM, "MFDProjectWM_" & strOldFormID & ".suo"), Path.Combine(strDeleteDirWM, "MFDProjectWM_" & m_form.FormID & ".suo"))
                _VSNetLaunchedWM = True
            Catch ex As Exception
                DumpException(ex)
            End Try
        End If
    End Sub
    Public Function FormProperties() As Boolean

        Dim dlg As MFFormProp
        Dim frmPage As MFFormPage
        Dim i As Integer
        Dim currentPage As Integer
        Dim strOldFormID As String
        Dim bOldCustomPageSize As Boolean
        Dim oldX As Single, oldY As Single

        dlg = New MFFormProp

        'Check if form ID is changed in this routine.  If it is, need to fix 
        '   VS.Net issues.
        strOldFormID = m_form.FormID

        'Load current form values into dialog
        dlg.LoadFormValues(m_form, Me)

        'Invoke dialog
        If dlg.ShowDialog() = DialogResult.Cancel Then
            ' Cancel leaves the form and Dirty unchanged.
            Return False
        End If

        ' The old size values are captured before SaveFormValues writes the dialog's values into
        ' the form.
        bOldCustomPageSize = m_form.CustomPageSize
        oldX = m_form.CustomWidth
        oldY = m_form.CustomHeight

        dlg.SaveFormValues(m_form)

        ' The ID is compared after the dialog values are saved, so only a real change moves the
        ' temp projects.
        If m_form.FormID <> strOldFormID Then
            FixFormIDIssues(strOldFormID)
        End If

        i = 0
        currentPage = m_form.PageNum
        ' Every page is visited to apply the new size. i tracks the page index alongside the
        ' enumeration, and the original page is shown again afterwards.
        If m_form.CustomPageSize <> bOldCustomPageSize Then
            For Each frmPage In m_form.Pages
                GotoPage(i, False)
                SetPageSize(m_PDCtls(CInt(i)))
                i += 1
            Next
            GotoPage(currentPage, False)
        ElseIf m_form.CustomPageSize And Not (m_form.CustomWidth = oldX And m_form.CustomHeight = oldY) Then
            'only need to reset the pages if the custom size changed.  No need to reset if it
            '   is not a custom page size.
            For Each frmPage In m_form.Pages
                GotoPage(i, False)
                SetPageSize(m_PDCtls(CInt(i)))
                i += 1
            Next
            GotoPage(currentPage, False)
        End If
        Dirty = True

        SetWindowTitle()

        Return True

    End Function
    Private Function LaunchVSNet(bWindowsMobile As Boolean) As Boolean

        'PURPOSE: This function takes a current form and creates a
        '   script project out of it by writing out the script project files
        '   and scripts into a temporary directory and then
        '   launching Visual Studio (if installed) of the FormScript.vb file.
        'INPUT: bWindowsMobile - True to creating Windows Mobile Project, False
        '                  to create Windows Desktop project.
        'RETURN: True if operation succeeds, else False

        Dim vsPath As String
        Dim vsSln As String
        Dim ssSln As String
        Dim ssDBSln As String
        Dim vsVbproj As String
        Dim strFile As String
        Dim sw As TextWriter
        Dim devEnvProc As Process
        Dim s As String
        Dim f As String

        devEnvProc = Nothing

        ' Visual Studio 2013 or 2015 must be registered. Registry checks for other versions are
        ' not used here.
        If (Not VS2015Installed()) And Not VS2013Installed() Then
            Globals.MFDMsgBox(rm.GetString("Err_VisualStudio20132015NotInstalled"), MsgBoxStyle.Information, "Visual Studio not installed")
            Return False
        End If

        'Create directory to put the project into
        If Not bWindowsMobile Then
            vsPath = Path.Combine(Path.GetTempPath, "VSNet_" & m_form.FormID)
        Else
            vsPath = Path.Combine(Path.GetTempPath, "VSNetWM_" & m_form.FormID)
        End If

        'Try to find an instance where the main window shows this form's ID.
        '   If there is, use it to launch the project.  If not replace the
        '   solution and launch a new development project.
        Try
            Dim p As Process
            ' If several devenv processes match, the last one found is used.
            For Each p In Process.GetProcesses
                If String.Compare(p.ProcessName, "devenv", True) = 0 Then
                    If Not bWindowsMobile Then
                        If (p.MainWindowTitle.ToLower.IndexOf("mfdproject_" & m_form.FormID.ToLower) > -1) Then
                            devEnvProc = p
                        End If
                    Else
                        If (p.MainWindowTitle.ToLower.IndexOf("mfdprojectwm_" & m_form.FormID.ToLower) > -1) Then
                            devEnvProc = p
                        End If
                    End If
                End If
            Next

            ' The watcher is paused while the project files are regenerated below, so these writes
            ' do not raise VSNetFileChanged. It is re-enabled after the files are in place.
            If Not bWindowsMobile Then
                If _VSNetFSW IsNot Nothing Then _VSNetFSW.EnableRaisingEvents = False
            Else
                If _VSNetFSWWM IsNot Nothing Then _VSNetFSWWM.EnableRaisingEvents = False
            End If

            'Destinations for file copies. 
            vsSln = ""
            ssSln = ""

            ' If the temp folder was removed, the launched flag is cleared so the stored project
            ' is unpacked again.
            If Not Directory.Exists(vsPath) Then
                If Not bWindowsMobile Then
                    _VSNetLaunched = False
                Else
                    _VSNetLaunchedWM = False
                End If
            End If

            'Unless the project was launched before and no .Net files have been changed,
            '   unzip the project files into the project directory
            If (Not bWindowsMobile And Not _VSNetLaunched) Or (bWindowsMobile And Not _VSNetLaunchedWM) Then
                Dim bContainsFiles As Boolean

                'Try to delete additional files that may not be part of the solution
                '   configuration.  This may happen is user updates files and resubmits
                '   their form for a second time.  The .suo file at times also doesn't
                '   open correctly if the solution file and suo names don't match the 
                '   project identifier.  Files will be renamed later in code.
                Directory.CreateDirectory(vsPath)
                For Each s In Directory.GetDirectories(vsPath)
                    Directory.Delete(s, True)
                Next
                For Each f In Directory.GetFiles(vsPath)
                    File.Delete(f)
                Next

                'Try to unzip the project files stored with the form.  If they
                '   contain no files, replace them with a new script project
                '   and unzip again.
                If Not bWindowsMobile Then
                    If m_form.ScriptProject Is Nothing Then m_form.ScriptProject = New MFScriptProject
                Else
                    If m_form.ScriptProjectWM Is Nothing Then m_form.ScriptProjectWM = New MFScriptProject(True)
                End If
                bContainsFiles = False
                ' If the stored archive yields no files, it is replaced by a new empty script
                ' project and unpacked a second time.
                UnZipVSFiles(vsPath, bWindowsMobile, bContainsFiles)
                If Not bContainsFiles Then
                    If Not bWindowsMobile Then
                        m_form.ScriptProject = New MFScriptProject
                    Else
                        m_form.ScriptProjectWM = New MFScriptProject(True)
                    End If
                    UnZipVSFiles(vsPath, bWindowsMobile, bContainsFiles)
                End If

                'Rename the solution and suo files using the form identifier
                '   to be examined later.
                If Not bWindowsMobile Then
                    vsSln = Path.Combine(vsPath, "MFDProject.suo")
                    ssSln = Path.Combine(vsPath, "MFDProject_" & m_form.FormID & ".suo")
                    If File.Exists(vsSln) Then File.Move(vsSln, ssSln)

                    vsSln = Path.Combine(vsPath, "MFDProject.sln")
                    ssSln = Path.Combine(vsPath, "MFDProject_" & m_form.FormID & ".sln")
                    If File.Exists(vsSln) Then File.Move(vsSln, ssSln)

                Else
                    vsSln = Path.Combine(vsPath, "MFDProjectWM.suo")
                    ssSln = Path.Combine(vsPath, "MFDProjectWM_" & m_form.FormID & ".suo")
                    If File.Exists(vsSln) Then File.Move(vsSln, ssSln)

                    vsSln = Path.Combine(vsPath, "MFDProjectWM.sln")
                    ssSln = Path.Combine(vsPath, "MFDProjectWM_" & m_form.FormID & ".sln")
                    If File.Exists(vsSln) Then File.Move(vsSln, ssSln)

                End If
            Else
                If Not bWindowsMobile Then
                    ssSln = Path.Combine(vsPath, "MFDProject_" & m_form.FormID & ".sln")
                Else
                    ssSln = Path.Combine(vsPath, "MFDProjectWM_" & m_form.FormID & ".sln")
                End If
            End If

            If Not bWindowsMobile Then
                vsVbproj = Path.Combine(vsPath, "MFDProject.vbproj")
            Else
                vsVbproj = Path.Combine(vsPath, "MFDProjectWM.vbproj")
            End If

            ' This runs even when the project was launched before, so a deleted .vbproj is
            ' restored from the form.
            If Not File.Exists(vsVbproj) Then
                Dim bContainsFiles As Boolean
                'unzip project to directory

                ' Try to unzip the project files stored with the form.  If they
                '   contain no files, replace them with a new script project
                '   and unzip again.
                bContainsFiles = False
                UnZipVSFiles(vsPath, bWindowsMobile, bContainsFiles)
                If Not bContainsFiles Then
                    If Not bWindowsMobile Then
                        m_form.ScriptProject = New MFScriptProject
                    Else
                        m_form.ScriptProjectWM = New MFScriptProject(True)
                    End If
                    UnZipVSFiles(vsPath, bWindowsMobile, bContainsFiles)
                End If
            End If

            'Try out to complete project with currently available libraries.
            'Currently does not support additional components that customer may 
            '    add.
            InsertMFDReferences(vsVbproj, vsPath, bWindowsMobile)

            'Write out the form script project and script file
            strFile = Path.Combine(vsPath, "FormScript.vb")
            ' File.CreateText overwrites FormScript.vb. The form's script therefore replaces
            ' whatever the folder held for that file at every launch.
            sw = File.CreateText(strFile)
            If Not bWindowsMobile Then
                sw.Write(m_form.Script.Source)
            Else
                sw.Write(m_form.ScriptWM.Source)
            End If
            sw.Close()

            If Not bWindowsMobile Then
                'Creates a project file that flags the test form's /mft and /w$h$ commandlines:
                Dim strTmp As String

                strFile = Path.Combine(vsPath, "MFDProject.vbproj.user")
                sw = File.CreateText(strFile)
                sw.WriteLine("<Project xmlns=" & ControlChars.Quote & "http://schemas.microsoft.com/developer/msbuild/2003" & ControlChars.Quote & ">")
                sw.WriteLine("  <PropertyGroup Condition=" & ControlChars.Quote & " '$(Configuration)|$(Platform)' == 'Debug|AnyCPU' " & ControlChars.Quote & ">")
                sw.WriteLine("    <StartAction>Program</StartAction>")
                sw.WriteLine("    <StartProgram>" & Path.GetDirectoryName(Application.ExecutablePath) & "\DesignerTestForm.exe</StartProgram>")
                strTmp = FileName
                If strTmp <> "" Then
                    'If there is an MFD file, replace it with an MFT.
                    strTmp = Regex.Replace(strTmp, "\.mfd", ".mft", RegexOptions.IgnoreCase)
                End If
                Dim h As Single, w As Single
                'always create a landscape-orientation build.  tester will turn form on it's side if it landscape
                If CType(PDCtl.ActivePage, POLARDRAW20Lib.IPDPage).Landscape Then
                    ' Page sizes are in twips, 1440 per inch. For example, 12240 x 15840 gives 8.5
                    ' x 11.
                    h = CType(PDCtl.ActivePage, POLARDRAW20Lib.IPDPage).Height / 1440
                    w = CType(PDCtl.ActivePage, POLARDRAW20Lib.IPDPage).Width / 1440
                Else
                    h = CType(PDCtl.ActivePage, POLARDRAW20Lib.IPDPage).Width / 1440
                    w = CType(PDCtl.ActivePage, POLARDRAW20Lib.IPDPage).Height / 1440
                End If
                sw.WriteLine("    <StartArguments>-mft " & ControlChars.Quote & strTmp & ControlChars.Quote & " -w " & CStr(h) & " -h " & CStr(w) & " -script_assembly " & ControlChars.Quote & vsPath & "\bin\debug\MFDProject.dll" & ControlChars.Quote & " -script_namespace " & ControlChars.Quote & "MFDProject" & ControlChars.Quote & "</StartArguments>")
                sw.WriteLine("  </PropertyGroup>")
                sw.WriteLine("</Project>")
                sw.Close()
            End If

            'Modify filenames to contain the latest filename for Form ID if
            '    the file(s) contain an out-of-date ID.
            For Each s In Directory.GetFiles(vsPath, "*.sln")
                ' Only the first .sln with a different name is renamed. File.Move throws if ssSln
                ' already exists, and the Catch below then returns False.
                If s <> ssSln Then
                    File.Move(s, ssSln)
                    Exit For
                End If
            Next

            ' For example, "...\MFDProject_A1.sln" gives "...\MFDProject_A1.suo".
            ssDBSln = ssSln.Replace(".sln", ".suo")
            For Each f In Directory.GetFiles(vsPath, "*.suo")
                ' ".docstates.suo" files are skipped so they are never taken as the solution
                ' options file.
                If Not f.Contains(".docstates.suo") Then
                    If f <> ssDBSln Then
                        ' The target is deleted first because File.Move does not overwrite an
                        ' existing file.
                        If File.Exists(ssDBSln) Then File.Delete(ssDBSln)
                        File.Move(f, ssDBSln)
                        Exit For
                    End If
                End If
            Next

            'Set file watcher to detect filechanges
            If Not bWindowsMobile Then
                If _VSNetFSW Is Nothing Then
                    _VSNetFSW = New FileSystemWatcher(vsPath)
                    AddHandler _VSNetFSW.Changed, AddressOf VSNetFileChanged
                    AddHandler _VSNetFSW.Renamed, AddressOf VSNetFileChanged
                Else
                    _VSNetFSW.Path = vsPath
                End If
                _VSNetFSW.EnableRaisingEvents = True
            Else
                If _VSNetFSWWM Is Nothing Then
                    _VSNetFSWWM = New FileSystemWatcher(vsPath)
                    AddHandler _VSNetFSWWM.Changed, AddressOf VSNetFileChanged
                    AddHandler _VSNetFSWWM.Renamed, AddressOf VSNetFileChanged
                Else
                    _VSNetFSWWM.Path = vsPath
                End If
                _VSNetFSWWM.EnableRaisingEvents = True
            End If

            'If the Visual Studio app. is running, switch to that.  If not,
            '   launch it.
            If devEnvProc Is Nothing Then
                ' Starting the .sln path opens it with the application associated with that file
                ' type.
                Process.Start(ssSln)
            Else
                AppActivate(devEnvProc.Id)
            End If

            ' The flag is set only after every step succeeded. If anything throws, the flag keeps
            ' its previous value.
            If Not bWindowsMobile Then
                _VSNetLaunched = True
            Else
                _VSNetLaunchedWM = True
            End If

            Return True

        Catch ex As Exception
            DumpException(ex)
            Return False
        End Try

    End Function

    Private Function VS2008Installed() As Boolean
        Dim strVSAppID As String
        ' Registry.GetValue returns Nothing when the key is missing, and the "None" default when
        ' the value is missing. Both count as not installed.
        strVSAppID = CStr(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\VisualStudio\9.0", "ApplicationID", "None"))
        If strVSAppID = Nothing Then
            Return False
        End If
        If strVSAppID = "None" Then
            Return False
        End If
        Return True
    End Function
    Private Function VS2013Installed() As Boolean
        Dim strVSAppID As String
        strVSAppID = CStr(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\VisualStudio\12.0", "ApplicationID", "None"))
        If strVSAppID = Nothing Then
            Return False
        End If
        If strVSAppID = "None" Then
            Return False
        End If
        Return True
    End Function
    Private Function VS2015Installed() As Boolean
        Dim strVSAppID As String
        strVSAppID = CStr(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\VisualStudio\14.0", "ApplicationID", "None"))
        If strVSAppID = Nothing Then
            Return False
        End If
        If strVSAppID = "None" Then
            Return False
        End If
        Return True
    End Function
    Private Function UnZipVSFiles(strPath As String, bWindowsMobile As Boolean, ByRef bContainsFiles As Boolean) As Boolean

        Dim fz As ICSharpCode.SharpZipLib.Zip.FastZip
        Dim strTempFile As String
        Dim fs As FileStream

        fz = New ICSharpCode.SharpZipLib.Zip.FastZip

        ' The archive is written inside the target folder and deleted after extraction, so it is
        ' not counted in the file check below. FileMode.Create truncates any leftover archive.
        strTempFile = Path.Combine(strPath, "MFDProject.zip")
        Try
            fs = File.Open(strTempFile, FileMode.Create, FileAccess.Write, FileShare.ReadWrite)
            If Not bWindowsMobile Then
                fs.Write(m_form.ScriptProject.Data, 0, m_form.ScriptProject.Data.Length)
            Else
                fs.Write(m_form.ScriptProjectWM.Data, 0, m_form.ScriptProjectWM.Data.Length)
            End If
            fs.Close()
            ExtractZipWithinFolder(strTempFile, strPath)
            File.Delete(strTempFile)
            Dim di As DirectoryInfo
            di = New DirectoryInfo(strPath)
            ' Only files directly in the folder are counted. A stored project that holds only
            ' subfolders reports no files.
            If di.GetFiles().Length = 0 Then
                bContainsFiles = False
            Else
                bContainsFiles = True
            End If
        Catch ex As Exception
            If fs IsNot Nothing Then fs.Close()
            ' On failure bContainsFiles keeps the caller's value. Callers set it to False first,
            ' so they fall back to a fresh project.
            Return False
        End Try

        Return True

    End Function
    Private Shared Sub ExtractZipWithinFolder(zipFileName As String, targetDir As String)
        ' The base path ends with a separator so the prefix test below cannot match a sibling
        ' folder. For example, an entry resolving into "VSNet_123" must not pass as inside
        ' "VSNet_12".
        Dim baseDir As String = Path.GetFullPath(targetDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim zf As New ICSharpCode.SharpZipLib.Zip.ZipFile(zipFileName)
        Try
            For Each entry As ICSharpCode.SharpZipLib.Zip.ZipEntry In zf
                Dim entryPath As String = Path.GetFullPath(Path.Combine(baseDir, entry.Name.Replace("/"c, Path.DirectorySeparatorChar)))
                ' Entries whose resolved path falls outside the target folder, such as names
                ' containing "..\", are skipped without an error.
                If Not entryPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then Continue For
                If entry.IsDirectory Then
                    Directory.CreateDirectory(entryPath)
                ElseIf entry.IsFile Then
                    Directory.CreateDirectory(Path.GetDirectoryName(entryPath))
                    ' Using closes both streams for each entry even if the copy throws. The
                    ' Finally below closes the archive.
                    Using input As Stream = zf.GetInputStream(entry), output As FileStream = File.Create(entryPath)
                        input.CopyTo(output)
                    End Using
                End If
            Next
        Finally
            zf.Close()
        End Try
    End Sub
    Private Sub RepackageVSNetProject()
        Try
            'If VSNet was launched run through this logic.
            If _VSNetLaunched Then
                Dim strTempDir As String

                ' Build output in bin and obj is deleted before zipping, so it is not stored in
                ' the form.
                strTempDir = Path.Combine(Path.GetTempPath, "VSNet_" & m_form.FormID)
                If Directory.Exists(strTempDir) Then
                    'Now delete all of the Bin and Obj directories that were generated by building the project
                    If Directory.Exists(Path.Combine(strTempDir, "bin")) Then Directory.Delete(Path.Combine(strTempDir, "bin"), True)
                    If Directory.Exists(Path.Combine(strTempDir, "obj")) Then Directory.Delete(Path.Combine(strTempDir, "obj"), True)

                    'If this dir isn't removed and VSNet is reopened, it will delete the contents
                    'and flag a warning.  Clean up VSNet directories.
                    Dim f As ICSharpCode.SharpZipLib.Zip.FastZip
                    Dim tempFile As String

                    f = New ICSharpCode.SharpZipLib.Zip.FastZip
                    ' GetTempFileName creates an empty file. It is deleted so CreateZip writes a
                    ' new archive under that name.
                    tempFile = Path.GetTempFileName()
                    If File.Exists(tempFile) Then File.Delete(tempFile)
                    ' The zip is recursive with an empty filter, so every remaining file and
                    ' subfolder is packed.
                    f.CreateZip(tempFile, strTempDir, True, "")

                    m_form.ScriptProject.LoadData(tempFile)
                    File.Delete(tempFile)
                End If
            End If

            If _VSNetLaunchedWM Then
                Dim strTempDirWM As String

                strTempDirWM = Path.Combine(Path.GetTempPath, "VSNetWM_" & m_form.FormID)
                If Directory.Exists(strTempDirWM) Then
                    'Now delete all of the Bin and Obj directories that were generated by building the project
                    If Directory.Exists(Path.Combine(strTempDirWM, "bin")) Then Directory.Delete(Path.Combine(strTempDirWM, "bin"), True)
                    If Directory.Exists(Path.Combine(strTempDirWM, "obj")) Then Directory.Delete(Path.Combine(strTempDirWM, "obj"), True)

                    'If this dir isn't removed and VSNet is reopened, it will delete the contents
                    'and flag a warning.  Clean up VSNet directories.
                    Dim f As ICSharpCode.SharpZipLib.Zip.FastZip
                    Dim tempFile As String

                    f = New ICSharpCode.SharpZipLib.Zip.FastZip
                    tempFile = Path.GetTempFileName()
                    If File.Exists(tempFile) Then File.Delete(tempFile)
                    f.CreateZip(tempFile, strTempDirWM, True, "")

                    m_form.ScriptProjectWM.LoadData(tempFile)
                    File.Delete(tempFile)
                End If
            End If
        Catch ex As Exception
            DumpException(ex)
        End Try

    End Sub
End Class
