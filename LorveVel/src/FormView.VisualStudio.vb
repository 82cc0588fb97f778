' Links a form's scripts to Visual Studio projects and handles several page and shape commands of
' the form designer. InsertMFDReferences writes the references of the desktop or mobile script
' into a .vbproj. VSNetFileChanged reads edits back: a changed FormScript.vb replaces the script
' source, and a changed project file rebuilds the reference list from its Reference items. The two
' methods form a round trip that relies on the HintPath and Private elements. EditScript uses the
' ScriptEditor registry value to choose between the built-in editor and Visual Studio, and
' StartVisualStudio lets the built-in editor hand the script over. The remaining methods move
' between pages, rebuild the status bar, edit the tab order, and group or center shapes on PDCtl.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports POLARDRAW20Lib
Imports TalroVel.MiForms.MiFormsComponent
Imports TalroVel.MiForms.Schema
Imports TalroVel.MiForms.Schema.FieldTemplate
Imports TalroVel.MiForms.Designer.Utilities
Imports TalroVel.MiForms.Designer.DefaultToolbar

Imports System.IO
Imports System.Text

Imports System.Collections
Imports TalroVel.MiForms.Server.ServerInterface
Imports System.Xml
Imports System.IO.IsolatedStorage
Imports System.Reflection
Imports System.Threading
Imports Microsoft.Win32

Partial Public Class FormView
    Inherits System.Windows.Forms.Form

#Region " Global Variable Declaration "
#End Region


    ''' <summary>
    ''' Rewrites the first ItemGroup that holds a Reference. Afterwards it lists the references of
    ''' m_form.Script, or of m_form.ScriptWM when bWM is True, plus the component assembly for that
    ''' platform, and the file is saved in place. Embedded reference bytes are written into
    ''' strTempPath. Errors are logged and dumped but not rethrown, so the caller gets no failure
    ''' signal and the closing log line is written either way.
    ''' </summary>
    Private Sub InsertMFDReferences(ByVal strProjectFilename As String, ByVal strTempPath As String, bWM As Boolean)
        Dim prjDocument As System.Xml.XmlDocument = New XmlDocument()
        Dim refnode As XmlNode = Nothing
        Dim references As ArrayList = New ArrayList()

        Globals.LogLine("Inserting script references into the VS project file...")

        Try
            prjDocument.Load(strProjectFilename)
            Dim projectXmlDoc As XmlElement = prjDocument.DocumentElement
            ' Only direct children of the root are scanned. An ItemGroup without a Reference child
            ' is left untouched and the scan moves on.
            For Each child As XmlNode In projectXmlDoc.ChildNodes
                If (String.Compare(child.Name, "ItemGroup", True) = 0) Then
                    For Each u As XmlNode In child.ChildNodes
                        If (String.Compare(u.Name, "Reference", True) = 0) Then
                            ' The clone is stripped of its attributes and children and becomes an
                            ' empty Reference element. It serves as the template for every item
                            ' written below, so each new item keeps the original element name and
                            ' namespace.
                            refnode = u.Clone()
                            refnode.RemoveAll()
                            ' Everything in this ItemGroup is removed, not only Reference items.
                            ' The inner loop exits at once, so the emptied child list is not
                            ' walked further.
                            child.RemoveAll()

                            Globals.LogLine("Successfully removed existing references from the VS project file")

                            Exit For
                        End If
                    Next

                    ' refnode is set only when this ItemGroup held a Reference. It is cleared
                    ' afterwards and the outer loop ends, so at most one ItemGroup is rewritten.
                    If (Not refnode Is Nothing) Then
                        'Insert the proper references
                        If (bWM = False) Then
                            references = m_form.Script.References
                            Globals.LogLine("[FormView.InsertMFDReferences] Adding MFD Script references")
                        Else
                            references = m_form.ScriptWM.References
                            Globals.LogLine("[FormView.InsertMFDReferences] Adding MFD Script Windows Mobile references")
                        End If

                        ' Each reference becomes one item whose Include is the bare AssemblyName.
                        ' Every item is appended, mscorlib included. mscorlib, and references with
                        ' neither bytes nor a path, get no HintPath.
                        For Each ref As MFScriptReference In references
                            Dim refItemNode As XmlNode = refnode.Clone()
                            Dim propIncludeAttribute As XmlAttribute = prjDocument.CreateAttribute("Include")
                            propIncludeAttribute.InnerText = ref.AssemblyName
                            refItemNode.Attributes.Append(propIncludeAttribute)

                            ' References that carry DLL bytes are written with Private True. When
                            ' the project changes, VSNetFileChanged reads that value back as a cue
                            ' to call ReadDLL on the HintPath.
                            If (Not ref.DLL Is Nothing) Then
                                Dim destpath As String

                                ' An AutoUpdate reference points at its stored FullPath. The
                                ' existence check only logs; it does not stop the HintPath from
                                ' being written.
                                If (ref.AutoUpdate) Then
                                    destpath = ref.FullPath

                                    If (System.IO.File.Exists(destpath)) Then
                                        Globals.LogLine("Found " & ref.AssemblyName & ", " & destpath)
                                    Else
                                        Globals.LogLine("Could not find " & ref.AssemblyName & ", " & destpath)
                                    End If
                                Else 'Embedded
                                    'Write out the ref data
                                    destpath = IO.Path.Combine(strTempPath, ref.DLLName)
                                    ' Embedded bytes go to strTempPath under DLLName, replacing
                                    ' any file already there (FileMode.Create), so the project
                                    ' builds against the copy stored in the form.
                                    Globals.LogLine("Writing " & ref.AssemblyName & " to " & destpath)

                                    Using wr As New System.IO.FileStream(destpath, IO.FileMode.Create, FileAccess.Write)
                                        wr.Write(ref.DLL, 0, ref.DLL.Length)
                                        wr.Close()
                                    End Using
                                End If

                                Dim refHintPathNode As XmlNode = prjDocument.CreateElement("HintPath")
                                refHintPathNode.InnerText = destpath
                                refItemNode.AppendChild(refHintPathNode)

                                Dim refPrivateNode As XmlNode = prjDocument.CreateElement("Private")
                                refPrivateNode.InnerText = "True"
                                refItemNode.AppendChild(refPrivateNode)

                                Globals.LogLine("Successfully added non-GAC reference " & ref.AssemblyName)
                            ElseIf (ref.AssemblyName <> "mscorlib") Then
                                ' A path without bytes gets Private False, which VSNetFileChanged
                                ' reads back as a path-only reference and does not load. With no
                                ' path, the item stays a bare Include resolved from the GAC.
                                If (Not String.IsNullOrEmpty(ref.FullPath)) Then
                                    Dim refHintPathNode As XmlNode = prjDocument.CreateElement("HintPath")
                                    refHintPathNode.InnerText = ref.FullPath
                                    refItemNode.AppendChild(refHintPathNode)

                                    Dim refPrivateNode As XmlNode = prjDocument.CreateElement("Private")
                                    refPrivateNode.InnerText = "False"
                                    refItemNode.AppendChild(refPrivateNode)

                                    Globals.LogLine("Successfully added non-GAC, non-Embedded reference " & ref.AssemblyName)
                                Else
                                    Globals.LogLine("Successfully added GAC reference " & ref.AssemblyName)
                                    'No need to add GAC reference
                                End If
                            End If

                            'Add item to project
                            child.AppendChild(refItemNode)
                        Next

                        'Add the reference to MFD
                        If (bWM = False) Then
                            Globals.LogLine("Adding reference to TalroVel.MiForms.MiFormsComponent")
                        Else
                            Globals.LogLine("Adding reference to TalroVel.MiForms.MiFormsComponentWM")
                        End If
                        ' The component reference reuses the template and is added after the
                        ' script references. VSNetFileChanged skips it by name, so it never enters
                        ' the script's reference list.
                        Dim miFormsRefNode As XmlNode = refnode.Clone()
                        Dim includeAttribute As XmlAttribute = prjDocument.CreateAttribute("Include")
                        If (bWM = False) Then
                            includeAttribute.InnerText = "TalroVel.MiForms.MiFormsComponent, " & " Culture=neutral, " & "processorArchitecture=MSIL"
                        Else
                            ' Only the mobile Include carries a version, taken from the running
                            ' application's ProductVersion. The desktop Include has no Version
                            ' part.
                            includeAttribute.InnerText = "TalroVel.MiForms.MiFormsComponentWM, " & "Version=" & Application.ProductVersion.ToString & ", " & "Culture=neutral, " & "processorArchitecture=MSIL"
                        End If
                        miFormsRefNode.Attributes.Append(includeAttribute)

                        Dim mfdRefPathHintNode As XmlNode = prjDocument.CreateElement("HintPath")
                        If (bWM = False) Then
                            ' Both hint paths point at the component DLL in the folder of the
                            ' running executable.
                            mfdRefPathHintNode.InnerText = IO.Path.GetDirectoryName(Application.ExecutablePath) & "\TalroVel.MiForms.MiFormsComponent.dll"
                        Else
                            mfdRefPathHintNode.InnerText = IO.Path.GetDirectoryName(Application.ExecutablePath) & "\TalroVel.MiForms.MiFormsComponentWM.dll"
                        End If
                        miFormsRefNode.AppendChild(mfdRefPathHintNode)

                        child.AppendChild(miFormsRefNode)
                        If (bWM = False) Then
                            Globals.LogLine("Successfully added reference to TalroVel.MiForms.MiFormsComponent")
                        Else
                            Globals.LogLine("Successfully added reference to TalroVel.MiForms.MiFormsComponentWM")
                        End If

                        refnode = Nothing
                        Exit For
                    End If
                End If
            Next

            ' The save has to come first, because the xmlns cleanup below works on the serialized
            ' file rather than on the DOM.
            prjDocument.Save(strProjectFilename)

            'Read the file and strip the empty xmlns attributes
            'sbProjectFileText has to be complete, because the project file 
            'may contain special characters (é,û,è,°,Î,Ç, etc)

            Dim sr As New StreamReader(strProjectFilename)
            Dim sbProjectFileText As New StringBuilder(sr.ReadToEnd)
            sr.Close()

            ' Elements made with CreateElement have no namespace, so under the project root's
            ' default namespace the DOM writes them with an empty xmlns. Removing that text lets
            ' them fall back into the root's namespace when the file is read again.
            sbProjectFileText = sbProjectFileText.Replace(" xmlns=""""", String.Empty)

            Dim sw As New StreamWriter(strProjectFilename)
            sw.Write(sbProjectFileText)
            sw.Close()


        Catch e As Exception
            Globals.LogLine("[InsertMFDReferences] Failure. Details: " & e.Message)
            Utils.DumpException(e)
        End Try

        Globals.LogLine("Inserted script references into the VS project.")
    End Sub
    ''' <summary>
    ''' FileSystemWatcher handler that pulls changes made in Visual Studio back into m_form. A
    ''' FormScript.vb change replaces the script source; a change to MFDProject.vbproj or
    ''' MFDProjectWM.vbproj rebuilds that script's reference list. Names are matched
    ''' case-insensitively by prefix, so any file whose name merely begins with one of these also
    ''' triggers a reload of the real file in the same folder.
    ''' </summary>
    Private Sub VSNetFileChanged(ByVal source As Object, ByVal e As System.IO.FileSystemEventArgs)
        Dim strProjFilePath As String = ""
        If e.Name.ToLower.StartsWith("formscript.vb") Then
            Dim folderPath As String = Path.GetDirectoryName(e.FullPath)
            Dim scriptPath As String = Path.Combine(folderPath, "FormScript.vb")

            Dim bUpdated As Boolean = False
            Dim nAttempts As Integer = 0
            ' The editor may still hold the file while saving, so the read is retried up to 100
            ' times with 100 ms pauses, about ten seconds in all. FileShare.ReadWrite lets the
            ' read proceed while another process keeps the file open for writing.
            While nAttempts < 100 And Not bUpdated
                Try
                    Dim b() As Byte
                    Using fs As FileStream = File.Open(scriptPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        ' For a zero-length file the array is sized to nothing and the source
                        ' becomes an empty string.
                        ReDim b(fs.Length - 1)
                        fs.Read(b, 0, fs.Length)
                    End Using
                    Dim strCode As String = System.Text.Encoding.UTF8.GetString(b)
                    ' The mobile script is chosen when the full path contains vsnetwm anywhere, in
                    ' any case. This test goes by folder path, while the project-file branch below
                    ' goes by file name.
                    If e.FullPath.ToLower.IndexOf("vsnetwm") = -1 Then
                        m_form.Script.Source = strCode
                    Else
                        m_form.ScriptWM.Source = strCode
                    End If
                    bUpdated = True
                Catch
                    nAttempts += 1
                    Thread.Sleep(100)
                End Try
            End While
            ' This branch leaves strProjFilePath empty, so the project section below is skipped
            ' for script changes.
            If bUpdated Then
                System.Console.WriteLine("Updating script from VS.Net succeeded, retries: " & nAttempts)
            Else
                System.Console.WriteLine("Updating script from VS.Net failed")
            End If

        ElseIf e.Name.ToLower.StartsWith("mfdproject.vbproj") Then
            ' Only the fixed names MFDProject.vbproj and MFDProjectWM.vbproj are reloaded. The
            ' name also decides whose references are replaced.
            strProjFilePath = "MFDProject.vbproj"
        ElseIf e.Name.ToLower.StartsWith("mfdprojectwm.vbproj") Then
            strProjFilePath = "MFDProjectWM.vbproj"
        End If

        If strProjFilePath <> "" Then 'modified project file

            'look for reference items, load them in references array
            Dim folderPath As String = Path.GetDirectoryName(e.FullPath)
            Dim strProjectFilename As String = Path.Combine(folderPath, strProjFilePath)

            Dim bUpdated As Boolean = False
            Dim nAttempts As Integer = 0
            While nAttempts < 10 And Not bUpdated
                Try
                    Dim b() As Byte
                    Using fs As FileStream = File.Open(strProjectFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                        ReDim b(fs.Length - 1)
                        fs.Read(b, 0, fs.Length)
                    End Using
                    Dim strXML As String = System.Text.Encoding.UTF8.GetString(b)
                    ' UTF8.GetString keeps a byte-order mark as a leading character, which LoadXml
                    ' rejects. A leading mark, when present, is dropped before parsing.
                    If strXML.Length > 0 AndAlso strXML(0) = ChrW(&HFEFF) Then
                        strXML = strXML.Substring(1, strXML.Length - 1)
                    End If

                    Dim prjDocument As System.Xml.XmlDocument = New XmlDocument()
                    Dim references As ArrayList = New ArrayList()
                    ' targetScript decides both where AutoUpdate flags are looked up and whose
                    ' reference list is replaced at the end.
                    Dim targetScript As MFScript = m_form.Script
                    If strProjFilePath = "MFDProjectWM.vbproj" Then
                        targetScript = m_form.ScriptWM
                    End If
                    ' Any exception while reading or parsing costs one of the 10
                    ' attempts, with no pause between them. The reference list is cleared and
                    ' refilled only after the whole file has parsed.
                    prjDocument.LoadXml(strXML)
                    Dim projectXmlDoc As XmlElement = prjDocument.DocumentElement
                    Dim bOldReferencePattern As Boolean = False
                    ' Unlike InsertMFDReferences, this scans every ItemGroup and collects
                    ' Reference items from all of them. Other item types are ignored.
                    For Each child As XmlNode In projectXmlDoc.ChildNodes
                        If (String.Compare(child.Name, "ItemGroup", True) = 0) Then
                            For Each u As XmlNode In child.ChildNodes
                                If (String.Compare(u.Name, "Reference", True) = 0) Then
                                    ' The flag is reset for each Reference. An item with no
                                    ' children, or whose single child is RequiredTargetFramework,
                                    ' counts as old style: a name with no path.
                                    bOldReferencePattern = False
                                    If u.ChildNodes.Count = 0 Then
                                        bOldReferencePattern = True
                                    ElseIf (u.ChildNodes.Count = 1) Then
                                        'have to check if RequiredTargetFramework is the only one for old pattern
                                        For Each childr As XmlNode In u.ChildNodes
                                            If String.Compare(childr.Name, "RequiredTargetFramework", True) = 0 Then
                                                bOldReferencePattern = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    If bOldReferencePattern Then
                                        For Each att As XmlAttribute In u.Attributes
                                            If (String.Compare(att.Name, "Include", True) = 0) Then
                                                Dim reference As MFScriptReference = New MFScriptReference()
                                                ' The whole Include text is kept as the name. For
                                                ' example, Include="System.Xml" gives AssemblyName
                                                ' System.Xml and DLLName System.Xml.dll, with no
                                                ' path and no bytes.
                                                reference.AssemblyName = att.InnerText
                                                reference.DLLName = att.InnerText & ".dll"
                                                references.Add(reference)
                                            End If
                                        Next
                                    Else
                                        Dim reference As MFScriptReference = New MFScriptReference()
                                        Dim fullPath As String = String.Empty
                                        Dim inGAC As Boolean = True

                                        For Each att As XmlAttribute In u.Attributes
                                            If (String.Compare(att.Name, "Include", True) = 0) Then
                                                reference.AssemblyName = att.InnerText.Split(","c)(0)
                                            End If
                                        Next
                                        ' The MiFormsComponent and MiFormsComponentWM references
                                        ' are skipped. InsertMFDReferences adds them back on every
                                        ' export, so they are never stored among the script
                                        ' references.
                                        If String.Compare(reference.AssemblyName, "TalroVel.MiForms.MiFormsComponent", True) = 0 OrElse String.Compare(reference.AssemblyName, "TalroVel.MiForms.MiFormsComponentWM", True) = 0 Then   'MiFormsComponent is not added to the references collection
                                            Continue For
                                        End If
                                        'assign AutoUpdate flag by comparing against existing reference
                                        For Each existingRef As MFScriptReference In targetScript.References
                                            If existingRef.AssemblyName = reference.AssemblyName Then
                                                reference.AutoUpdate = existingRef.AutoUpdate
                                                Exit For
                                            End If
                                        Next
                                        For Each att As XmlNode In u.ChildNodes
                                            If (String.Compare(att.Name, "HintPath", True) = 0) Then
                                                fullPath = att.InnerText
                                                ' Relative hint paths are resolved against the
                                                ' project folder. A folder of C:\work\vsnet with
                                                ' ..\lib\Foo.dll gives C:\work\lib\Foo.dll.
                                                fullPath = Path.GetFullPath(Path.Combine(folderPath, fullPath))
                                            ElseIf String.Compare(att.Name, "Private", True) = 0 Then
                                                ' Any Private value other than False, or no Private
                                                ' element at all, leaves inGAC True.
                                                If String.Compare(att.InnerText, "False", True) = 0 Then
                                                    inGAC = False
                                                End If
                                            End If
                                        Next
                                        ' With inGAC True, meaning the item had Private True or
                                        ' none, ReadDLL is called on the resolved path; with
                                        ' Private False only the path is kept. Without a HintPath
                                        ' neither happens, and DLLName ends up empty.
                                        If Not String.IsNullOrEmpty(fullPath) Then
                                            If inGAC Then
                                                reference.ReadDLL(fullPath)
                                            End If
                                            reference.FullPath = fullPath
                                        End If
                                        reference.DLLName = Path.GetFileName(fullPath)
                                        references.Add(reference)
                                    End If
                                End If
                            Next
                        End If
                    Next

                    'load references
                    targetScript.References.Clear()
                    ' The list is replaced as a whole, so a reference removed in Visual Studio
                    ' also disappears from the form.
                    For Each newRef As MFScriptReference In references
                        targetScript.AddReference(newRef)
                    Next
                    bUpdated = True
                Catch ex As Exception
                    Globals.LogLine("[VSNetFileChanged] Reading project file failed. Details: " & ex.Message)
                    nAttempts += 1
                End Try
            End While
        End If
    End Sub
    ''' <summary>
    ''' Handler for the built-in editor's StartVisualStudio event. The sender must be that editor,
    ''' and its IsMobile flag picks the script. The editor is closed before LaunchVSNet opens the
    ''' project.
    ''' </summary>
    Public Sub StartVisualStudio(ByVal sender As Object, e As EventArgs)
        Dim frm As ScriptEditorActipro = CType(sender, ScriptEditorActipro)
        frm.Close()
        LaunchVSNet(frm.IsMobile)
    End Sub
    ''' <summary>
    ''' Opens the desktop script, or the mobile one when bWindowsMobile is True, and returns False
    ''' when script editing is locked or an exception occurs. The Internal value under ScriptEditor
    ''' (default 1) selects the built-in editor; 0 hands the script to LaunchVSNet and returns its
    ''' result. xsig, when given, is an event signature to insert. The Finally block releases the
    ''' registry key and any editor on every path, early returns included.
    ''' </summary>
    Public Function EditScript(ByVal bWindowsMobile As Boolean, Optional ByVal xsig As ScriptSignature = Nothing) As Boolean 'added xsig param for inserting events
        'if xsig is not nothing, we have to reload the vs.net code
        If m_form.FormLock.IsLocked And m_form.FormLock.ScriptingModifyLocked Then
            Globals.MFDMsgBox(Globals.rm.GetString("FrmLock_ScriptingModifyLocked"), MsgBoxStyle.Information, "Modify Script Locked")
            Return False
        End If

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Dim script As MFScript
        If bWindowsMobile Then
            ' EnableScriptWM runs before m_form.ScriptWM is read, so the mobile script is set up
            ' before its source is captured.
            m_form.EnableScriptWM()
            script = m_form.ScriptWM
        Else
            script = m_form.Script
        End If

        ' This snapshot is compared with the source after the built-in editor closes to decide
        ' whether the form became dirty.
        Dim curScriptText As String = script.Source

        System.Windows.Forms.Cursor.Current = Cursors.Default

        Dim dlgScriptEditor As ScriptEditorActipro = Nothing
        Dim orgObjKey As RegistryKey = Nothing
        Try
            orgObjKey = RegMgr.OpenOrCreateMFDSubKey("ScriptEditor")
            If (xsig Is Nothing = False) Then

                dlgScriptEditor = New ScriptEditorActipro() 'use Actipro editor

                dlgScriptEditor.Setup(m_form, bWindowsMobile)

                ' With the built-in editor, the signature is passed as InitialSig before the
                ' dialog is shown.
                dlgScriptEditor.InitialSig = xsig

                AddHandler dlgScriptEditor.StartVisualStudio, AddressOf StartVisualStudio

                If CBool(orgObjKey.GetValue("Internal", 1)) Then
                    dlgScriptEditor.ShowDialog()

                    ' An emptied script is refilled with the skeleton from InitializeSource for
                    ' this FormID. That refill alone counts as a change when it differs from the
                    ' snapshot.
                    If script.Source.Trim() = "" Then
                        script.InitializeSource(m_form.FormID)
                    End If

                    If script.Source <> curScriptText Then
                        'Code modified
                        Dirty = True
                        SetWindowTitle()
                    End If

                Else

                    ' On the Visual Studio path the editor is never shown. AddEvent inserts the
                    ' handler into its text, the result is copied into the matching script, and
                    ' the editor is closed before LaunchVSNet, so Visual Studio opens source that
                    ' already contains the event.
                    dlgScriptEditor.AddEvent(xsig)

                    If bWindowsMobile = True Then
                        m_form.ScriptWM.Source = dlgScriptEditor.GetEditorText
                    Else
                        m_form.Script.Source = dlgScriptEditor.GetEditorText
                    End If
                    dlgScriptEditor.Close()

                    Dim bSuccess As Boolean = LaunchVSNet(bWindowsMobile)
                    Return bSuccess
                End If

            Else

                If CBool(orgObjKey.GetValue("Internal", 1)) Then
                    dlgScriptEditor = New ScriptEditorActipro() 'use Actipro editor

                    dlgScriptEditor.Setup(m_form, bWindowsMobile)

                    AddHandler dlgScriptEditor.StartVisualStudio, AddressOf StartVisualStudio

                    dlgScriptEditor.ShowDialog()

                    'If we successfully modify script (nothing there) it will load a skeleton .Net
                    If script.Source.Trim() = "" Then
                        script.InitializeSource(m_form.FormID)
                    End If

                    'code modified
                    If script.Source <> curScriptText Then
                        'Code modified
                        Dirty = True
                        SetWindowTitle()
                    End If

                Else
                    ' The form is marked dirty before the launch, whatever happens in Visual
                    ' Studio. Edits made there come back through VSNetFileChanged.
                    Dirty = True

                    Dim bSuccess As Boolean = LaunchVSNet(bWindowsMobile)

                    Return bSuccess
                End If
            End If
        Catch ex As Exception
            Utils.DumpException(ex)
            Return False
        Finally
            If (dlgScriptEditor Is Nothing = False) Then
                dlgScriptEditor.Dispose()
            End If
            If (orgObjKey Is Nothing = False) Then
                orgObjKey.Close()
            End If
        End Try

        ' Built-in editor paths end here with True, whether or not the script changed.
        Return True
    End Function
    ''' <summary>
    ''' The drawing is committed first so TabOrder loads from shapes that match m_form. Values are
    ''' written back, the field list refreshed and the form marked dirty only when the dialog
    ''' returns OK.
    ''' </summary>
    Public Sub SetTabOrder()
        'make sure the PolarDraw and MFForm are in sync
        CommitVectorRepresentations()

        Dim frmTabOrder = New TabOrder
        frmTabOrder.LoadFormValues(m_form, m_scratchPD)

        If (frmTabOrder.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            frmTabOrder.SaveFormValues(m_form)
            RefreshFieldList(Nothing)
            Dirty = True
        End If
    End Sub
    ''' <summary>
    ''' PageNum is zero-based, so the last page is PageCount - 1 and NextPage does nothing there. If
    ''' GotoPage fails a message is shown, but the field-list selection is refreshed either way.
    ''' </summary>
    Public Sub NextPage()
        If m_form.PageNum < m_form.PageCount - 1 Then
            If Not GotoPage((m_form.PageNum + 1), False) Then
                Globals.MFDMsgBox(Globals.rm.GetString("Err_GotoPageLoadPD"), MsgBoxStyle.OkOnly)
            End If
            UpdateFieldListSelection()
        End If
    End Sub
    ''' <summary>
    ''' Does nothing on the first page (PageNum 0); otherwise it works like NextPage, one page back.
    ''' </summary>
    Public Sub PrevPage()
        If m_form.PageNum > 0 Then
            If Not GotoPage((m_form.PageNum - 1), False) Then
                Globals.MFDMsgBox(Globals.rm.GetString("Err_GotoPageLoadPD"), MsgBoxStyle.OkOnly)
            End If
            UpdateFieldListSelection()
        End If

    End Sub
    ''' <summary>
    ''' Moves the page combo, save icon and zoom combo onto StatusBar1 at fixed pixel positions and
    ''' refills their values from m_form and m_zoom. Calling it again resets the same state.
    ''' </summary>
    Public Sub UpdateStatusBar()
        PageComboBox.Parent = StatusBar1
        PageComboBox.Top = 2
        PageComboBox.Left = 30

        PageComboBox.Items.Clear()
        ' Items are labelled 1 to PageCount, while SelectedIndex is the zero-based PageNum. With 3
        ' pages and PageNum 1, the combo shows 2 and the panel reads Page / 3; the spaces leave
        ' room for the combo placed over the panel.
        For i As Integer = 1 To m_form.PageCount
            PageComboBox.Items.Add(i.ToString)
        Next

        PageComboBox.SelectedIndex = m_form.PageNum
        StatusBar1.Panels(0).Text = Globals.rm.GetString("Page") & "               / " & m_form.PageCount

        PBSaveIcon.Parent = StatusBar1
        PBSaveIcon.Top = 3
        PBSaveIcon.Left = 217

        ZoomComboBox.Parent = StatusBar1
        ZoomComboBox.Top = 2
        ZoomComboBox.Left = 136

        StatusBar1.Panels(1).Text = Globals.rm.GetString("Zoom") & ": "

        ' The 16 preset zoom percentages map, in ascending order, onto indexes 0 to 15 of
        ' ZoomComboBox.
        Select Case m_zoom
            Case 10
                ZoomComboBox.SelectedIndex = 0
            Case 25
                ZoomComboBox.SelectedIndex = 1
            Case 50
                ZoomComboBox.SelectedIndex = 2
            Case 75
                ZoomComboBox.SelectedIndex = 3
            Case 100
                ZoomComboBox.SelectedIndex = 4
            Case 125
                ZoomComboBox.SelectedIndex = 5
            Case 150
                ZoomComboBox.SelectedIndex = 6
            Case 200
                ZoomComboBox.SelectedIndex = 7
            Case 300
                ZoomComboBox.SelectedIndex = 8
            Case 400
                ZoomComboBox.SelectedIndex = 9
            Case 600
                ZoomComboBox.SelectedIndex = 10
            Case 800
                ZoomComboBox.SelectedIndex = 11
            Case 1000
                ZoomComboBox.SelectedIndex = 12
            Case 1200
                ZoomComboBox.SelectedIndex = 13
            Case 1400
                ZoomComboBox.SelectedIndex = 14
            Case 1600
                ZoomComboBox.SelectedIndex = 15
            Case Else
                ' Other zoom values are shown as free text, for example "137 %" for m_zoom 137,
                ' but only when nothing is selected. If a preset is still selected, this call only
                ' clears the selection, and the text is written by a later call.
                If ZoomComboBox.SelectedIndex = -1 Then
                    ZoomComboBox.Text = m_zoom & " %"
                Else
                    ZoomComboBox.SelectedIndex = -1
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Does nothing when controls are move-locked. After the selection is grouped, the main
    ''' window's action menu items are updated to match the new selection.
    ''' </summary>
    Public Sub Group()
        If IsFormControlMoveLocked(True) Then Return

        Dim newShape As POLARDRAW20Lib.Shape

        newShape = PDCtl.ActivePage.Selection.ShapeRange.Group
        Dim mainview As MainForm = MdiParent
        mainview.UpdateActionMenuItems()
    End Sub
    Public Sub UnGroup()
        PDCtl.ActivePage.Selection.ShapeRange.Ungroup(False)
        Dim mainview As MainForm = MdiParent
        mainview.UpdateActionMenuItems()
    End Sub
    ''' <summary>
    ''' Passes True to Ungroup where UnGroup passes False; that argument is the only difference
    ''' between the two.
    ''' </summary>
    Public Sub UnGroupAll()
        PDCtl.ActivePage.Selection.ShapeRange.Ungroup(True)
        Dim mainview As MainForm = MdiParent
        mainview.UpdateActionMenuItems()
    End Sub
    ''' <summary>
    ''' Centers the selection horizontally. With several shapes, each moves onto the center of a
    ''' reference shape; with one shape, it moves to the page center. Rendering is off and the moves
    ''' share one undo step, so a single undo reverts them all and the page is redrawn once at the
    ''' end.
    ''' </summary>
    Public Sub AlignCenter()
        Dim shpsr As ShapeRange
        shpsr = PDCtl.ActivePage.Selection.ShapeRange

        ' The lock check comes before rendering is disabled and the undo step is opened, so
        ' returning here leaves neither pending.
        If IsFormControlMoveLocked(True) Then Return


        PDCtl.EnableRendering = False
        BeginUndoStep()

        If (shpsr.Count > 1) Then
            Dim shp As POLARDRAW20Lib.Shape
            Dim i As Integer
            Dim nFirstSelectedCenter As Integer
            shp = PDCtl.ActivePage.Selection.ShapeRange.Item(1) 'use the 1st selected as reference
            ' The reference is the shape whose ID equals m_nFirstSelected, if that shape is in the
            ' selection; otherwise it is the first item of the range.
            If m_nFirstSelected > -1 Then
                For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
                    Dim shp1 As POLARDRAW20Lib.Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
                    If shp1.ID = m_nFirstSelected Then
                        shp = shp1
                    End If
                Next
            End If

            ' The division yields a Double that is rounded to Integer: Left 100 and Right 201 give
            ' 150.5, stored as 150. The reference shape itself moves by zero.
            nFirstSelectedCenter = (shp.Right - shp.Left) / 2 + shp.Left
            For i = 1 To shpsr.Count
                Dim shp1 As POLARDRAW20Lib.Shape = shpsr.Item(i)
                Dim currCenter As Integer = (shp1.Right - shp1.Left) / 2 + shp1.Left
                shp1.Move(nFirstSelectedCenter - currCenter, 0)
            Next
        Else
            Dim shp As POLARDRAW20Lib.Shape = shpsr.Item(1)
            ' Abs and Min give the correct center even when Right lies to the left of Left.
            Dim nObjCenter As Integer = Math.Abs(shp.Right - shp.Left) / 2 + Math.Min(shp.Left, shp.Right)
            Dim nPageCenter As Integer
            ' In landscape the page Height serves as the horizontal extent. In portrait, a page
            ' width of 850 gives a center of 425, so a shape spanning 100 to 300 moves right by
            ' 225.
            If PDCtl.Landscape Then
                nPageCenter = PDCtl.ActivePage.Height / 2
            Else
                nPageCenter = PDCtl.ActivePage.Width / 2
            End If
            shp.Move(nPageCenter - nObjCenter, 0)
        End If


        FinishUndoStep()
        PDCtl.EnableRendering = True
        PDCtl.Render() 'if EnableRendering is set after Render(), we need to refresh


    End Sub
    ''' <summary>
    ''' Vertical counterpart of AlignCenter, with the same reference-shape choice, lock check, undo
    ''' step and rendering pause, using Top and Bottom instead of Left and Right.
    ''' </summary>
    Public Sub VAlignCenter()
        Dim shpsr As ShapeRange
        shpsr = PDCtl.ActivePage.Selection.ShapeRange
        'check object lock status before align
        If IsFormControlMoveLocked(True) Then Return

        PDCtl.EnableRendering = False
        BeginUndoStep()

        If (shpsr.Count > 1) Then
            Dim shp As POLARDRAW20Lib.Shape
            Dim i As Integer
            Dim nFirstSelectedCenter As Integer
            shp = PDCtl.ActivePage.Selection.ShapeRange.Item(1) 'use the 1st selected as reference
            If m_nFirstSelected > -1 Then
                For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
                    Dim shp1 As POLARDRAW20Lib.Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
                    If shp1.ID = m_nFirstSelected Then
                        shp = shp1
                    End If
                Next
            End If

            ' Top 40 and Bottom 121 give 80.5, rounded to 80 as the shared center; each shape then
            ' moves by the difference in Y only.
            nFirstSelectedCenter = (shp.Bottom - shp.Top) / 2 + shp.Top
            For i = 1 To shpsr.Count
                Dim shp1 As POLARDRAW20Lib.Shape = shpsr.Item(i)
                Dim currCenter As Integer = (shp1.Bottom - shp1.Top) / 2 + shp1.Top
                shp1.Move(0, nFirstSelectedCenter - currCenter)
            Next
        Else
            Dim shp As POLARDRAW20Lib.Shape = shpsr.Item(1)
            Dim nObjCenter As Integer = Math.Abs(shp.Bottom - shp.Top) / 2 + Math.Min(shp.Bottom, shp.Top)
            Dim nPageCenter As Integer
            ' Landscape swaps the page axes here too, so Width serves as the vertical extent.
            If PDCtl.Landscape Then
                nPageCenter = PDCtl.ActivePage.Width / 2
            Else
                nPageCenter = PDCtl.ActivePage.Height / 2
            End If

            shp.Move(0, nPageCenter - nObjCenter)
        End If

        FinishUndoStep()
        PDCtl.EnableRendering = True
        PDCtl.Render() 'if EnableRendering is set after Render(), we need to refresh
    End Sub
End Class
