' Hosts a script editor built on the Actipro SyntaxEditor: it switches the document's syntax
' language, shows the form's events in a tree, inserts handler stubs into the script, and compiles
' the script while listing parser and compiler errors. Setup picks the desktop or mobile script,
' loads its source into the editor and calls PopulateEventTree, which builds the tree and fills
' _NodeHash keyed by each signature's AttributeSig. UpdateEventTree, run from CompileScript, only
' looks nodes up in that hash, so PopulateEventTree must already have run against the same form
' structure. Double-clicking an event node calls AddEvent. When _InitialSig is set at load, the
' end of automatic outlining starts a timer whose callback marshals AddEvent back onto the UI
' thread.
Imports System.Xml
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports TalroVel.MiForms
Imports TalroVel.MiForms.Scripting
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Windows.Forms.Integration
Imports System.CodeDom.Compiler
Imports System.Threading

Imports ActiproSoftware.SyntaxEditor

Imports ActiproSoftware.SyntaxEditor.Addons.Xml
Imports ActiproSoftware.SyntaxEditor.Addons.CSharp
Imports ActiproSoftware.SyntaxEditor.Addons.VB

Partial Public Class ScriptEditorActipro
    Inherits System.Windows.Forms.Form

    ' We want to keep track if the last selected language was plain-text or not

    'status bar

    Private Sub LoadLanguageDefinition(ByVal selectedLanguage As Language)
        ' If we're currently in VB, we want to preserve the case correction setting
        If (TypeOf editor.Document.Language Is VBSyntaxLanguage) Then
            ' Either branch leaves lastLanguageUsedAutoCaseCorrection and the document flag equal
            ' before the language changes; the VBAddon case below then forces the flag back to
            ' True.
            editor.Document.AutoCaseCorrectEnabled = lastLanguageUsedAutoCaseCorrection
        Else
            lastLanguageUsedAutoCaseCorrection = editor.Document.AutoCaseCorrectEnabled
        End If

        Try
            ' Each case only assigns or reloads editor.Document.Language. An exception from any
            ' case skips the outlining and parsing updates after End Select and lands in the
            ' Catch, which falls back to plain text.
            Select Case selectedLanguage
                Case (Language.CSharpAddon)
                    editor.Document.Language = New CSharpSyntaxLanguage()
                Case (Language.VBAddon)
                    editor.Document.Language = New VBSyntaxLanguage()

                    ' Enable auto case correct by default
                    editor.Document.AutoCaseCorrectEnabled = True
                Case (Language.XMLAddon)
                    editor.Document.Language = New XmlSyntaxLanguage()

                ' Cancelling the dialog, or finding no concrete SyntaxLanguage subclass, leaves
                ' the current language in place. The parsing flags below are still switched on,
                ' because they follow selectedLanguage rather than what was actually loaded.
                Case (Language.CustomAddon)
                    ' Prompt the user to select a .dll containing a language
                    openFileDialog.Filter = "Assembly Containing Language Definitions (*.dll)|*.dll"
                    If (openFileDialog.ShowDialog() <> DialogResult.Cancel) Then
                        Dim languageAssembly As [Assembly] = [Assembly].LoadFrom(openFileDialog.FileName)
                        If Not (languageAssembly Is Nothing) Then
                            ' Enumerate all exported types
                            Dim arrExportedType() As [Type] = languageAssembly.GetExportedTypes
                            Dim foundTypes As New ArrayList
                            For Each objType As [Type] In arrExportedType
                                ' We just want the class types that are not abstract
                                If Not (objType.IsAbstract) And (objType.IsSubclassOf(GetType(SyntaxLanguage))) Then
                                    foundTypes.Add(objType)
                                End If
                            Next

                            ' With exactly one candidate, it is created without asking. With two
                            ' or more, each is offered in turn, and the first one accepted wins.
                            If (foundTypes.Count = 1) Then
                                ' Create a language instance and load it as the editor's document language
                                editor.Document.Language = CType(Activator.CreateInstance(CType(foundTypes(0), [Type])), SyntaxLanguage)
                            Else
                                ' Try to create instances of each language add-on, prompting the user each time
                                For Each objType As [Type] In foundTypes
                                    If (MessageBox.Show(String.Format("Would you like to load the '{0}' language add-on?", objType.FullName), _
                                       "Load Language Add-on", MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                                       = DialogResult.Yes) Then
                                        editor.Document.Language = CType(Activator.CreateInstance(objType), SyntaxLanguage)
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                Case Language.Assembly, Language.BatchFile, Language.CSharp, _
                      Language.CSS, Language.HTML, Language.INIFile, Language.Java, _
                      Language.JScript, Language.Lua, Language.MSIL, Language.Pascal, _
                      Language.Perl, Language.PHP, Language.PowerShell, Language.Python, _
                      Language.SQL, Language.VBDotNet, Language.VBScript, _
                      Language.XAML, Language.XML, Language.CustomDynamic
                    Dim languageDefinitionName As String

                    If (selectedLanguage = Language.CustomDynamic) Then
                        ' Prompt the user to select a language definition file
                        openFileDialog.Filter = "XML Language Definitions (*.xml)|*.xml"
                        If (openFileDialog.ShowDialog() <> DialogResult.Cancel) Then
                            ' The file path is stripped of its last four characters and ".xml" is
                            ' appended again at the load call. For example, C:\defs\Lua.xml
                            ' becomes C:\defs\Lua and is loaded as C:\defs\Lua.xml.
                            languageDefinitionName = openFileDialog.FileName.Substring(0, openFileDialog.FileName.Length - 4)
                        Else
                            ' Exit Select skips only the load. The outlining and parsing updates
                            ' after End Select still run for CustomDynamic.
                            Exit Select
                        End If
                    End If

                    ' Use Dynamic language definition as retrieved from an XML file.
                    Dim startDateTime As DateTime = DateTime.Now

                    ' Any failure while reading or parsing the definition file throws into the
                    ' Catch, which resets the document to plain text.
                    editor.Document.LoadLanguageFromXml(languageDefinitionName & ".xml", 0)

                    ' Check for language file specific data
                    If (editor.Document.Language.Properties("Copyright") IsNot Nothing) Then
                    End If

                ' This branch also covers Language.None. After the Select, None turns outlining
                ' off, and leaving plain text for any other choice turns on automatic outlining.
                ' Moving between two non-plain languages leaves the outlining mode as it was.
                Case Else
                    ' Reset the document language, effectively setting it to "plain-text"
                    editor.Document.ResetLanguage()
            End Select

            ' If no language definition,
            If (selectedLanguage = Language.None) Then
                ' Disable outlining by default
                editor.Document.Outlining.Mode = OutliningMode.None
            ElseIf (lastLanguageWasPlainText) Then
                ' Set the outlining mode to automatic by default
                editor.Document.Outlining.Mode = OutliningMode.Automatic
            End If

            ' Enable/disable both semantic and lexical parsing based on whether a language is loaded
            editor.Document.SemanticParsingEnabled = (selectedLanguage <> Language.None)
            ' lastLanguageWasPlainText is updated only after a successful switch, so the next
            ' call's outlining decision compares against the last language that loaded without an
            ' exception.
            editor.Document.LexicalParsingEnabled = (selectedLanguage <> Language.None)

            ' We want to remember the current language
            lastLanguageWasPlainText = (selectedLanguage = Language.None)
        Catch ex As Exception
            ' Whatever the exception type, the document ends up as plain text. The parsing flags
            ' and lastLanguageWasPlainText keep their previous values, because the throw skipped
            ' their assignments.
            If Not (TypeOf ex Is InvalidLanguageDefinitionException) Then
            End If

            ' Reset the document language, effectively setting it to "plain-text"
            editor.Document.ResetLanguage()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the document's current language definition to a file the user picks, passing
    ''' EncryptionKey to SaveLanguageToXml. Cancel returns without writing, and any exception is
    ''' shown in a message box.
    ''' </summary>
    Private Sub SaveEncryptedXmlLanguageDefinition()
        Try
            saveFileDialog.Filter = "Encrypted XML Language Definitions (*.*)|*.*"
            If (saveFileDialog.ShowDialog() = DialogResult.Cancel) Then Exit Sub

            Dim startDateTime As DateTime = DateTime.Now

            editor.Document.SaveLanguageToXml(saveFileDialog.FileName, EncryptionKey)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Save Language Definition", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps _bMobile, which Setup also assigns directly from its bWindowsMobile argument. Setting
    ''' this property does not switch m_xScript between the desktop and mobile scripts.
    ''' </summary>
    Public Property IsMobile() As Boolean
        Get
            Return _bMobile
        End Get
        Set(ByVal value As Boolean)
            _bMobile = value
        End Set
    End Property

#Region "Utility Methods"

    Public Sub SetStatusMessage(ByVal text As String)
        messagePanel.Text = text
    End Sub

    ''' <summary>
    ''' Returns the whole document as one string, with line terminators produced according to the
    ''' LineTerminator value passed to GetText.
    ''' </summary>
    Public Function GetEditorText() As String
        ' Return editor text
        Dim text As String = String.Empty
        text = editor.Document.GetText(CType(2, LineTerminator))
        Return text
    End Function

    ''' <summary>
    ''' The outline is rebuilt only when its checkbox is ticked and the last semantic parse produced
    ''' an ICompilationUnit. Otherwise the tree is emptied. The updater gets the document Guid and
    ''' the tree view, and Process then fills the tree from the compilation unit.
    ''' </summary>
    Public Sub UpdateDocumentOutline()
        If (documentOutlineEnabledCheckBox.Checked) AndAlso (TypeOf editor.Document.SemanticParseData Is ICompilationUnit) Then
            Dim compilationUnit As ICompilationUnit = CType(editor.Document.SemanticParseData, ICompilationUnit)

            ' Populate the outline below
            documentOutlineTreeView.BeginUpdate()
            Dim outlineUpdater As New DocumentOutlineUpdater(editor.Document.Guid, documentOutlineTreeView)
            documentOutlineTreeView.EndUpdate()

            outlineUpdater.Process(compilationUnit)
        Else
            documentOutlineTreeView.Nodes.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the entries in group 0 ("Syntax Errors") with the current parser errors. It
    ''' requires errorsListView to already have that group, which CompileScript creates before it
    ''' calls UpdateSemanticUI. When the parse data is not a compilation unit, the existing entries
    ''' are left as they are.
    ''' </summary>
    Public Sub UpdateErrorsList()
        Dim syntaxErrors As IList = Nothing

        ' Get the syntax errors if any
        If (TypeOf editor.Document.SemanticParseData Is ICompilationUnit) Then
            syntaxErrors = CType(editor.Document.SemanticParseData, ICompilationUnit).SyntaxErrors
        End If

        If (syntaxErrors IsNot Nothing) Then
            ' We don't want to just clear, so decided to remove all items that match up to the syntax errors in the new syntaxErrors
            'First build list of listviewitems that match up
            Dim ItemsToRemove As New ArrayList

            ' The group's items are copied into ItemsToRemove first, so that removing them from
            ' errorsListView.Items does not change the collection being enumerated. Items in the
            ' compilation group are not touched.
            For Each xitem As ListViewItem In errorsListView.Groups(0).Items
                ItemsToRemove.Add(xitem)
            Next
            For Each xitem As ListViewItem In ItemsToRemove
                errorsListView.Items.Remove(xitem)
            Next

            ' At most 100 errors are listed. For example, 250 errors give i = 0 to 99, and zero
            ' errors give 0 To -1, which runs no iterations.
            For i As Integer = 0 To Math.Min(99, syntaxErrors.Count - 1)
                ' Get the corresponding text range
                Dim parseError As SyntaxError = CType(syntaxErrors(i), SyntaxError)
                Dim errorPosition As DocumentPosition = editor.Document.OffsetToPosition(parseError.TextRange.StartOffset)

                ' Add the error to our list view
                Dim item As New ListViewItem(New String() {(errorPosition.Line + 1).ToString(), (errorPosition.Character + 1).ToString(), parseError.Message})
                item.Group = errorsListView.Groups(0)
                item.Tag = parseError.TextRange
                errorsListView.Items.Add(item)
            Next i
        End If
    End Sub

    Public Sub UpdateSemanticUI()
        UpdateDocumentOutline()
        UpdateErrorsList()
    End Sub

    ''' <summary>
    ''' SelectionStart is set to the length minus the two characters of the trailing CRLF, which
    ''' puts the caret at the end of the text just written. For example, writing "ok" to an empty
    ''' box gives a length of 4 and a caret at 2. ScrollToCaret then keeps the newest line visible.
    ''' </summary>
    Public Sub WriteLine(ByVal text As String)
        consoleTextBox.Text &= text & vbCrLf
        consoleTextBox.SelectionStart = consoleTextBox.Text.Length - 2
        consoleTextBox.ScrollToCaret()
    End Sub
#End Region

    ''' <summary>
    ''' bAutoUpdate stays False while the script is chosen, loaded and its tree built, and is set to
    ''' True only at the end. A viewer-level license makes the document read-only and disables the
    ''' debug menu item.
    ''' </summary>
    Public Sub Setup(ByVal xform As MFForm, ByVal bWindowsMobile As Boolean)
        Me.bAutoUpdate = False
        m_xform = xform

        If bWindowsMobile Then
            m_xScript = xform.ScriptWM
            _bMobile = True
        Else
            m_xScript = xform.Script
            _bMobile = False
        End If

        ' UpdateAutoScript runs against the form before Source is read, so the editor receives the
        ' source as updated for the current form.
        Me.m_xScript.UpdateAutoScript(xform)
        Me.editor.Document.Text = Me.m_xScript.Source

        'what events have handlers and therefore should appear in bold?
        PopulateEventTree()

        ' Cleanup deletes leftover MFDS_* folders under the temp MFD directory before the
        ' reference list is refreshed.
        Cleanup()
        UpdateReferenceList(False)
        bAutoUpdate = True

        ' If licensed as viewer access, disable VSTS Debug
        Select Case Globals.FeatureLevel
            Case Is = TalroVel.MiForms.LicenseLevel.Viewer
                editor.Document.ReadOnly = True
                toolsDebugUsingVSMenuItem.Enabled = False
        End Select
    End Sub


    ''' <summary>
    ''' Walks the same signatures, in the same order and with the same checkbox-group branching, as
    ''' PopulateEventTree, and only restyles existing nodes. It relies on _NodeHash holding a node
    ''' for every AttributeSig produced here.
    ''' </summary>
    Private Sub UpdateEventTree()
        'what events have handlers and therefore should appear in bold?
        m_xScript.CheckForHandlers(editor.Document.Text)

        Dim xsigs As ArrayList = ScriptSignature.GetFormEventSigs(Me.m_xScript.WindowsMobile)
        Dim xnode As TreeNode

        TreeView1.BeginUpdate()
        For Each xsig As ScriptSignature In xsigs
            xnode = CType(_NodeHash(xsig.AttributeSig), TreeNode)
            If Not (Me.m_xScript.HasHandler(xsig.AttributeSig)) Then
                ' Events without a handler get a regular-style copy of the tree font. Events with
                ' one take the tree's own font, which this code's comments treat as bold.
                xnode.NodeFont = New Font(Me.TreeView1.Font, FontStyle.Regular)
            Else
                xnode.NodeFont = Me.TreeView1.Font
            End If
        Next

        For Each xpage As MFFormPage In Me.m_xform.Pages
            xsigs = ScriptSignature.GetPageEventSigs(xpage, Me.m_xScript.WindowsMobile)
            For Each xsig As ScriptSignature In xsigs
                xnode = CType(_NodeHash(xsig.AttributeSig), TreeNode)
                If Not (Me.m_xScript.HasHandler(xsig.AttributeSig)) Then
                    xnode.NodeFont = New Font(Me.TreeView1.Font, FontStyle.Regular)
                Else
                    xnode.NodeFont = Me.TreeView1.Font
                End If
            Next

            For Each xctl As MFFormControl In xpage.ControlList
                ' A mutex checkbox group is handled as one control. A non-mutex group contributes
                ' each of its checkboxes separately. This mirrors PopulateEventTree, so the same
                ' AttributeSig keys are looked up.
                If xctl.ShapeType = MFForm.ShapeType.CheckboxGroup Then
                    Dim xcbg As MFCheckboxGroup = DirectCast(xctl, MFCheckboxGroup)
                    If xcbg.Mutex Then
                        UpdateControlNodes(xctl)
                    Else
                        For Each xcbx As MFCheckbox In xcbg.Checkboxes
                            UpdateControlNodes(xcbx)
                        Next
                    End If
                Else
                    UpdateControlNodes(xctl)
                End If
            Next

        Next
        TreeView1.EndUpdate()
    End Sub

    ''' <summary>
    ''' Restyles the event nodes of one control using the handler set last computed by
    ''' CheckForHandlers in UpdateEventTree.
    ''' </summary>
    Private Sub UpdateControlNodes(ByVal xctl As MFFormControl)
        Dim xsigs As ArrayList = ScriptSignature.GetControlEventSigs(xctl, Me.m_xScript.WindowsMobile)
        Dim xnode As TreeNode

        For Each xsig As ScriptSignature In xsigs
            xnode = CType(_NodeHash(xsig.AttributeSig), TreeNode)
            If Not (Me.m_xScript.HasHandler(xsig.AttributeSig)) Then
                xnode.NodeFont = New Font(Me.TreeView1.Font, FontStyle.Regular)
            Else
                xnode.NodeFont = Me.TreeView1.Font
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from scratch: a root node for the form, then its form events, then a node
    ''' for each page holding the page events and the page's control nodes. Only event nodes get a
    ''' ScriptSignature Tag and a _NodeHash entry; root, page and control nodes stay untagged. Each
    ''' AttributeSig is added as a key, so the signatures must be distinct across the whole form.
    ''' </summary>
    Private Sub PopulateEventTree()
        _NodeHash.Clear()

        'what events have handlers and therefore should appear in bold?
        m_xScript.CheckForHandlers(editor.Document.Text)

        TreeView1.BeginUpdate()
        TreeView1.Nodes.Clear()
        Dim xnode As TreeNode
        Dim pnode As TreeNode = TreeView1.Nodes.Add(m_xform.Name)
        pnode.ImageIndex = 23
        ' The selected image is set equal to the normal image so the icon does not change when the
        ' node is selected.
        pnode.SelectedImageIndex = pnode.ImageIndex
        pnode.NodeFont = New Font(Me.TreeView1.Font, FontStyle.Regular)

        Dim xpagenode As TreeNode
        Dim xsigs As ArrayList = ScriptSignature.GetFormEventSigs(m_xScript.WindowsMobile)
        For Each xsig As ScriptSignature In xsigs
            xnode = pnode.Nodes.Add(xsig.EventName)
            xnode.Tag = xsig
            _NodeHash.Add(xsig.AttributeSig, xnode)
            xnode.ImageIndex = 24
            xnode.SelectedImageIndex = xnode.ImageIndex
            ' Only nodes without a handler get an explicit font. Nodes with a handler keep a null
            ' NodeFont, which WinForms draws with the tree's own font, the same result
            ' UpdateEventTree sets explicitly.
            If Not (m_xScript.HasHandler(xsig.AttributeSig)) Then
                xnode.NodeFont = New Font(Me.TreeView1.Font, FontStyle.Regular)
            End If
        Next

        For Each xpage As MFFormPage In m_xform.Pages
            xpagenode = pnode.Nodes.Add(xpage.Name)
            xpagenode.ImageIndex = 20
            xpagenode.SelectedImageIndex = xpagenode.ImageIndex
            xpagenode.NodeFont = New Font(Me.TreeView1.Font, FontStyle.Regular)
            xsigs = ScriptSignature.GetPageEventSigs(xpage, m_xScript.WindowsMobile)
            For Each xsig As ScriptSignature In xsigs
                xnode = xpagenode.Nodes.Add(xsig.EventName)
                xnode.Tag = xsig
                _NodeHash.Add(xsig.AttributeSig, xnode)
                xnode.ImageIndex = 24
                xnode.SelectedImageIndex = xnode.ImageIndex
                If Not (m_xScript.HasHandler(xsig.AttributeSig)) Then
                    xnode.NodeFont = New Font(Me.TreeView1.Font, FontStyle.Regular)
                End If
            Next

            For Each xctl As MFFormControl In xpage.ControlList
                If xctl.ShapeType = MFForm.ShapeType.CheckboxGroup Then
                    Dim xcbg As MFCheckboxGroup = DirectCast(xctl, MFCheckboxGroup)
                    If xcbg.Mutex Then
                        AddControlNodes(xpagenode, xctl)
                    Else
                        For Each xcbx As MFCheckbox In xcbg.Checkboxes
                            AddControlNodes(xpagenode, xcbx)
                        Next
                    End If
                Else
                    AddControlNodes(xpagenode, xctl)
                End If
            Next

        Next
        pnode.Expand()
        TreeView1.EndUpdate()

    End Sub

    ''' <summary>
    ''' Adds one node for the control, using the control's own IconIndex, with one child node for
    ''' each of its event signatures, registered in _NodeHash like the form and page events.
    ''' </summary>
    Private Sub AddControlNodes(ByRef pnode As TreeNode, ByVal xctl As MFFormControl)
        Dim xsubnode As TreeNode = pnode.Nodes.Add(xctl.Name)
        xsubnode.ImageIndex = xctl.IconIndex
        xsubnode.SelectedImageIndex = xctl.IconIndex
        xsubnode.SelectedImageIndex = xsubnode.ImageIndex
        xsubnode.NodeFont = New Font(Me.TreeView1.Font, FontStyle.Regular)
        Dim xnode As TreeNode
        Dim xsigs As ArrayList = ScriptSignature.GetControlEventSigs(xctl, m_xScript.WindowsMobile)
        For Each xsig As ScriptSignature In xsigs
            xnode = xsubnode.Nodes.Add(xsig.EventName)
            xnode.Tag = xsig
            _NodeHash.Add(xsig.AttributeSig, xnode)
            xnode.ImageIndex = 24
            xnode.SelectedImageIndex = xnode.ImageIndex
            If Not (m_xScript.HasHandler(xsig.AttributeSig)) Then
                xnode.NodeFont = New Font(Me.TreeView1.Font, FontStyle.Regular)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Looks for the signature's attribute text case-sensitively from offset 0, and any match
    ''' counts as an existing handler. When there is no match and the license is not viewer-level, a
    ''' stub is inserted into the FormBehavior class, and the caret is then moved near the new stub.
    ''' </summary>
    Public Sub AddEvent(ByVal xsig As ScriptSignature)
        Dim options As New ActiproSoftware.SyntaxEditor.FindReplaceOptions()
        Dim resultSet As New ActiproSoftware.SyntaxEditor.FindReplaceResultSet()

        options.FindText = xsig.AttributeSig
        options.SearchType = ActiproSoftware.SyntaxEditor.FindReplaceSearchType.Normal
        options.MatchCase = True

        resultSet = editor.Document.FindReplace.Find(options, 0)
        ' Any match counts as an existing handler; with no match a stub is inserted, and the
        ' first match is brought into view.
        If (resultSet.Count >= 1) Then
            'code exists -- just find and bring into view
            Dim position As DocumentPosition = editor.Document.OffsetToPosition(resultSet(0).StartOffset)
            ' Aims two lines below the line holding the matched attribute text. In an inserted
            ' stub, that is the indented body line after the function signature.
            editor.SelectedView.GoToLine(position.Line + 2, 5)
            editor.SelectedView.EnsureVisible(editor.Document.PositionToOffset(position), True)
            editor.Focus()
        ElseIf (Globals.FeatureLevel <> TalroVel.MiForms.LicenseLevel.Viewer) Then
            'see if any scripting exists at all
            options.SearchUp = True
            ' This search only checks whether any "End Class" exists. Without one, nothing is
            ' inserted.
            options.FindText = "End Class"
            resultSet = editor.Document.FindReplace.Find(options, 0)

            If (resultSet.Count > 0) Then
                'build the event definition
                Dim xsub_call As String = vbCrLf & "    " & xsig.AttributeSig & " _ " & vbCrLf & _
                       "    " & xsig.FunctionSig & vbCrLf & _
                       "        " 'triggers autocomplete
                Dim xsub_close As String = vbCrLf & "    End Sub" & vbCrLf & vbCrLf

                'suspend painting
                editor.SuspendPainting()

                Dim script As String = editor.Document.Text
                ' Regex.Replace uses Singleline mode so that .+? can span lines, and its lazy
                ' match ends at the first "End Class" after the header. For example, "Class
                ' FormBehavior_12 … End Class" becomes "Class FormBehavior_12 … <stub>End Class".
                ' Each non-overlapping match receives a stub.
                script = Regex.Replace(script, "(Class FormBehavior_\d+)(.+?)(End Class)", "$1$2" & xsub_call & xsub_close & "$3", RegexOptions.Singleline)
                ' Unchanged text means no "Class FormBehavior_<digits> … End Class" block exists,
                ' so painting is resumed and nothing is inserted.
                If (script = editor.Document.Text) Then
                    editor.ResumePainting()
                    Exit Sub
                End If

                ' If licensed as viewer access, make sure  our changes don't save with viewer access
                Select Case Globals.FeatureLevel
                    Case Is = TalroVel.MiForms.LicenseLevel.Viewer
                        editor.Document.ReadOnly = True
                End Select
                editor.Document.Text = script

                'refind
                options.FindText = xsig.AttributeSig
                options.SearchType = ActiproSoftware.SyntaxEditor.FindReplaceSearchType.Normal
                options.MatchCase = True
                ' The search is repeated on the new text. resultSet(0) is expected to exist
                ' because the attribute text has just been inserted.
                resultSet = editor.Document.FindReplace.Find(options, 0)
                Dim position As DocumentPosition = editor.Document.OffsetToPosition(resultSet(0).StartOffset)

                ' Scroll the view to the position
                editor.SelectedView.GoToLine(position.Line + 2, 5)
                editor.SelectedView.EnsureVisible(editor.Document.PositionToOffset(position), True)
                editor.ResumePainting()
                editor.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Untagged nodes (the form, pages and controls) exit early. For users who are not
    ''' viewer-level, the node shows the handler font before AddEvent runs. Viewers still call
    ''' AddEvent, which can then only move to an existing handler.
    ''' </summary>
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        If TreeView1.SelectedNode Is Nothing Then Exit Sub
        Dim xsig As ScriptSignature = DirectCast(TreeView1.SelectedNode.Tag, ScriptSignature)
        If xsig Is Nothing Then Exit Sub
        If Globals.FeatureLevel <> TalroVel.MiForms.LicenseLevel.Viewer Then
            'bold it!
            TreeView1.BeginUpdate()
            TreeView1.SelectedNode.NodeFont = TreeView1.Font
            TreeView1.EndUpdate()
        End If
        AddEvent(xsig)
    End Sub

    ''' <summary>
    ''' With actualCompile False, only the parser-based outline and error list are refreshed. With
    ''' True, script references are refreshed and the script is compiled through m_engine. Compiler
    ''' errors are then listed in group 1 and underlined in the editor.
    ''' </summary>
    Private Sub CompileScript(ByVal actualCompile As Boolean)
        Me.UpdateEventTree()

        errorsListView.BeginUpdate()
        ' Create our error groups if they don't exist
        If (errorsListView.Groups.Count < 2) Then
            errorsListView.Groups.Add("Syntax", "Syntax Errors")
            errorsListView.Groups.Add("Compilation", "Compilation Errors")
        End If

        'do any checking for assignments we have to do here
        'update any dependencies (thanks to responsibility of scriptreference)
        If Not actualCompile Then     ' Do a quick syntax check
            UpdateSemanticUI()

        Else
            ' Each reference is refreshed separately. A failure is reported with the DLL name and
            ' message, and the loop moves on to the next reference.
            For Each xref As MFScriptReference In Me.m_xScript.References
                Try
                    If xref.UpdateFromFullPath Then
                    End If
                Catch ex As Exception
                    Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Err_Update_Reference"), xref.DLLName, ex.Message), MsgBoxStyle.Exclamation)
                End Try
            Next

            Dim compilationOK As Boolean
            Dim xIndicatorLayer As SpanIndicatorLayer
            ' Every row in both groups is cleared, so after a full compile only compiler errors
            ' are listed until the next syntax check.
            errorsListView.Items.Clear()
            Dim currentDir As String = Directory.GetCurrentDirectory()
            Try
                ' The process-wide current directory points at m_strAssemblyPath only for the
                ' CompileAssembly call. Finally restores it on success, on failure, and on the
                ' early Exit Sub.
                Directory.SetCurrentDirectory(m_strAssemblyPath)
                compilationOK = m_engine.CompileAssembly(editor.Document.Text, m_xScript.CompilerOptions, m_xScript.PrivateBinPath)
            Catch ex As Exception
                Globals.MFDMsgBox(String.Format(Globals.rm.GetString("Script_Compile_Failed"), ex.Message), MsgBoxStyle.OkOnly)
                errorsListView.EndUpdate()
                Exit Sub
            Finally
                Directory.SetCurrentDirectory(currentDir)
            End Try

            ' A single named indicator layer is reused and cleared on every compile, so old
            ' underlines disappear even when compilation now succeeds.
            xIndicatorLayer = editor.Document.SpanIndicatorLayers("CompilationErrors")
            If xIndicatorLayer Is Nothing Then
                xIndicatorLayer = New SpanIndicatorLayer("CompilationErrors", 1)
                editor.Document.SpanIndicatorLayers.Add(xIndicatorLayer)
            End If
            xIndicatorLayer.Clear()

            If Not (compilationOK) Then
                ' Parse all errors
                For Each compileError As CompilerError In m_engine.Results.Errors
                    ' A line-0 error is not tied to any line, so its message goes in the second
                    ' column. Line errors add an empty second column and put the message in the
                    ' third, matching the line/column/message layout of syntax rows.
                    If compileError.Line = 0 Then  'global error, rather than line based
                        Dim xitem As New ListViewItem("N/A")
                        xitem.SubItems.Add(compileError.ErrorText)
                        xitem.Tag = 1   'to identify as the global error
                        xitem.Group = errorsListView.Groups(1)
                        errorsListView.Items.Add(xitem)
                    Else
                        'internal error
                        Dim xitem As New ListViewItem(compileError.Line.ToString())
                        xitem.Tag = compileError.Line ' This is the internal link to the location, just store line here
                        xitem.Group = errorsListView.Groups(1)
                        xitem.SubItems.Add("")
                        xitem.SubItems.Add(compileError.ErrorText)
                        errorsListView.Items.Add(xitem)

                        ' Underline the error
                        Dim line As Integer = compileError.Line - 1
                        Dim startOffset As Integer = editor.Document.PositionToOffset(New DocumentPosition(line, 0))
                        Dim endOffset As Integer = editor.Document.PositionToOffset(New DocumentPosition(line, editor.Document.Lines(line).Length))
                        Dim xrange As New TextRange(startOffset, endOffset)
                        Dim xsyntaxError As New WaveLineSpanIndicator(Color.Red)

                        ' If the indicator cannot be added, only that underline is skipped; the
                        ' error stays in the list.
                        Try
                            xIndicatorLayer.Add(xsyntaxError, startOffset, endOffset - startOffset)
                        Catch
                            Continue For
                        End Try
                    End If
                Next
            End If
        End If
        'end of compiled
        errorsListView.EndUpdate()

    End Sub

    ''' <summary>
    ''' Recursively deletes each MFDS_* folder under the temp MFD directory. The first exception,
    ''' such as a missing folder or a file in use, silently ends the remaining deletions.
    ''' </summary>
    Private Sub Cleanup()
        ' Clean up any left over temporary script directories...
        Try
            Dim dir As New DirectoryInfo(Path.Combine(Path.GetTempPath(), "MFD"))
            Dim dirs As DirectoryInfo() = dir.GetDirectories("MFDS_*")
            For Each randir As DirectoryInfo In dirs
                randir.Delete(True)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies the branded menu text and icon, removes the properties and events tab pages, and
    ''' reads the display options from the registry. The outlining hook is attached only when a
    ''' signature is waiting to be added.
    ''' </summary>
    Private Sub ScriptEditorActipro_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Now in place for potential future labels re branded string.
        miObjectModel.Text = "&" & Globals.rm.GetBrandedString("ProductFamily") & " Object Model"
        Me.Icon = Globals.rm.GetBrandedIcon("appicon.ico")
        Me.rightTabControl.TabPages.Remove(Me.propertiesTabPage)
        Me.bottomTabControl.TabPages.Remove(Me.eventsTabPage)
        ' The display options of Tools > Options; a value never saved keeps the editor's own setting.
        Dim key As RegistryKey = RegMgr.OpenOrCreateMFDSubKey("ScriptEditor")
        editor.LineNumberMarginVisible = CBool(key.GetValue("LineNumbers", editor.LineNumberMarginVisible))
        editor.IndentationGuidesVisible = CBool(key.GetValue("IndentationGuides", editor.IndentationGuidesVisible))
        editor.WhitespaceLineEndsVisible = CBool(key.GetValue("LineEnds", editor.WhitespaceLineEndsVisible))
        editor.WhitespaceSpacesVisible = CBool(key.GetValue("Spaces", editor.WhitespaceSpacesVisible))
        editor.WhitespaceTabsVisible = CBool(key.GetValue("Tabs", editor.WhitespaceTabsVisible))
        editor.Document.LineModificationMarkingEnabled = CBool(key.GetValue("LineMod", editor.Document.LineModificationMarkingEnabled))
        editor.BracketHighlightingVisible = CBool(key.GetValue("BracketHighlighting", editor.BracketHighlightingVisible))
        key.Close()
        If (_InitialSig IsNot Nothing) Then
            AddHandler editor.DocumentAutomaticOutliningComplete, AddressOf AutoOutlineHandler
        End If
    End Sub

    ''' <summary>
    ''' Each outlining completion while _InitialSig is set creates a one-shot timer that fires after
    ''' 500 ms; a period of 0 means it does not repeat. Each new timer replaces the earlier
    ''' reference held in initialAddTimer.
    ''' </summary>
    Public Sub AutoOutlineHandler(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.DocumentModificationEventArgs)
        If (_InitialSig IsNot Nothing) Then
            initialAddTimer = New Threading.Timer(New Threading.TimerCallback(AddressOf HandleAddEventTimer), Nothing, 500, 0)
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. Clearing _InitialSig after the add makes later timer callbacks and
    ''' outlining events do nothing.
    ''' </summary>
    Public Sub AddEventFromDelegate()
        If (_InitialSig Is Nothing) Then Exit Sub
        AddEvent(_InitialSig)
        _InitialSig = Nothing
    End Sub

    ''' <summary>
    ''' The timer callback runs on a thread-pool thread, so Me.Invoke marshals AddEventFromDelegate
    ''' onto the UI thread and blocks until it returns. addEventHandler holds the delegate only for
    ''' the duration of that call.
    ''' </summary>
    Public Sub HandleAddEventTimer(ByVal state As System.Object)
        If (_InitialSig IsNot Nothing) Then
            Dim handler As New AddEventDelegate(AddressOf AddEventFromDelegate)
            addEventHandler = handler
            Me.Invoke(handler)
            addEventHandler = Nothing
        End If
    End Sub

End Class
