' Connects the script editor form to the syntax editor control: its event handlers build C# member
' lists by reflection, set breakpoint and current-statement span indicators, open links in
' comments and set hover tooltips. ExecuteAppAction maps each AppAction value to one editor,
' outlining, print, search, macro, split or tool operation, and LoadEncryptedXmlLanguageDefinition
' loads a language definition chosen by the user. These routines share the editor control, the
' openFileDialog and the lazily created find/replace form, so a dialog filter or form field set in
' one path is seen by the next. WriteLine logs the events that pass through here.
#Region " Imports "

Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Commands

Imports TalroVel.MiForms.DesignerUtilities
Imports TalroVel.MiForms.Designer.Utilities
Imports Polar.MiForms.Tools.SpellChecker

#End Region

Partial Public Class ScriptEditorActipro
    Inherits Form

#Region " Construction and Destruction "
#End Region
    ' Event raised to start debugging in Visual Studio.

#Region " Methods"

    ''' <summary>
    ''' Runs only for the C# language and the "MemberListTrigger" trigger. It rebuilds the editor's
    ''' single IntelliPrompt member list from scratch, first as members of a type and then, if that
    ''' yields nothing, as the namespaces and types under a namespace, and shows the list only when
    ''' it is not empty.
    ''' </summary>
    Private Sub editor_TriggerActivated(ByVal sender As Object, ByVal e As TriggerEventArgs) Handles editor.TriggerActivated
        WriteLine("TriggerActivated: " & e.ToString())

        Select Case editor.Document.Language.Key
            Case "C#"
                Select Case e.Trigger.Key
                    Case "MemberListTrigger"
                        ' Starts a token stream at the token that holds the character just before
                        ' the selection end and walks back from it.
                        Dim enumerator As TokenStream = editor.Document.GetTokenStream(editor.Document.Tokens.IndexOf(editor.SelectedView.Selection.EndOffset - 1))
                        Dim typeName As String = String.Empty
                        Dim operatorCount As Integer = 0
                        ' Collects the dotted name that ends at the trigger point by prepending
                        ' identifier, native-type and single-character "." tokens. Any other
                        ' token, such as whitespace or a "(", sets Position to 0, which ends the
                        ' loop. operatorCount counts the dots taken.
                        While enumerator.Position > 0
                            Dim token As IToken = enumerator.ReadReverse()
                            Select Case token.Key
                                Case "IdentifierToken", "NativeTypeToken"
                                    typeName = editor.Document.GetTokenText(token) & typeName

                                Case "PunctuationToken"
                                    If (token.Length = 1) AndAlso (editor.Document.GetTokenText(token) = ".") Then
                                        typeName = editor.Document.GetTokenText(token) & typeName
                                        operatorCount = operatorCount + 1
                                    Else
                                        ' Any punctuation other than a lone dot ends the name, and
                                        ' setting Position to 0 is the loop's stop signal.
                                        enumerator.Position = 0
                                    End If

                                Case Else
                                    enumerator.Position = 0
                            End Select
                        End While
                        ' C# keyword aliases are mapped to framework type names only when the name
                        ' has no dot. For example, a collected "int" with zero dots becomes
                        ' "System.Int32", while "System.Text" has one dot and is left as it is. A
                        ' name not in the table is kept unchanged.
                        If typeName.Length > 0 AndAlso operatorCount = 0 Then
                            Select Case typeName
                                Case "bool"
                                    typeName = "System.Boolean"

                                Case "byte"
                                    typeName = "System.Byte"

                                Case "char"
                                    typeName = "System.Char"

                                Case "decimal"
                                    typeName = "System.Decimal"

                                Case "double"
                                    typeName = "System.Double"

                                Case "short"
                                    typeName = "System.Int16"

                                Case "int"
                                    typeName = "System.Int32"

                                Case "long"
                                    typeName = "System.Int64"

                                Case "object"
                                    typeName = "System.Object"

                                Case "sbyte"
                                    typeName = "System.SByte"

                                Case "float"
                                    typeName = "System.Single"

                                Case "string"
                                    typeName = "System.String"

                                Case "ushort"
                                    typeName = "System.UInt16"

                                Case "uint"
                                    typeName = "System.UInt32"

                                Case "ulong"
                                    typeName = "System.UInt64"

                                Case "void"
                                    typeName = "System.Void"

                            End Select
                        End If
                        If typeName.Length > 0 Then
                            ' Populate member list
                            Dim list As IntelliPromptMemberList = editor.IntelliPrompt.MemberList
                            ' The same member list object is reused on every trigger, so its
                            ' allowed characters are reset and its items cleared here. Without
                            ' this, items from the last popup would be mixed into the new one.
                            list.ResetAllowedCharacters()
                            ' Set the Image list (provided by the Document Outline) to be used when displaying members
                            list.ImageList = documentOutlineTreeView.ImageList
                            list.Clear()

                            ' The first loaded assembly that defines the exact name gets its
                            ' members added, and the search stops there. The lookup is case
                            ' sensitive and returns Nothing instead of throwing when the type is
                            ' absent.
                            Dim assemblies() As System.Reflection.Assembly = AppDomain.CurrentDomain.GetAssemblies()
                            For Each loadedAssembly As System.Reflection.Assembly In assemblies
                                Dim foundType As Type = loadedAssembly.GetType(typeName, False, False)
                                If foundType IsNot Nothing Then
                                    ' The member filter is a fixed flag combination given as an
                                    ' integer and cast to the enum.
                                    list.AddReflectionForTypeMembers(foundType, CType(12095, IntelliPromptTypeMemberFlags))
                                    Exit For
                                End If
                            Next
                            ' An empty list means the name matched no type, so it is then treated
                            ' as a namespace whose child namespaces and types are listed from
                            ' every loaded assembly.
                            If list.Count = 0 Then
                                Dim typeNames As New System.Collections.Specialized.StringCollection()
                                typeNames.Add(typeName)

                                ' The flags array runs parallel to the assemblies array, one entry
                                ' per assembly, and each entry gets the same fixed flag
                                ' combination.
                                Dim flags(assemblies.Length - 1) As IntelliPromptNamespaceAndTypeFlags
                                For j As Integer = 0 To flags.Length - 1
                                    flags(j) = CType(515, IntelliPromptNamespaceAndTypeFlags)
                                Next
                                list.AddReflectionForAssemblyNamespacesAndTypes(assemblies, flags, typeNames, Nothing, False)

                                ' Update list items
                                For Each item As IntelliPromptMemberListItem In list
                                    ' Items with image index 22 carry their name in Tag. Every
                                    ' other item gets a description only when its Tag is a Type.
                                    If (item.ImageIndex = 22) Then
                                        ' Namespaces are a special case...
                                        item.Description = String.Format("namespace <b>{0}</b>", item.Tag.ToString())
                                    Else
                                        Dim referedType As Type = TryCast(item.Tag, Type)
                                        If (referedType IsNot Nothing) Then
                                            ' The order of these tests matters: enums are value
                                            ' types too, so IsEnum must come before IsValueType,
                                            ' or enums would be labelled "struct". Types that fit
                                            ' none of the earlier tests fall through to "class".
                                            If (referedType.IsEnum) Then
                                                item.Description = String.Format("enum <b>{0}</b>", referedType.FullName)
                                            ElseIf (referedType.IsInterface) Then
                                                item.Description = String.Format("interface <b>{0}</b>", referedType.FullName)
                                            ElseIf (referedType.IsValueType) Then
                                                item.Description = String.Format("struct <b>{0}</b>", referedType.FullName)
                                            ElseIf (referedType.IsSubclassOf(GetType(System.[Delegate]))) Then
                                                item.Description = String.Format("delegate <b>{0}</b>", referedType.FullName)
                                            Else
                                                item.Description = String.Format("class <b>{0}</b>", referedType.FullName)
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                            If list.Count > 0 Then
                                list.Show()
                            End If
                        End If
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Does nothing with the update notification.
    ''' </summary>
    Private Sub editor_UserInterfaceUpdate(ByVal sender As Object, ByVal e As EventArgs) Handles editor.UserInterfaceUpdate
    End Sub

    ''' <summary>
    ''' Clicks on hit-test target 10 manage span indicators on the selected text. Every other click
    ''' may open a link in a comment and is then logged.
    ''' </summary>
    Private Sub editor_ViewMouseDown(ByVal sender As Object, ByVal e As EditorViewMouseEventArgs) Handles editor.ViewMouseDown
        Select Case e.HitTestResult.Target
            ' The modifier tests below use equality, so only Shift alone or Control alone matches.
            ' For example, Ctrl+Shift with a selection skips both and sets a breakpoint.
            Case CType(10, SyntaxEditorHitTestTarget)
                ' Is SHIFT down?
                If (Control.ModifierKeys = Keys.Shift) Then
                    ' Yes, clear it
                    editor.SelectedView.CurrentDocumentLine.SpanIndicators.Clear()
                Else
                    ' Is something selected?
                    If (editor.SelectedView.Selection.Length = 0) Then
                        ' No
                        MessageBox.Show("Please select some text and re-click within the indicator margin to set a breakpoint over the selected text.")
                    Else
                        ' The display line index is zero-based, so 1 is added for the logged line
                        ' number.
                        WriteLine(String.Format("ViewMouseDown: {0} indicator margin clicks on display line {1} at ({2}, {3})", e.Clicks, e.HitTestResult.DisplayLineIndex + 1, e.X, e.Y))
                        If (Control.ModifierKeys = Keys.Control) Then
                            ' Make Current Statement
                            Dim spanLayer As SpanIndicatorLayer = editor.Document.SpanIndicatorLayers("Current statement")
                            If spanLayer Is Nothing Then
                                ' Create layer
                                spanLayer = New SpanIndicatorLayer("Current statement", 300)
                                editor.Document.SpanIndicatorLayers.Add(spanLayer)
                            End If
                            ' A new indicator is added only when the selection overlaps nothing
                            ' already in this layer. Clicking twice over the same selection
                            ' therefore adds just one indicator.
                            If Not spanLayer.OverlapsWith(editor.SelectedView.Selection.TextRange) Then
                                spanLayer.Add(New CurrentStatementSpanIndicator(), editor.SelectedView.Selection.TextRange)
                            End If
                        Else
                            ' Make Breakpoint
                            Dim spanLayer As SpanIndicatorLayer = editor.Document.SpanIndicatorLayers("Breakpoint")
                            If spanLayer Is Nothing Then
                                ' Create layer
                                spanLayer = New SpanIndicatorLayer("Breakpoint", 200)
                                editor.Document.SpanIndicatorLayers.Add(spanLayer)
                            End If
                            If Not spanLayer.OverlapsWith(editor.SelectedView.Selection.TextRange) Then
                                spanLayer.Add(New BreakpointSpanIndicator(), editor.SelectedView.Selection.TextRange)
                            End If
                        End If
                    End If
                End If

            Case Else
                ' Is the mouse over a comment URL?
                If e.HitTestResult.Token IsNot Nothing Then
                    Select Case e.HitTestResult.Token.Key
                        Case "CommentURLToken", "MultiLineCommentURLToken", "XMLCommentURLToken"
                            If e.Button = MouseButtons.Left Then
                                If (Control.ModifierKeys = Keys.Control) Then
                                    ' Standard (Windows) behavior is to simply launch pages with either click or hotclick - here we require ctrl (+click)
                                    e.Cancel = True
                                    System.Diagnostics.Process.Start(editor.Document.GetTokenText(e.HitTestResult.Token))
                                End If
                            End If

                    End Select
                End If
                ' Logged for every click outside target 10, whether or not a link was opened.
                WriteLine("ViewMouseDown: " & e.ToString())
        End Select
    End Sub

    ''' <summary>
    ''' Sets tooltips only for tokens of a dynamic syntax language whose key is "C#". Tokens from
    ''' any other language get no tooltip from here.
    ''' </summary>
    Private Sub editor_ViewMouseHover(ByVal sender As Object, ByVal e As EditorViewMouseEventArgs) Handles editor.ViewMouseHover
        If e.HitTestResult.Token IsNot Nothing Then
            Dim language As SyntaxLanguage = e.HitTestResult.Token.Language
            If TypeOf language Is ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicSyntaxLanguage AndAlso language.Key = "C#" Then
                Select Case e.HitTestResult.Token.Key
                    Case "CommentURLToken", "MultiLineCommentURLToken", "XMLCommentURLToken"
                        ' The tooltip text uses the same bold and line-break tags that the
                        ' member-list descriptions use.
                        e.ToolTipText = editor.Document.GetTokenText(e.HitTestResult.Token) & "<br/><b>CTRL + click to follow link</b>"
                    Case Else
                        ' Only an identifier whose text is exactly "System" gets a namespace
                        ' tooltip. Other identifiers get none.
                        If (e.HitTestResult.Token.Key = "IdentifierToken") AndAlso (editor.Document.GetTokenText(e.HitTestResult.Token) = "System") Then
                            ' Put a tooltip on the shared library "System"
                            e.ToolTipText = "namespace <b>System</b>"
                        End If
                End Select
            End If
        End If
    End Sub

    Private Sub editor_ViewSplitAdded(ByVal sender As Object, e As SyntaxEditorSplitEventArgs) Handles editor.ViewSplitAdded
        WriteLine("ViewSplitAdded: " & e.ToString())
    End Sub

    ''' <summary>
    ''' Split moves are not logged, unlike split adds and removes.
    ''' </summary>
    Private Sub editor_ViewSplitMoved(ByVal sender As Object, e As SyntaxEditorSplitEventArgs) Handles editor.ViewSplitMoved
    End Sub

    Private Sub editor_ViewSplitRemoved(ByVal sender As Object, e As SyntaxEditorSplitEventArgs) Handles editor.ViewSplitRemoved
        WriteLine("ViewSplitRemoved: " & e.ToString())
    End Sub

    Private Sub DynamicallyCreateLanguageDefinition()
        ' Nothing to do
    End Sub

    ''' <summary>
    ''' Maps each AppAction to one editor operation, and a value with no case does nothing. The
    ''' IntelliPrompt actions check that the language at the caret supports the feature first, so in
    ''' other languages they do nothing.
    ''' </summary>
    Private Sub ExecuteAppAction(ByVal action As AppAction)
        Select Case action
            Case AppAction.EditCapitalize
                editor.SelectedView.ChangeCharacterCasing(CharacterCasing.Normal)

            Case AppAction.EditClearBookmarks
                ' Removes all bookmark indicators from the whole document, not just the current
                ' line.
                editor.Document.LineIndicators.Clear(BookmarkLineIndicator.DefaultName)

            Case AppAction.EditCommentSelection
                editor.SelectedView.CommentLines()

            Case AppAction.EditCompleteWord
                If editor.SelectedView.GetCurrentLanguageForContext().IntelliPromptMemberListSupported Then
                    editor.SelectedView.GetCurrentLanguageForContext().IntelliPromptCompleteWord(editor)
                End If

            Case AppAction.EditConvertSpacesToTabs
                editor.SelectedView.ConvertSpacesToTabs()

            Case AppAction.EditConvertTabsToSpaces
                editor.SelectedView.ConvertTabsToSpaces()

            Case AppAction.EditCopy
                editor.SelectedView.CopyToClipboard()

            Case AppAction.EditCopyAndAppend
                editor.SelectedView.CopyAndAppendToClipboard()

            Case AppAction.EditCut
                editor.SelectedView.CutToClipboard()

            Case AppAction.EditCutAndAppend
                editor.SelectedView.CutAndAppendToClipboard()

            Case AppAction.EditDelete
                editor.SelectedView.Delete()

            Case AppAction.EditDeleteBlankLines
                editor.SelectedView.DeleteBlankLines()

            Case AppAction.EditDeleteHorizontalWhitespace
                editor.SelectedView.DeleteHorizontalWhitespace()

            Case AppAction.EditDeleteLine
                editor.SelectedView.DeleteLine()

            Case AppAction.EditDuplicateLine
                editor.SelectedView.DuplicateLine()

            Case AppAction.EditEnableBookmark
                ' IndexOf returns -1 when the current line has no bookmark, and then nothing
                ' changes.
                Dim index As Integer = editor.SelectedView.CurrentDocumentLine.LineIndicators.IndexOf(BookmarkLineIndicator.DefaultName)
                If index <> -1 Then
                    ' Flips the bookmark's CanNavigateTo flag in place, and Invalidate repaints
                    ' the editor so the changed bookmark is drawn again.
                    DirectCast(editor.SelectedView.CurrentDocumentLine.LineIndicators(index), BookmarkLineIndicator).CanNavigateTo = Not DirectCast(editor.SelectedView.CurrentDocumentLine.LineIndicators(index), BookmarkLineIndicator).CanNavigateTo
                    editor.Invalidate()
                End If

            Case AppAction.EditIndent
                editor.SelectedView.Indent()

            Case AppAction.EditInsertFile
                ' The filter is set every time because the same dialog is also used for language
                ' definitions with a different filter.
                openFileDialog.Filter = "Text Documents (*.txt)|*.txt|All Documents (*.*)|*.*"
                ' Any result other than Cancel inserts the chosen file at the selection.
                If (openFileDialog.ShowDialog() <> DialogResult.Cancel) Then
                    editor.SelectedView.InsertFile(openFileDialog.FileName)
                End If

            Case AppAction.EditListMembers
                If editor.SelectedView.GetCurrentLanguageForContext().IntelliPromptMemberListSupported Then
                    editor.SelectedView.GetCurrentLanguageForContext().ShowIntelliPromptMemberList(editor)
                End If

            Case AppAction.EditMakeLowercase
                editor.SelectedView.ChangeCharacterCasing(CharacterCasing.Lower)

            Case AppAction.EditMakeUppercase
                editor.SelectedView.ChangeCharacterCasing(CharacterCasing.Upper)

            Case AppAction.EditNextBookmark
                editor.SelectedView.GotoNextLineIndicator(BookmarkLineIndicator.DefaultName)

            Case AppAction.EditOutdent
                editor.SelectedView.Outdent()

            Case AppAction.EditParameterInfo
                If editor.SelectedView.GetCurrentLanguageForContext().IntelliPromptParameterInfoSupported Then
                    editor.SelectedView.GetCurrentLanguageForContext().ShowIntelliPromptParameterInfo(editor)
                End If

            Case AppAction.EditPaste
                editor.SelectedView.PasteFromClipboard()

            Case AppAction.EditPreviousBookmark
                editor.SelectedView.GotoPreviousLineIndicator(BookmarkLineIndicator.DefaultName)

            Case AppAction.EditQuickInfo
                If editor.SelectedView.GetCurrentLanguageForContext().IntelliPromptQuickInfoSupported Then
                    editor.SelectedView.GetCurrentLanguageForContext().ShowIntelliPromptQuickInfo(editor)
                End If

            Case AppAction.EditRedo
                editor.Document.UndoRedo.Redo()

            Case AppAction.EditTabifySelectedLines
                editor.SelectedView.TabifySelectedLines()

            Case AppAction.EditToggleBookmark
                ' Toggles a bookmark: the current line's bookmark is removed if present, otherwise
                ' a new one is added to the document at the caret's line.
                If editor.SelectedView.CurrentDocumentLine.LineIndicators.Contains(BookmarkLineIndicator.DefaultName) Then
                    editor.SelectedView.CurrentDocumentLine.LineIndicators.Clear(BookmarkLineIndicator.DefaultName)
                Else
                    editor.Document.LineIndicators.Add(New BookmarkLineIndicator(), editor.Caret.DocumentPosition.Line)
                End If

            Case AppAction.EditToggleCase
                editor.SelectedView.ToggleCharacterCasing()

            Case AppAction.EditTransposeCharacters
                editor.SelectedView.TransposeCharacters()

            Case AppAction.EditTransposeLines
                editor.SelectedView.TransposeLines()

            Case AppAction.EditTransposeWords
                editor.SelectedView.TransposeWords()

            Case AppAction.EditTrimTrailingWhitespace
                editor.SelectedView.TrimTrailingWhitespace()

            Case AppAction.EditUncommentSelection
                editor.SelectedView.UncommentLines()

            Case AppAction.EditUndo
                editor.Document.UndoRedo.Undo()

            Case AppAction.EditUntabifySelectedLines
                editor.SelectedView.UntabifySelectedLines()

            Case AppAction.FilePageSetup
                editor.ShowPageSetupForm(Me)

            Case AppAction.FilePrint
                editor.Print(True)

            Case AppAction.FilePrintPreview
                editor.PrintPreview()

            Case AppAction.OutliningHideSelection
                ' Creates an outlining node over the selection. When a node is made, the selection
                ' start moves to the node's end offset before the node collapses, so the selection
                ' starts after the hidden text.
                Dim node As OutliningNode = editor.SelectedView.CreateOutliningNodeFromSelection(Nothing)
                If node IsNot Nothing Then
                    editor.SelectedView.Selection.StartOffset = node.EndOffset
                    node.Expanded = False
                End If

            Case AppAction.OutliningStartAutomaticOutlining
                editor.Document.Outlining.Mode = OutliningMode.Automatic

            Case AppAction.OutliningStopOutlining
                ' Clearing the nodes and switching to manual mode together leave the document with
                ' no outlining until automatic mode is chosen again.
                editor.Document.Outlining.Clear()
                editor.Document.Outlining.Mode = OutliningMode.Manual
                editor.RefreshOutlining()

            Case AppAction.OutliningStopHidingCurrent
                ' Finds the node that holds the caret.
                Dim node As OutliningNode = editor.Document.Outlining.RootNode.FindNodeRecursive(editor.Caret.Offset)
                If node IsNot Nothing Then
                    ' The range is taken before the node is removed, and then only that range is
                    ' refreshed.
                    Dim range As New TextRange(node.StartOffset, node.EndOffset)
                    editor.Document.Outlining.Remove(node, False)
                    editor.RefreshOutlining(range)
                End If

            Case AppAction.OutliningToggleAllOutlining
                ' Toggles all outlining nodes that exist
                Dim state As Boolean = True
                If editor.Document.Outlining.RootNode.Count > 0 Then
                    state = editor.Document.Outlining.RootNode(0).Expanded
                End If

                ' Check to see if caret is in a node and use this state instead
                Dim node As OutliningNode = editor.Document.Outlining.RootNode.FindNodeRecursive(editor.Caret.Offset)
                ' If no node holds the caret offset, the offset one character back is tried, which
                ' catches a caret sitting just after a node. For example, if the caret is inside a
                ' collapsed node, state is False and every node is expanded.
                If node IsNot Nothing Then
                    state = node.Expanded
                ElseIf editor.Caret.Offset > 0 Then
                    node = editor.Document.Outlining.RootNode.FindNodeRecursive(editor.Caret.Offset - 1)
                    If node IsNot Nothing Then
                        state = node.Expanded
                    End If
                End If

                ' One state decides the whole toggle: an expanded reference node collapses all
                ' descendants, and a collapsed one expands them all.
                If state Then
                    editor.Document.Outlining.RootNode.CollapseDescendants()
                Else
                    editor.Document.Outlining.RootNode.ExpandDescendants()
                End If

            Case AppAction.OutliningToggleOutliningExpansion
                ' Uses the same caret and caret-minus-one lookup as the toggle-all case, but flips
                ' only the node found.
                Dim node As OutliningNode = editor.Document.Outlining.RootNode.FindNodeRecursive(editor.Caret.Offset)
                If node IsNot Nothing Then
                    node.ToggleExpansion()
                ElseIf editor.Caret.Offset > 0 Then
                    node = editor.Document.Outlining.RootNode.FindNodeRecursive(editor.Caret.Offset - 1)
                    If node IsNot Nothing Then
                        node.ToggleExpansion()
                    End If
                End If

            Case AppAction.SearchFindReplace
                ' One find/replace form is kept in a field and created on first use. Because of
                ' this, the StatusChanged handler is attached only once.
                If (Me.findReplaceForm Is Nothing) Then
                    Me.findReplaceForm = New FindReplaceForm(editor, Me.findReplaceOptions)
                    AddHandler Me.findReplaceForm.StatusChanged, AddressOf findReplaceForm_StatusChanged
                End If
                Me.findReplaceForm.Owner = Me
                ' A form that is already open is brought forward instead of shown again.
                If Me.findReplaceForm.Visible Then
                    Me.findReplaceForm.Activate()
                Else
                    Me.findReplaceForm.Show()
                End If

            Case AppAction.ToolsHighlightingStyleEditor
                ' User clicked the Highlighting Style Editor
                Dim styleForm As StyleEditorForm = New StyleEditorForm(editor)
                ' The style editor is modal, and it is disposed as soon as it closes.
                styleForm.ShowDialog(Me)
                styleForm.Dispose()

            Case AppAction.ToolsMacrosCancel
                ' Macro actions go through the selected view's edit command path instead of
                ' calling the editor directly.
                editor.SelectedView.RaiseEditCommand(New CancelMacroRecordingCommand())

            Case AppAction.ToolsMacrosPause
                editor.SelectedView.RaiseEditCommand(New PauseResumeMacroRecordingCommand())

            Case AppAction.ToolsMacrosRecord
                ' Start/stop macro recording
                editor.SelectedView.RaiseEditCommand(New ToggleMacroRecordingCommand())

            Case AppAction.ToolsMacrosRun
                ' Play the current macro
                editor.SelectedView.RaiseEditCommand(New RunMacroCommand())


            Case AppAction.ToolsTextStatistics
                ' With a selection, only its statistics are shown. With none, the whole document's
                ' statistics are shown.
                If editor.SelectedView.Selection.Length > 0 Then
                    editor.SelectedView.GetTextStatisticsForSelectedText().Show(Me, "Selected Text Statistics")
                Else
                    editor.Document.GetTextStatistics().Show(Me, "Document Statistics")
                End If

            Case AppAction.ToolsSpellCheck
                Dim spellForm As New SpellCheckForm(editor)
                spellForm.CheckSpelling()

            Case AppAction.ToolsDebugUsingVisualStudio
                ' Debugging is handed off through the StartVisualStudio event, so what happens
                ' next depends on the event's subscribers.
                RaiseEvent StartVisualStudio(Me, New EventArgs)

            Case AppAction.WindowNoSplits, AppAction.WindowSplitFourWay, AppAction.WindowSplitHorizontally, AppAction.WindowSplitVertically
                ' All four actions use the four-way split type, and the two flags then choose
                ' which splits are shown. For example, WindowSplitHorizontally turns the
                ' horizontal split on and the vertical split off, and WindowNoSplits turns both
                ' off.
                editor.SplitType = SyntaxEditorSplitType.FourWay
                Select Case action
                    Case AppAction.WindowNoSplits
                        editor.HasHorizontalSplit = False
                        editor.HasVerticalSplit = False

                    Case AppAction.WindowSplitFourWay
                        editor.HasHorizontalSplit = True
                        editor.HasVerticalSplit = True

                    Case AppAction.WindowSplitHorizontally
                        editor.HasHorizontalSplit = True
                        editor.HasVerticalSplit = False

                    Case AppAction.WindowSplitVertically
                        editor.HasHorizontalSplit = False
                        editor.HasVerticalSplit = True

                End Select

        End Select
    End Sub

    ''' <summary>
    ''' Loads a language definition file chosen by the user, using EncryptionKey.
    ''' </summary>
    Private Sub LoadEncryptedXmlLanguageDefinition()
        Try
            ' The filter is set here because the shared dialog may still hold the text-file filter
            ' from EditInsertFile.
            Me.openFileDialog.Filter = "Encrypted XML Language Definitions (*.*)|*.*"
            If (Me.openFileDialog.ShowDialog() = DialogResult.Cancel) Then
                Exit Sub
            End If

            Dim start As DateTime = DateTime.Now

            '~ The key must be greater than Integer.MinValue and less than Integer.MaxValue
            editor.Document.LoadLanguageFromXml(openFileDialog.FileName, EncryptionKey)

            ' Check for copyright information
            If editor.Document.Language.Properties("Copyright") IsNot Nothing Then
            End If

        Catch ex As Exception
            If Not TypeOf (ex) Is InvalidLanguageDefinitionException Then
            End If

            ' Any exception resets the document's language, so a failed load does not keep a
            ' language taken from the file.
            editor.Document.ResetLanguage()
        End Try
    End Sub

#End Region

End Class
