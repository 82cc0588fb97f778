' Handles the SyntaxEditor control's events for the script editor form and keeps the form's menus,
' toolbar buttons and status panels in step with the editor. Many events are only logged through
' WriteLine. Others refresh the UI: the Window menu's check marks, the undo/redo, comment and
' macro controls, and the status panels for caret, token, lexical state and nesting. Text changes
' and key presses restart two one-shot timers that both call handleCompileTimer, one after 5
' seconds and one after 15 seconds. Loading a language picks the document's language data and
' shows or hides the type/member drop-down. A paste schedules a "Paste" smart tag through
' BeginInvoke, and clicking that tag opens a small undo menu.
Imports ActiproSoftware.WinUICore
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom


Partial Public Class ScriptEditorActipro
	Inherits System.Windows.Forms.Form

	Private Sub windowMenuItem_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles windowMenuItem.Popup
		' The check marks are derived each time the menu opens, so they always match the current
		' split positions. For non-negative positions exactly one of the four tests is true. For
		' example, a horizontal position of 120 with a vertical position of 0 checks only Split
		' Horizontally.
		windowNoSplitsMenuItem.Checked = editor.HorizontalSplitPosition = 0 AndAlso editor.VerticalSplitPosition = 0
		windowSplitFourWayMenuItem.Checked = editor.HorizontalSplitPosition > 0 AndAlso editor.VerticalSplitPosition > 0
		windowSplitHorizontallyMenuItem.Checked = editor.HorizontalSplitPosition > 0 AndAlso editor.VerticalSplitPosition = 0
		windowSplitVerticallyMenuItem.Checked = editor.HorizontalSplitPosition = 0 AndAlso editor.VerticalSplitPosition > 0
	End Sub

	Private Sub windowNoSplitsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles windowNoSplitsMenuItem.Click
		' Each split menu item only forwards its AppAction to ExecuteAppAction. The split
		' positions that the action leaves behind are what the Popup handler reads the next time
		' the menu opens.
		ExecuteAppAction(AppAction.WindowNoSplits)
	End Sub

	Private Sub windowSplitFourWayMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles windowSplitFourWayMenuItem.Click
		ExecuteAppAction(AppAction.WindowSplitFourWay)
	End Sub

	Private Sub windowSplitHorizontallyMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles windowSplitHorizontallyMenuItem.Click
		ExecuteAppAction(AppAction.WindowSplitHorizontally)
	End Sub

	Private Sub windowSplitVerticallyMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles windowSplitVerticallyMenuItem.Click
		ExecuteAppAction(AppAction.WindowSplitVertically)
	End Sub

	Private Sub editor_AutoReplacePerformed(ByVal sender As Object, ByVal e As AutoReplaceEventArgs) Handles editor.AutoReplacePerformed
		' Writes the argument object's string form to the log.
		WriteLine("AutoReplacePerformed: " & e.ToString())
	End Sub

	Private Sub editor_CodeSnippetActivating(ByVal sender As Object, ByVal e As CodeSnippetEventArgs) Handles editor.CodeSnippetActivating
		WriteLine("CodeSnippetActivating: " & e.ToString())
	End Sub

	Private Sub editor_CodeSnippetDeactivated(ByVal sender As Object, ByVal e As CodeSnippetEventArgs) Handles editor.CodeSnippetDeactivated
		WriteLine("CodeSnippetDeactivated: " & e.ToString())
	End Sub

	Private Sub editor_CodeSnippetFieldActivated(ByVal sender As Object, ByVal e As CodeSnippetFieldEventArgs) Handles editor.CodeSnippetFieldActivated
		WriteLine("CodeSnippetFieldActivated: " & e.ToString())
	End Sub

	Private Sub editor_CodeSnippetFieldDeactivating(ByVal sender As Object, ByVal e As CodeSnippetFieldEventArgs) Handles editor.CodeSnippetFieldDeactivating
		WriteLine("CodeSnippetFieldDeactivating: " & e.ToString())
	End Sub

	Private Sub editor_CodeSnippetFieldModified(ByVal sender As Object, ByVal e As CodeSnippetFieldEventArgs) Handles editor.CodeSnippetFieldModified
		WriteLine("CodeSnippetFieldModified: " & e.ToString())
	End Sub

	Private Sub editor_ContextMenuRequested(ByVal sender As Object, ByVal e As ContextMenuRequestEventArgs) Handles editor.ContextMenuRequested
		WriteLine("ContextMenuRequested: " & e.MenuLocation.ToString())
	End Sub

	Private Sub editor_CutCopyDrag(ByVal sender As Object, ByVal e As CutCopyDragEventArgs) Handles editor.CutCopyDrag
	End Sub

	Private Sub editor_DocumentIndicatorAdded(ByVal sender As Object, ByVal e As IndicatorEventArgs) Handles editor.DocumentIndicatorAdded
	End Sub

	Private Sub editor_DocumentIndicatorRemoved(ByVal sender As Object, ByVal e As IndicatorEventArgs) Handles editor.DocumentIndicatorRemoved
	End Sub

	Private Sub editor_DocumentIndicatorResized(ByVal sender As Object, ByVal e As IndicatorEventArgs) Handles editor.DocumentIndicatorResized
	End Sub

	Private Sub editor_DocumentModifiedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles editor.DocumentModifiedChanged
		WriteLine("DocumentModifiedChanged: Modified=" & editor.Document.Modified.ToString())
	End Sub

	Private Sub editor_DocumentSyntaxLanguageLoaded(ByVal sender As Object, ByVal e As SyntaxLanguageEventArgs) Handles editor.DocumentSyntaxLanguageLoaded
		' Set the language data according to the language
		If TypeOf e.Language Is Dom.DotNetSyntaxLanguage Then
			' Setup language data
			dotNetProjectResolver.CodeSnippetFolders.Clear()
			' The folder list is cleared first, so switching languages replaces the snippet folder
			' instead of adding to it. Any .NET language whose key is not "C#" gets the VB folder.
			If e.Language.Key = "C#" Then
				dotNetProjectResolver.CodeSnippetFolders.Add(cSharpCodeSnippetFolder)
			Else
				dotNetProjectResolver.CodeSnippetFolders.Add(vbCodeSnippetFolder)
			End If
			' The same dotNetProjectResolver instance is reassigned on every .NET language load.
			' Only its snippet folder list changes between loads.
			editor.Document.LanguageData = dotNetProjectResolver
		ElseIf TypeOf e.Language Is Addons.Xml.XmlSyntaxLanguage Then
			' Setup language data
			editor.Document.LanguageData = New Addons.Xml.XmlSchemaResolver()
		Else
			' Languages other than .NET and XML get no language data, so a resolver from the
			' previous language does not stay attached.
			editor.Document.LanguageData = Nothing
		End If

		' Comment and uncomment are enabled only when the language defines a line comment
		' delimiter. The button and the menu item are set from the same test, so they never
		' disagree.
		editCommentSelectionButton.Enabled = e.Language.LineCommentDelimiter IsNot Nothing
		editCommentSelectionMenuItem.Enabled = e.Language.LineCommentDelimiter IsNot Nothing
		editUncommentSelectionButton.Enabled = e.Language.LineCommentDelimiter IsNot Nothing
		editUncommentSelectionMenuItem.Enabled = e.Language.LineCommentDelimiter IsNot Nothing

		' Display type member drop down and events tab if .NET language
		If TypeOf e.Language Is Dom.DotNetSyntaxLanguage Then
			' The type/member drop-down is bound to the editor only for .NET languages and is
			' unbound otherwise. Each case also switches the right-hand tab, to the events tab or
			' to the properties tab.
			Me.typeMemberDropDownList.SyntaxEditor = editor
			Me.typeMemberDropDownList.Visible = True
			rightTabControl.SelectedTab = tpEvents
		Else
			Me.typeMemberDropDownList.SyntaxEditor = Nothing
			Me.typeMemberDropDownList.Visible = False
			rightTabControl.SelectedTab = propertiesTabPage
		End If

		' Logs the language collection that the loaded language belongs to.
		Dim synLangCollection = SyntaxLanguage.GetLanguageCollection(e.Language)
		WriteLine("SyntaxLanguageLoaded: " & synLangCollection.ToString())


	End Sub

	Private Sub editor_DocumentTextChanged(ByVal sender As Object, ByVal e As DocumentModificationEventArgs) Handles editor.DocumentTextChanged

		'---- Real-time compilation (has a longer delay) ------
		If Me.compileTimer Is Nothing Then
			' The state True passed here reaches handleCompileTimer, which tells this call apart
			' from the syntax-check timer's False. Timeout.Infinite as the period makes the timer
			' fire once. Its callback runs on a thread-pool thread, not the UI thread.
			Me.compileTimer = New System.Threading.Timer(New Threading.TimerCallback(AddressOf handleCompileTimer), True, 15000, Threading.Timeout.Infinite)
		Else
			' Change restarts the 15-second countdown on each edit. The compile therefore runs
			' only after 15 seconds with no further changes.
			compileTimer.Change(15000, Threading.Timeout.Infinite)
		End If

		'---- Quick syntax check (shorter delay) ------
		If Me.syntaxCheckTimer Is Nothing Then
			' Same callback with state False for the syntax check, on a shorter 5000 ms one-shot
			' delay. The two timers are independent, so both fire after a pause in editing, 5 s
			' and 15 s after the last change.
			Me.syntaxCheckTimer = New System.Threading.Timer(New Threading.TimerCallback(AddressOf handleCompileTimer), False, 5000, Threading.Timeout.Infinite)
		Else
			' Rescheduling here works like the compile timer above, but with the shorter 5-second
			' delay.
			syntaxCheckTimer.Change(5000, Threading.Timeout.Infinite)
		End If
	End Sub

	Private Sub editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles editor.KeyDown

		' Key presses also push both timers back, including keys that do not change the text, such
		' as the arrow keys. The timers are only restarted if a text change has already created
		' them, so key presses before the first edit schedule nothing.
		If Me.syntaxCheckTimer IsNot Nothing Then
			syntaxCheckTimer.Change(5000, Threading.Timeout.Infinite)
		End If

		If Me.compileTimer IsNot Nothing Then
			compileTimer.Change(15000, Threading.Timeout.Infinite)
		End If


	End Sub

	''' <summary>
	''' The enabled states are updated only when the event reports that they may have changed. The
	''' menu item and the toolbar button for each command are set from the same CanUndo or CanRedo
	''' value.
	''' </summary>
	Private Sub editor_DocumentUndoRedoStateChanged(ByVal sender As Object, ByVal e As UndoRedoStateChangedEventArgs) Handles editor.DocumentUndoRedoStateChanged
		If e.EnabledStatesChanged Then
			Me.editUndoMenuItem.Enabled = editor.Document.UndoRedo.CanUndo
			Me.editUndoButton.Enabled = editor.Document.UndoRedo.CanUndo
			Me.editRedoMenuItem.Enabled = editor.Document.UndoRedo.CanRedo
			Me.editRedoButton.Enabled = editor.Document.UndoRedo.CanRedo
		End If
	End Sub

	Private Sub editor_IncrementalSearch(ByVal sender As System.Object, ByVal e As ActiproSoftware.SyntaxEditor.IncrementalSearchEventArgs) Handles editor.IncrementalSearch
		Select Case e.EventType
			Case IncrementalSearchEventType.Deactivated
				SetStatusMessage("Ready")
			Case IncrementalSearchEventType.Activated, IncrementalSearchEventType.Search
				' An empty find text counts as a match, so "(not found)" appears only after text
				' has been typed and returned no results. For example, "abc" with zero results
				' while searching up shows "Reverse Incremental Search: abc (not found)".
				If editor.SelectedView.FindReplace.IncrementalSearch.FindText.Length = 0 OrElse e.ResultSet.Count > 0 Then
					Dim message As String = "Incremental Search: " & editor.SelectedView.FindReplace.IncrementalSearch.FindText
					If editor.SelectedView.FindReplace.IncrementalSearch.SearchUp Then
						message = "Reverse " & message
					End If
					SetStatusMessage(message)
				Else
					Dim message As String = "Incremental Search: " & editor.SelectedView.FindReplace.IncrementalSearch.FindText & " (not found)"
					If editor.SelectedView.FindReplace.IncrementalSearch.SearchUp Then
						message = "Reverse " & message
					End If
					SetStatusMessage(message)
				End If
			' Ignored characters leave the status message unchanged.
			Case IncrementalSearchEventType.CharacterIgnored
		End Select

	End Sub

	''' <summary>
	''' When the list closes without being cancelled, the log names the item being completed.
	''' </summary>
	Private Sub editor_IntelliPromptMemberListClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles editor.IntelliPromptMemberListClosing
		If e.Cancel Then
			WriteLine("IntelliPromptMemberListClosing: (Cancelled)")
		Else
			WriteLine("IntelliPromptMemberListClosing: Perform auto-complete for " & editor.IntelliPrompt.MemberList.SelectedItem.Text)
		End If

	End Sub

	Private Sub editor_IntelliPromptMemberListSelectedItemChanged(ByVal sender As Object, ByVal e As EventArgs) Handles editor.IntelliPromptMemberListSelectedItemChanged
		' SelectedItem can be Nothing when no item is highlighted, so that case is logged as
		' "(None)".
		If editor.IntelliPrompt.MemberList.SelectedItem IsNot Nothing Then
			WriteLine("IntelliPromptMemberListSelectedItemChanged: " & editor.IntelliPrompt.MemberList.SelectedItem.Text)
		Else
			WriteLine("IntelliPromptMemberListSelectedItemChanged: (None)")
		End If
	End Sub

	Private Sub editor_IntelliPromptSmartTagClicked(ByVal sender As Object, ByVal e As EventArgs) Handles editor.IntelliPromptSmartTagClicked
		WriteLine("IntelliPromptSmartTagClicked: " & editor.IntelliPrompt.SmartTag.ActiveSmartTag.Key)

		' Only the "Paste" tag added by AddPasteSmartTag has a menu. For any other key, the tag is
		' simply logged and hidden.
		Select Case editor.IntelliPrompt.SmartTag.ActiveSmartTag.Key
			Case "Paste"
				Dim smartTagMenu As New OwnerDrawContextMenu
				smartTagMenu.ImageList = imageList
				' The active smart tag is passed to the menu item, and
				' smartTagContextMenuItem_Click handles the click. Ctrl+Z appears next to the item
				' as its shortcut.
				smartTagMenu.MenuItems.Add(New OwnerDrawMenuItem("Undo the Paste Operation", editUndoButton.ImageIndex, New EventHandler(AddressOf smartTagContextMenuItem_Click), Shortcut.CtrlZ, editor.IntelliPrompt.SmartTag.ActiveSmartTag))
				smartTagMenu.MenuItems.Add(New OwnerDrawMenuItem("-"))
				smartTagMenu.MenuItems.Add(New OwnerDrawMenuItem("Cancel"))
				' PointToClient converts the tag's bounds into editor client coordinates, so the
				' menu opens just below the tag's bottom-left corner.
				smartTagMenu.Show(editor, editor.PointToClient(New Point(editor.IntelliPrompt.SmartTag.Bounds.Left, editor.IntelliPrompt.SmartTag.Bounds.Bottom)))
		End Select

		' The tag is hidden after every click, whether or not a menu was shown.
		editor.IntelliPrompt.SmartTag.Hide()
	End Sub

	Private Sub editor_KeyTyped(ByVal sender As Object, ByVal e As KeyTypedEventArgs) Handles editor.KeyTyped
	End Sub

	Private Sub editor_KeyTyping(ByVal sender As Object, ByVal e As KeyTypingEventArgs) Handles editor.KeyTyping
		' Add view data for specific key sequences
		If e.KeyChar = "("c Then

			' The language is taken from the token at the selection end, so a language nested
			' inside the document is recognised, not only the document's root language.
			Dim stream As TextStream = editor.Document.GetTextStream(editor.SelectedView.Selection.EndOffset)
			Dim language = stream.Token.Language

			' Only dynamic languages are handled here
			If TypeOf language Is Addons.Dynamic.DynamicSyntaxLanguage Then

				If language.Key = "C#" Then

					Dim methodNameEndOffset = editor.SelectedView.Selection.EndOffset
					' The 10 characters before the caret are compared with "Invalidate", which is
					' 10 characters long. The offset check keeps the start from going negative.
					' For example, with the caret at 25, the text from 15 to 25 is compared.
					If methodNameEndOffset >= 10 AndAlso editor.Document.GetSubstring(methodNameEndOffset - 10, 10) = "Invalidate" Then

						' Old entries are cleared first so that the two overloads below do not
						' pile up on repeated "(" presses.
						editor.IntelliPrompt.ParameterInfo.Info.Clear()
						editor.IntelliPrompt.ParameterInfo.Info.Add("void <b>Control.Invalidate</b>()<br/>Invalidates the entire surface of the control and causes the control to be redrawn.")
						editor.IntelliPrompt.ParameterInfo.Info.Add("void Control.Invalidate(<b>System.Drawing.Rectangle rc</b>, bool invalidateChildren)<br/><b>rc:</b> A System.Drawing.Rectangle object that represents the region to invalidate.")
						' The parameter info is anchored at the start of the method name rather
						' than at the caret.
						editor.IntelliPrompt.ParameterInfo.Show(methodNameEndOffset - 10)
					End If

				End If

			End If

		End If
	End Sub

	Private Sub editor_MacroRecordingStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles editor.MacroRecordingStateChanged
		WriteLine(String.Format("MacroRecordingStateChanged: {0}", editor.MacroRecording.State))

		Select Case editor.MacroRecording.State
			Case MacroRecordingState.Recording
				' Recording
				messagePanel.Text = "Macro recording is active"
				' Toolbar
				toolsMacrosRunButton.Enabled = False
				' The record button and the record menu item always get the same image index, so
				' their icons change together.
				toolsMacrosRecordButton.ImageIndex = 24
				toolsMacrosRecordMenuItem.ImageIndex = 24
				toolsMacrosRecordButton.ToolTipText = "Stop Recording"
				toolsMacrosPauseButton.Enabled = True
				toolsMacrosPauseButton.Pushed = False
				toolsMacrosPauseButton.ToolTipText = "Pause Recording"
				toolsMacrosCancelButton.Enabled = True
			Case MacroRecordingState.Paused
				messagePanel.Text = "Macro recording is paused"
				' Toolbar
				toolsMacrosPauseButton.Pushed = True
				toolsMacrosPauseButton.ToolTipText = "Resume Recording"
			' This branch covers every state other than Recording and Paused, and resets all macro
			' controls to their idle state.
			Case Else
				' Not Recording
				messagePanel.Text = Nothing
				' Run becomes available only after a macro has been recorded.
				toolsMacrosRunButton.Enabled = (editor.MacroRecording.LastMacroCommand IsNot Nothing)
				toolsMacrosRecordButton.ImageIndex = 23
				toolsMacrosRecordMenuItem.ImageIndex = 23
				toolsMacrosRecordButton.ToolTipText = "Record Macro"
				toolsMacrosPauseButton.Enabled = False
				toolsMacrosPauseButton.Pushed = False
				toolsMacrosPauseButton.ToolTipText = "Pause Recording"
				toolsMacrosCancelButton.Enabled = False
		End Select

		' Update menus with toolbar button properties
		toolsMacrosRunMenuItem.Enabled = toolsMacrosRunButton.Enabled
		' The menu items copy their state from the toolbar buttons after the Select, so the
		' buttons are the single source for both.
		toolsMacrosRecordMenuItem.Text = toolsMacrosRecordButton.ToolTipText
		toolsMacrosPauseMenuItem.Enabled = toolsMacrosPauseButton.Enabled
		toolsMacrosPauseMenuItem.Text = toolsMacrosPauseButton.ToolTipText
		toolsMacrosCancelMenuItem.Enabled = toolsMacrosCancelButton.Enabled


	End Sub

	Private Sub editor_OverwriteModeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles editor.OverwriteModeChanged
		' Logs whether the editor is now in overwrite or insert mode.
		WriteLine("OverwriteModeChanged: " + IIf(editor.OverwriteMode, "Overwrite", "Insert") + " mode")
	End Sub

	Private Sub editor_PasteDragDrop(ByVal sender As Object, ByVal e As PasteDragDropEventArgs) Handles editor.PasteDragDrop
		' The source is logged only when the event arrives without text.
		If e.Text Is Nothing Then
			WriteLine("PasteDragDrop: " & e.Source.ToString())
		End If

		' Allow dropping of files
		If e.DataObject.GetDataPresent(Windows.Forms.DataFormats.FileDrop) Then
			' Only a string array of dropped file paths is handled. Any other data shape leaves
			' e.Text as it was.
			Dim data As Object = e.DataObject.GetData(Windows.Forms.DataFormats.FileDrop)
			If TypeOf data Is String() Then
				If CType(data, String()).Length > 0 Then
					' Only the first dropped file is used. Unless it becomes a snippet below, its
					' path is inserted as the text.
					Dim fileName As String = CType(data, String())(0)
					' Snippets load only on drag-drop, never on paste. The extension test ignores
					' case because the extension is lowercased first.
					If e.Source = PasteDragDropSource.DragDrop AndAlso System.IO.Path.GetExtension(fileName).ToLower() = ".snippet" Then
						' Load code snippet if text is dropped into the active view
						Dim codeSnippets() As ActiproSoftware.SyntaxEditor.CodeSnippet = CodeSnippet.LoadFromXml(fileName)
						If codeSnippets.Length > 0 Then
							' Setting the text to empty inserts nothing, so only the first snippet
							' from the file is activated. The Return also skips the paste smart
							' tag.
							e.Text = String.Empty
							editor.IntelliPrompt.CodeSnippets.Activate(codeSnippets(0))
							Return
						End If
					End If
					' Otherwise insert the file name as text
					e.Text = fileName
				End If
			End If
		End If

		' Hook to smart tag option
		If (e.Source = PasteDragDropSource.Paste) AndAlso (e.Text IsNot Nothing) AndAlso (e.Text.Length > 0) Then
			' The text is not inserted yet, so the tag is added once the paste has completed. It
			' covers the pasted text, starting where the selection begins. For example, a
			' selection starting at 28 and 12 pasted characters give the range 28 to 40.
			Me.BeginInvoke(New Action(Of Integer, Integer)(AddressOf AddPasteSmartTag), editor.SelectedView.Selection.FirstOffset, e.Text.Length)
		End If

	End Sub

	''' <summary>
	''' This runs through BeginInvoke after the paste has been applied. The tag covers the pasted
	''' text, starting at startOffset and spanning length characters. Its "Paste" key is what the
	''' smart tag click handler matches.
	''' </summary>
	Private Sub AddPasteSmartTag(ByVal startOffset As Integer, ByVal length As Integer)
		editor.IntelliPrompt.SmartTag.Add(New SmartTag("Paste", imageList.Images(editPasteButton.ImageIndex), "Options for <b>post-paste</b> operations."), New TextRange(startOffset, startOffset + length))
	End Sub

	Private Sub editor_SelectedViewChanged(ByVal sender As Object, ByVal e As EventArgs) Handles editor.SelectedViewChanged
		WriteLine("SelectedViewChanged")
	End Sub

	Private Sub editor_SelectionChanged(ByVal sender As Object, ByVal e As SelectionEventArgs) Handles editor.SelectionChanged

		' The status text joins line, display column and character with tabs between them.
		positionPanel.Text = "Ln " & e.DisplayCaretDocumentPosition.Line.ToString() & ControlChars.Tab.ToString() & "Col " & e.DisplayCaretCharacterColumn.ToString() & ControlChars.Tab.ToString() & "Ch " & e.DisplayCaretDocumentPosition.Character.ToString()

		' Update current token, language, and state
		Dim caretToken = editor.Document.Tokens.GetTokenAtOffset(editor.Caret.Offset)
		' If the token has no language of its own, the panel falls back to the document's language
		' key.
		If caretToken.Language IsNot Nothing Then
			languagePanel.Text = caretToken.Language.Key
		Else
			languagePanel.Text = editor.Document.Language.Key
		End If

		' If the token has no lexical state object, the panel shows the numeric state ID instead.
		If caretToken.LexicalState IsNot Nothing Then
			statePanel.Text = caretToken.LexicalState.Key
		Else
			statePanel.Text = "State ID: " & caretToken.LexicalStateID.ToString()
		End If

		' " (*)" marks a caret that sits exactly on the token's first character, for example a
		' caret at 40 on a token that starts at 40.
		tokenPanel.Text = caretToken.Key + IIf(editor.Caret.Offset = caretToken.StartOffset, " (*)", String.Empty)
		' The nesting depth is decorated with ">" after it when the token begins a nesting start,
		' "<" before it when the token ends one, and "!" before it at the end of the document. For
		' example, depth 2 on a token that begins a nesting start shows "2>".
		If caretToken.HasFlag(LexicalParseFlags.BeginsNestingStart) Then
			hierarchyLevelPanel.Text = caretToken.NestingDepth.ToString() & ">"
		ElseIf caretToken.HasFlag(LexicalParseFlags.EndsNestingStart) Then
			hierarchyLevelPanel.Text = "<" & caretToken.NestingDepth.ToString()
		ElseIf caretToken.IsDocumentEnd Then
			hierarchyLevelPanel.Text = "!" & caretToken.NestingDepth.ToString()
		Else
			hierarchyLevelPanel.Text = caretToken.NestingDepth.ToString()
		End If

	End Sub

	Private Sub editor_SmartIndent(ByVal sender As Object, ByVal e As SmartIndentEventArgs) Handles editor.SmartIndent
		If TypeOf editor.Document.Language Is ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicSyntaxLanguage Then
			Select Case editor.Document.Language.Key
				' Auto-indent applies only to these curly-brace dynamic languages. Other languages
				' keep the indent the editor proposes.
				Case "C#", "Java", "JScript", "PHP"
					' This will auto-indent curly brace languages properly.  It could be more robust to
					' handle a full range of statements, but this works well for basic code.

					Dim stream As TextStream = editor.Document.GetTextStream(editor.SelectedView.Selection.FirstOffset)

					' The loop walks backwards from the selection start, skipping whitespace
					' tokens. The first other token it meets decides the indent and ends the loop.
					' After "if (x) {" followed by Enter, that token is the open brace, so the
					' indent grows by one level. If only whitespace lies before the selection, the
					' loop stops at offset 0 and the indent is unchanged.
					Dim foundToken As Boolean = False
					Do While stream.Offset > 0
						stream.GoToPreviousToken()
						Select Case stream.Token.Key
							Case "WhitespaceToken"
								Continue Do
							Case "OpenCurlyBraceToken"
								e.IndentAmount += 1
								foundToken = True
							Case Else
								foundToken = True
						End Select
						If foundToken Then
							Exit Do
						End If
					Loop

			End Select
		End If

	End Sub

	Private Sub editor_TokenMouseEnter(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.EditorViewMouseEventArgs) Handles editor.TokenMouseEnter
	End Sub

	Private Sub editor_TokenMouseLeave(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.EditorViewMouseEventArgs) Handles editor.TokenMouseLeave
	End Sub

End Class
