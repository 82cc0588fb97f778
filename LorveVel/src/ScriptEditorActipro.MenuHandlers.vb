' Event handlers for the script editor form's menus, toolbar, document outline tree, errors list
' and property grid selector. Most menu clicks and every toolbar click turn into an AppAction
' value passed to ExecuteAppAction, so the actual edit, print, outlining, search and tools
' behaviour is decided there. A few handlers change editor or document flags directly, and the
' matching menu Popup handlers sync check marks, visibility and texts from that live state just
' before a menu opens. The undo and redo name menus work as pairs: the Popup handler labels item N
' with the Nth entry from the top of the stack, and item N's Click handler then undoes or redoes
' exactly N steps. The navigation handlers turn a tree node Tag or list item Tag into a caret
' offset or selection and hand focus back to the editor.
Imports System.ComponentModel
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.WinUICore

Partial Public Class ScriptEditorActipro
	Inherits Form

#Region "Methods"

#Region " Private Methods "

	''' <summary>
	''' Runs on both checking and unchecking and passes no state along, so UpdateDocumentOutline
	''' must read the form's current state to decide what to show.
	''' </summary>
	Private Sub documentOutlineEnabledCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles documentOutlineEnabledCheckBox.CheckedChanged
		Me.UpdateDocumentOutline()
	End Sub

	''' <summary>
	''' Jumps the caret to the code element behind the double-clicked outline node. A double-click
	''' with no selected node does nothing.
	''' </summary>
	Private Sub documentOutlineTreeView_DoubleClick(sender As Object, e As EventArgs) Handles documentOutlineTreeView.DoubleClick
		If Me.documentOutlineTreeView.SelectedNode IsNot Nothing Then
			' The node is expanded before navigating, so its children stay in view after the jump.
			Me.documentOutlineTreeView.SelectedNode.Expand()
			' Every outline node's Tag must hold an IAstNode. Any other type makes CType throw,
			' and a Nothing Tag leaves astNode Nothing, so the next line throws.
			Dim astNode As IAstNode = CType(Me.documentOutlineTreeView.SelectedNode.Tag, IAstNode)
			Me.editor.Caret.Offset = astNode.NavigationOffset
			' Focus goes back to the editor so the moved caret is shown and typing continues
			' there, not in the tree.
			Me.editor.Focus()
		End If
	End Sub

	''' <summary>
	''' Like most handlers below, this only maps the menu item to an AppAction value.
	''' toolBar_ButtonClick reaches the same ExecuteAppAction, so a menu item and a toolbar button
	''' with the same action behave identically.
	''' </summary>
	Private Sub editCapitalizeMenuItem_Click(sender As Object, e As EventArgs) Handles editCapitalizeMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditCapitalize)
	End Sub

	Private Sub editClearBookmarksMenuItem_Click(sender As Object, e As EventArgs) Handles editClearBookmarksMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditClearBookmarks)
	End Sub

	Private Sub editCommentSelectionMenuItem_Click(sender As Object, e As EventArgs) Handles editCommentSelectionMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditCommentSelection)
	End Sub

	Private Sub editConvertSpacesToTabsMenuItem_Click(sender As Object, e As EventArgs) Handles editConvertSpacesToTabsMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditConvertSpacesToTabs)
	End Sub

	Private Sub editConvertTabsToSpacesMenuItem_Click(sender As Object, e As EventArgs) Handles editConvertTabsToSpacesMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditConvertTabsToSpaces)
	End Sub

	Private Sub editCopyAndAppendMenuItem_Click(sender As Object, e As EventArgs) Handles editCopyAndAppendMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditCopyAndAppend)
	End Sub

	Private Sub editCopyMenuItem_Click(sender As Object, e As EventArgs) Handles editCopyMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditCopy)
	End Sub

	Private Sub editCutAndAppendMenuItem_Click(sender As Object, e As EventArgs) Handles editCutAndAppendMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditCutAndAppend)
	End Sub

	Private Sub editCutMenuItem_Click(sender As Object, e As EventArgs) Handles editCutMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditCut)
	End Sub

	Private Sub editDeleteBlankLinesMenuItem_Click(sender As Object, e As EventArgs) Handles editDeleteBlankLinesMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditDeleteBlankLines)
	End Sub

	Private Sub editDeleteHorizontalWhitespaceMenuItem_Click(sender As Object, e As EventArgs) Handles editDeleteHorizontalWhitespaceMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditDeleteHorizontalWhitespace)
	End Sub

	Private Sub editDeleteLineMenuItem_Click(sender As Object, e As EventArgs) Handles editDeleteLineMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditDeleteLine)
	End Sub

	Private Sub editDeleteMenuItem_Click(sender As Object, e As EventArgs) Handles editDeleteMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditDelete)
	End Sub

	Private Sub editDuplicateLineMenuItem_Click(sender As Object, e As EventArgs) Handles editDuplicateLineMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditDuplicateLine)
	End Sub

	Private Sub editEnableBookmarkMenuItem_Click(sender As Object, e As EventArgs) Handles editEnableBookmarkMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditEnableBookmark)
	End Sub

	''' <summary>
	''' Flips the editor flag directly instead of going through ExecuteAppAction, and leaves the
	''' menu check mark alone; editMenuItem_Popup sets the mark from the flag the next time the menu
	''' opens.
	''' </summary>
	Private Sub editHighlightCurrentLineMenuItem_Click(sender As Object, e As EventArgs) Handles editHighlightCurrentLineMenuItem.Click
		Me.editor.CurrentLineHighlightingVisible = Not Me.editor.CurrentLineHighlightingVisible
	End Sub

	Private Sub editIndentMenuItem_Click(sender As Object, e As EventArgs) Handles editIndentMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditIndent)
	End Sub

	Private Sub editInsertCodeSnippetMenuItem_Click(sender As Object, e As EventArgs) Handles editInsertCodeSnippetMenuItem.Click
		' AndAlso short-circuits, so the snippet popup is only requested when the current language
		' supports code snippets. The method returns only when the popup call reports True.
		If Me.editor.SelectedView.GetCurrentLanguageForContext().IntelliPromptCodeSnippetsSupported AndAlso Me.editor.SelectedView.GetCurrentLanguageForContext().ShowIntelliPromptInsertSnippetPopup(Me.editor, "Insert Snippet:", CodeSnippetTypes.Expansion) Then
			Return
		End If
		' Reached both when the language has no snippet support and when
		' ShowIntelliPromptInsertSnippetPopup returns False, so both cases show the same message.
		MessageBox.Show(Me, "There are no snippets currently loaded for the current language.", "Insert Snippet", MessageBoxButtons.OK, MessageBoxIcon.Information)
	End Sub

	Private Sub editInsertFileAsTextMenuItem_Click(sender As Object, e As EventArgs) Handles editInsertFileAsTextMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditInsertFile)
	End Sub

	Private Sub editMakeLowercaseMenuItem_Click(sender As Object, e As EventArgs) Handles editMakeLowercaseMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditMakeLowercase)
	End Sub

	Private Sub editMakeUppercaseMenuItem_Click(sender As Object, e As EventArgs) Handles editMakeUppercaseMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditMakeUppercase)
	End Sub

	''' <summary>
	''' Line modification marking is a document setting, not a view setting, so it applies to every
	''' view of this document.
	''' </summary>
	Private Sub editMarkLineModificationsMenuItem_Click(sender As Object, e As EventArgs) Handles editMarkLineModificationsMenuItem.Click
		Me.editor.Document.LineModificationMarkingEnabled = Not Me.editor.Document.LineModificationMarkingEnabled
	End Sub

	''' <summary>
	''' Check marks are taken from the editor each time the Edit menu opens, because the two toggle
	''' handlers change the flags without touching Checked. The column guide item is not synced
	''' here.
	''' </summary>
	Private Sub editMenuItem_Popup(sender As Object, e As EventArgs) Handles editMenuItem.Popup
		Me.editHighlightCurrentLineMenuItem.Checked = Me.editor.CurrentLineHighlightingVisible
		Me.editMarkLineModificationsMenuItem.Checked = Me.editor.Document.LineModificationMarkingEnabled
	End Sub

	Private Sub editNextBookmarkMenuItem_Click(sender As Object, e As EventArgs) Handles editNextBookmarkMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditNextBookmark)
	End Sub

	Private Sub editOutdentMenuItem_Click(sender As Object, e As EventArgs) Handles editOutdentMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditOutdent)
	End Sub

	Private Sub editPasteMenuItem_Click(sender As Object, e As EventArgs) Handles editPasteMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditPaste)
	End Sub

	Private Sub editPreviousBookmarkMenuItem_Click(sender As Object, e As EventArgs) Handles editPreviousBookmarkMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditPreviousBookmark)
	End Sub

	Private Sub editRedoMenuItem_Click(sender As Object, e As EventArgs) Handles editRedoMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditRedo)
	End Sub

	Private Sub editShowColumnGuideMenuItem_Click(sender As Object, e As EventArgs) Handles editShowColumnGuideMenuItem.Click
		' For the column guide, the menu item's own Checked value is the source of truth, so it is
		' flipped first and the editor is then rebuilt from it.
		Me.editShowColumnGuideMenuItem.Checked = Not Me.editShowColumnGuideMenuItem.Checked
		' Clearing before adding keeps at most one guide, and it also removes any guide that was
		' added some other way.
		Me.editor.ColumnGuides.Clear()
		If Me.editShowColumnGuideMenuItem.Checked Then
			' The guide sits at character column 80 and is drawn in the system ControlDark colour.
			Me.editor.ColumnGuides.Add(New ColumnGuide(ColumnGuideValueType.Characters, 80, SystemColors.ControlDark))
		End If
		' Forces a repaint so the guide appears or disappears at once.
		Me.editor.Invalidate()
	End Sub

	Private Sub editTabifySelectedLinesMenuItem_Click(sender As Object, e As EventArgs) Handles editTabifySelectedLinesMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditTabifySelectedLines)
	End Sub

	Private Sub editToggleBookmarkMenuItem_Click(sender As Object, e As EventArgs) Handles editToggleBookmarkMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditToggleBookmark)
	End Sub

	Private Sub editToggleCaseMenuItem_Click(sender As Object, e As EventArgs) Handles editToggleCaseMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditToggleCase)
	End Sub

	Private Sub editTransposeCharactersMenuItem_Click(sender As Object, e As EventArgs) Handles editTransposeCharactersMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditTransposeCharacters)
	End Sub

	Private Sub editTransposeLinesMenuItem_Click(sender As Object, e As EventArgs) Handles editTransposeLinesMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditTransposeLines)
	End Sub

	Private Sub editTransposeWordsMenuItem_Click(sender As Object, e As EventArgs) Handles editTransposeWordsMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditTransposeWords)
	End Sub

	Private Sub editTrimTrailingWhitespaceMenuItem_Click(sender As Object, e As EventArgs) Handles editTrimTrailingWhitespaceMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditTrimTrailingWhitespace)
	End Sub

	Private Sub editUncommentSelectionMenuItem_Click(sender As Object, e As EventArgs) Handles editUncommentSelectionMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditUncommentSelection)
	End Sub

	Private Sub editUndoMenuItem_Click(sender As Object, e As EventArgs) Handles editUndoMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditUndo)
	End Sub

	Private Sub editUntabifySelectedLinesMenuItem_Click(sender As Object, e As EventArgs) Handles editUntabifySelectedLinesMenuItem.Click
		Me.ExecuteAppAction(AppAction.EditUntabifySelectedLines)
	End Sub

	''' <summary>
	''' Moves the editor to the location stored in the first selected errors list item. The Tag is
	''' either a TextRange, which is selected as is, or an Integer line number, which selects that
	''' whole line. Other Tag types are ignored.
	''' </summary>
	Private Sub errorsListView_DoubleClick(sender As Object, e As EventArgs) Handles errorsListView.DoubleClick
		' Guards against a double-click with nothing selected. Only SelectedItems(0) is used after
		' this.
		If Me.errorsListView.SelectedItems.Count <= 0 Then
			Return
		End If

		If TypeOf Me.errorsListView.SelectedItems(0).Tag Is TextRange Then
			' Every outlining node is expanded first, so the range cannot stay hidden inside a
			' collapsed region; EnsureVisible then scrolls it into view.
			Me.editor.Document.Outlining.RootNode.ExpandDescendants()

			Dim range As TextRange = CType(Me.errorsListView.SelectedItems(0).Tag, TextRange)
			Me.editor.Document.Outlining.EnsureVisible(range)
			' Selecting the range also places the caret there, and Focus moves the keyboard back
			' to the editor.
			Me.editor.SelectedView.Selection.SelectRange(range)
			Me.editor.Focus()
		ElseIf TypeOf Me.errorsListView.SelectedItems(0).Tag Is Integer Then
			'Select Line
			Dim lineIndex As Integer = CInt(Me.errorsListView.SelectedItems(0).Tag) - 1
			' The Integer Tag is a 1-based line number, so lineIndex is one less; for example, Tag
			' 12 gives line index 11. A Tag of 0, or one past the line count, gives an index that
			' Lines(lineIndex) cannot resolve.
			Dim cStart As Integer = 0
			Dim cEnd As Integer = 0

			' The range runs from column 0 to column Length of that line. For a 20-character line
			' at index 11, it covers positions (11, 0) to (11, 20), converted to document offsets.
			cStart = Me.editor.Document.PositionToOffset(New DocumentPosition(lineIndex, 0))
			cEnd = Me.editor.Document.PositionToOffset(New DocumentPosition(lineIndex, Me.editor.Document.Lines(lineIndex).Length))

			Dim range As New TextRange(cStart, cEnd)
			' Unlike the TextRange branch, no outlining nodes are expanded here first; only
			' EnsureVisible is used for this range.
			Me.editor.Document.Outlining.EnsureVisible(range)
			Me.editor.SelectedView.Selection.SelectRange(range)
			Me.editor.Focus()

		End If
	End Sub

	''' <summary>
	''' Has no Handles clause, so it runs only where it is attached with AddHandler. Close raises
	''' the form's normal closing events.
	''' </summary>
	Private Sub fileExitMenuItem_Click(sender As Object, e As EventArgs)
		Me.Close()
	End Sub

	Private Sub filePageSetupMenuItem_Click(sender As Object, e As EventArgs) Handles filePageSetupMenuItem.Click
		Me.ExecuteAppAction(AppAction.FilePageSetup)
	End Sub

	Private Sub filePrintMenuItem_Click(sender As Object, e As EventArgs) Handles filePrintMenuItem.Click
		Me.ExecuteAppAction(AppAction.FilePrint)
	End Sub

	Private Sub filePrintPreviewMenuItem_Click(sender As Object, e As EventArgs) Handles filePrintPreviewMenuItem.Click
		Me.ExecuteAppAction(AppAction.FilePrintPreview)
	End Sub

	''' <summary>
	''' Mirrors find/replace progress in the status bar. The doubled quotes inside the literals
	''' produce real quote marks, so a search for abc shows: Find: "abc". Change types not listed
	''' here leave the status message unchanged.
	''' </summary>
	Private Sub findReplaceForm_StatusChanged(sender As Object, e As FindReplaceStatusChangeEventArgs)
		Select Case e.ChangeType
			Case FindReplaceStatusChangeType.Find
				Me.SetStatusMessage("Find: """ & e.Options.FindText & """")
				Exit Select
			Case FindReplaceStatusChangeType.Replace
				Me.SetStatusMessage("Replace: """ & e.Options.FindText & """, with: """ & e.Options.ReplaceText & """")
				Exit Select
			Case FindReplaceStatusChangeType.PastDocumentEnd
				Me.SetStatusMessage("Past the end of the document")
				Exit Select
			Case FindReplaceStatusChangeType.Ready
				Me.SetStatusMessage("Ready")
				Exit Select
		End Select
	End Sub

	''' <summary>
	''' Has no Handles clause, so it runs only where it is attached with AddHandler.
	''' </summary>
	Private Sub helpAboutMenuItem_Click(sender As Object, e As EventArgs)
		Me.editor.ShowAboutForm()
	End Sub

	''' <summary>
	''' Both help files are looked up next to the executable through Application.StartupPath and
	''' open at their table of contents.
	''' </summary>
	Private Sub helpContentsMenuItem_Click(sender As Object, e As EventArgs) Handles miHelpDevelopers.Click
		Help.ShowHelp(Me, Application.StartupPath & "\mfdev.chm", HelpNavigator.TableOfContents)
	End Sub

	Private Sub miObjectModel_Click(sender As Object, e As EventArgs) Handles miObjectModel.Click
		Help.ShowHelp(Me, Application.StartupPath & "\ElroVel Object Model.chm", HelpNavigator.TableOfContents)
	End Sub

	''' <summary>
	''' This and the language handlers that follow have no Handles clause, so each runs only where
	''' it is attached with AddHandler. Each one passes a single Language value to
	''' LoadLanguageDefinition, which does all the loading.
	''' </summary>
	Private Sub languageAssemblyMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.Assembly)
	End Sub

	Private Sub languageBatchFileMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.BatchFile)
	End Sub

	Private Sub languageCSharpAddonMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.CSharpAddon)
	End Sub

	Private Sub languageCSharpMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.CSharp)
	End Sub

	Private Sub languageCSSMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.CSS)
	End Sub

	Private Sub languageCustomAddonMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.CustomAddon)
	End Sub

	Private Sub languageCustomDynamicMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.CustomDynamic)
	End Sub

	''' <summary>
	''' Builds the language definition in code through DynamicallyCreateLanguageDefinition instead
	''' of picking a Language value.
	''' </summary>
	Private Sub languageDynamicallyCreateMenuItem_Click(sender As Object, e As EventArgs)
		Me.DynamicallyCreateLanguageDefinition()
	End Sub

	Private Sub languageHTMLMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.HTML)
	End Sub

	Private Sub languageINIFileMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.INIFile)
	End Sub

	Private Sub languageJavaMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.Java)
	End Sub

	Private Sub languageJScriptMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.JScript)
	End Sub

	''' <summary>
	''' Loading from and saving to encrypted XML is delegated to the matching form methods; these
	''' handlers only trigger them.
	''' </summary>
	Private Sub languageLoadFromEncryptedXmlMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadEncryptedXmlLanguageDefinition()
	End Sub

	Private Sub languageLuaMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.Lua)
	End Sub

	Private Sub languageMsilMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.MSIL)
	End Sub

	Private Sub languageNoneMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.None)
	End Sub

	Private Sub languagePascalMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.Pascal)
	End Sub

	Private Sub languagePerlMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.Perl)
	End Sub

	Private Sub languagePHPMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.PHP)
	End Sub

	Private Sub languagePowerShellMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.PowerShell)
	End Sub

	Private Sub languagePythonMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.Python)
	End Sub

	''' <summary>
	''' Asks the document to parse its text again with the language that is already loaded, without
	''' changing that language.
	''' </summary>
	Private Sub languageReparseDocumentMenuItem_Click(sender As Object, e As EventArgs)
		Me.editor.Document.Reparse()
	End Sub

	Private Sub languageSaveToEncryptedXmlMenuItem_Click(sender As Object, e As EventArgs)
		Me.SaveEncryptedXmlLanguageDefinition()
	End Sub

	Private Sub languageSimpleAddonMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.SimpleAddon)
	End Sub

	Private Sub languageSQLMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.SQL)
	End Sub

	Private Sub languageVBAddonMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.VBAddon)
	End Sub

	Private Sub languageVBDotNetMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.VBDotNet)
	End Sub

	Private Sub languageVBScriptMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.VBScript)
	End Sub

	Private Sub languageXAMLMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.XAML)
	End Sub

	Private Sub languageXMLMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.XML)
	End Sub

	Private Sub languageXMLAddonMenuItem_Click(sender As Object, e As EventArgs)
		Me.LoadLanguageDefinition(ScriptEditorActipro.Language.XMLAddon)
	End Sub

	Private Sub outliningHideSelectionMenuItem_Click(sender As Object, e As EventArgs) Handles outliningHideSelectionMenuItem.Click
		Me.ExecuteAppAction(AppAction.OutliningHideSelection)
	End Sub

	''' <summary>
	''' Shows only the outlining commands that fit the current mode. Hide selection and stop hiding
	''' current are for Manual mode only, start automatic is hidden once the mode is Automatic, the
	''' two toggle items need any mode other than None, and stop outlining is always visible. For
	''' example, in None mode the menu shows start automatic and stop outlining only.
	''' </summary>
	Private Sub outliningMenuItem_Popup(sender As Object, e As EventArgs) Handles outliningMenuItem.Popup
		Me.outliningHideSelectionMenuItem.Visible = (Me.editor.Document.Outlining.Mode = OutliningMode.Manual)
		Me.outliningStartAutomaticOutliningMenuItem.Visible = (Me.editor.Document.Outlining.Mode <> OutliningMode.Automatic)
		Me.outliningStopHidingCurrentMenuItem.Visible = (Me.editor.Document.Outlining.Mode = OutliningMode.Manual)
		Me.outliningStopOutliningMenuItem.Visible = True
		Me.outliningToggleAllOutliningMenuItem.Visible = (Me.editor.Document.Outlining.Mode <> OutliningMode.None)
		Me.outliningToggleOutliningExpansionMenuItem.Visible = (Me.editor.Document.Outlining.Mode <> OutliningMode.None)
	End Sub

	Private Sub outliningStartAutomaticOutliningMenuItem_Click(sender As Object, e As EventArgs) Handles outliningStartAutomaticOutliningMenuItem.Click
		Me.ExecuteAppAction(AppAction.OutliningStartAutomaticOutlining)
	End Sub

	Private Sub outliningStopHidingCurrentMenuItem_Click(sender As Object, e As EventArgs) Handles outliningStopHidingCurrentMenuItem.Click
		Me.ExecuteAppAction(AppAction.OutliningStopHidingCurrent)
	End Sub

	Private Sub outliningStopOutliningMenuItem_Click(sender As Object, e As EventArgs) Handles outliningStopOutliningMenuItem.Click
		Me.ExecuteAppAction(AppAction.OutliningStopOutlining)
	End Sub

	Private Sub outliningToggleAllOutliningMenuItem_Click(sender As Object, e As EventArgs) Handles outliningToggleAllOutliningMenuItem.Click
		Me.ExecuteAppAction(AppAction.OutliningToggleAllOutlining)
	End Sub

	Private Sub outliningToggleOutliningExpansionMenuItem_Click(sender As Object, e As EventArgs) Handles outliningToggleOutliningExpansionMenuItem.Click
		Me.ExecuteAppAction(AppAction.OutliningToggleOutliningExpansion)
	End Sub

	''' <summary>
	''' Redo item N repeats Redo N times, because redoPopup labels item N with the Nth entry from
	''' the top, and reaching it means redoing every entry above it first. Items beyond the stack
	''' count are hidden by the popup, so they cannot be clicked.
	''' </summary>
	Private Sub redoName1MenuItem_Click(sender As Object, e As EventArgs) Handles redoName1MenuItem.Click
		For i As Integer = 0 To 0
			Me.editor.Document.UndoRedo.Redo()
		Next i
	End Sub

	Private Sub redoName2MenuItem_Click(sender As Object, e As EventArgs) Handles redoName2MenuItem.Click
		For i As Integer = 0 To 1
			Me.editor.Document.UndoRedo.Redo()
		Next i
	End Sub

	Private Sub redoName3MenuItem_Click(sender As Object, e As EventArgs) Handles redoName3MenuItem.Click
		For i As Integer = 0 To 2
			Me.editor.Document.UndoRedo.Redo()
		Next i
	End Sub

	Private Sub redoName4MenuItem_Click(sender As Object, e As EventArgs) Handles redoName4MenuItem.Click
		For i As Integer = 0 To 3
			Me.editor.Document.UndoRedo.Redo()
		Next i
	End Sub

	Private Sub redoName5MenuItem_Click(sender As Object, e As EventArgs) Handles redoName5MenuItem.Click
		For i As Integer = 0 To 4
			Me.editor.Document.UndoRedo.Redo()
		Next i
	End Sub

	''' <summary>
	''' Fills up to five redo items from the redo stack each time the menu opens.
	''' </summary>
	Private Sub redoNamesMenuItem_Popup(sender As Object, e As EventArgs) Handles redoNames.Popup
		' With an empty stack, only a disabled "(No Actions)" placeholder is shown in item 1.
		Dim count As Integer = Me.editor.Document.UndoRedo.RedoStack.Count
		If count = 0 Then
			Me.redoName1MenuItem.Visible = True
			Me.redoName1MenuItem.Enabled = False
			Me.redoName1MenuItem.Text = "(No Actions)"
			Me.redoName2MenuItem.Visible = False
			Me.redoName3MenuItem.Visible = False
			Me.redoName4MenuItem.Visible = False
			Me.redoName5MenuItem.Visible = False
			Return
		End If

		'Enabled / Visible
		Me.redoName1MenuItem.Visible = (count >= 1)
		' Item 1 is re-enabled explicitly, because an earlier empty-stack popup may have disabled
		' it; its placeholder text is overwritten below.
		Me.redoName1MenuItem.Enabled = True
		Me.redoName2MenuItem.Visible = (count >= 2)
		Me.redoName3MenuItem.Visible = (count >= 3)
		Me.redoName4MenuItem.Visible = (count >= 4)
		Me.redoName5MenuItem.Visible = (count >= 5)

		'Set Text
		If count >= 1 Then
			' The highest index is treated as the most recent entry, so item k reads GetName(count
			' - k). With count 3, items 1 to 3 read indexes 2, 1 and 0, and items 4 and 5 stay
			' hidden.
			Me.redoName1MenuItem.Text = Me.editor.Document.UndoRedo.RedoStack.GetName(count - 1)
		End If

		If count >= 2 Then
			Me.redoName2MenuItem.Text = Me.editor.Document.UndoRedo.RedoStack.GetName(count - 2)
		End If

		If count >= 3 Then
			Me.redoName3MenuItem.Text = Me.editor.Document.UndoRedo.RedoStack.GetName(count - 3)
		End If

		If count >= 4 Then
			Me.redoName4MenuItem.Text = Me.editor.Document.UndoRedo.RedoStack.GetName(count - 4)
		End If

		If count >= 5 Then
			Me.redoName5MenuItem.Text = Me.editor.Document.UndoRedo.RedoStack.GetName(count - 5)
		End If
	End Sub

	''' <summary>
	''' CheckedChanged fires for the radio button being cleared as well as the one being set, so the
	''' Checked test makes only the newly selected button change the grid.
	''' </summary>
	Private Sub rendererPropertiesRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles rendererPropertiesRadioButton.CheckedChanged
		If Me.rendererPropertiesRadioButton.Checked Then
			' The grid shows the renderer the editor actually uses, as reported by
			' RendererResolved.
			Me.propertyGrid.SelectedObject = Me.editor.RendererResolved
		End If
	End Sub

	Private Sub searchFindMenuItem_Click(sender As Object, e As EventArgs) Handles searchFindMenuItem.Click
		Me.ExecuteAppAction(AppAction.SearchFindReplace)
	End Sub

	Private Sub searchGoToLineMenuItem_Click(sender As Object, e As EventArgs) Handles searchGoToLineMenuItem.Click
		' The dialog gets the editor so it can move the caret itself, and Using disposes it once
		' the modal dialog closes.
		Using goToLineDialog As New GoToLineForm(Me.editor)
			goToLineDialog.ShowDialog(Me)
		End Using
	End Sub

	Private Sub searchIncrementalSearchMenuItem_Click(sender As Object, e As EventArgs) Handles searchIncrementalSearchMenuItem.Click
		' False searches forward; the reverse handler below passes True for a backward incremental
		' search.
		Me.editor.SelectedView.FindReplace.IncrementalSearch.PerformSearch(False)
	End Sub

	Private Sub searchReverseIncrementalSearchMenuItem_Click(sender As Object, e As EventArgs) Handles searchReverseIncrementalSearchMenuItem.Click
		Me.editor.SelectedView.FindReplace.IncrementalSearch.PerformSearch(True)
	End Sub

	''' <summary>
	''' Has no Handles clause and assumes sender is an OwnerDrawMenuItem, since CType throws
	''' otherwise. Only items whose text starts with "Undo" do anything, and each performs exactly
	''' one Undo. StartsWith here is case-sensitive, so "undo" would not match.
	''' </summary>
	Private Sub smartTagContextMenuItem_Click(sender As Object, e As EventArgs)
		Dim menuItem As OwnerDrawMenuItem = CType(sender, OwnerDrawMenuItem)

		If menuItem.Text.StartsWith("Undo") Then
			Me.editor.Document.UndoRedo.Undo()
		End If
	End Sub

	Private Sub syntaxEditorPropertiesRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles syntaxEditorPropertiesRadioButton.CheckedChanged
		If Me.syntaxEditorPropertiesRadioButton.Checked Then
			Me.propertyGrid.SelectedObject = Me.editor
		End If
	End Sub

	''' <summary>
	''' Each toolbar button's Tag must hold the name of an AppAction member. For example, a Tag of
	''' "EditCut" becomes AppAction.EditCut. Enum.Parse is case-sensitive and throws
	''' ArgumentException for an unknown name, a Nothing Tag throws on ToString, and a numeric
	''' string is accepted as a raw enum value.
	''' </summary>
	Private Sub toolBar_ButtonClick(sender As Object, e As ToolBarButtonClickEventArgs) Handles toolBar.ButtonClick
		Dim action As AppAction = CType([Enum].Parse(GetType(AppAction), e.Button.Tag.ToString()), AppAction)
		Me.ExecuteAppAction(action)
	End Sub

	''' <summary>
	''' The macro record, pause, run and cancel commands all go through ExecuteAppAction, so this
	''' handler holds no macro state of its own.
	''' </summary>
	Private Sub toolsMacrosCancelMenuItem_Click(sender As Object, e As EventArgs) Handles toolsMacrosCancelMenuItem.Click
		Me.ExecuteAppAction(AppAction.ToolsMacrosCancel)
	End Sub

	Private Sub toolsMacrosPauseMenuItem_Click(sender As Object, e As EventArgs) Handles toolsMacrosPauseMenuItem.Click
		Me.ExecuteAppAction(AppAction.ToolsMacrosPause)
	End Sub

	Private Sub toolsMacrosRecordMenuItem_Click(sender As Object, e As EventArgs) Handles toolsMacrosRecordMenuItem.Click
		Me.ExecuteAppAction(AppAction.ToolsMacrosRecord)
	End Sub

	Private Sub toolsMacrosRunMenuItem_Click(sender As Object, e As EventArgs) Handles toolsMacrosRunMenuItem.Click
		Me.ExecuteAppAction(AppAction.ToolsMacrosRun)
	End Sub

	''' <summary>
	''' Tools commands, including debugging with Visual Studio, are passed on as AppAction values in
	''' the same way.
	''' </summary>
	Private Sub toolsHighlightingStyleEditorMenuItem_Click(sender As Object, e As EventArgs) Handles toolsHighlightingStyleEditorMenuItem.Click
		Me.ExecuteAppAction(AppAction.ToolsHighlightingStyleEditor)
	End Sub

	Private Sub toolsSpellCheckMenuItem_Click(sender As Object, e As EventArgs) Handles toolsSpellCheckMenuItem.Click
		Me.ExecuteAppAction(AppAction.ToolsSpellCheck)
	End Sub

	Private Sub toolsTextStatisticsMenuItem_Click(sender As Object, e As EventArgs) Handles toolsTextStatisticsMenuItem.Click
		Me.ExecuteAppAction(AppAction.ToolsTextStatistics)
	End Sub

	Private Sub toolsDebugUsingVSMenuItem_Click(sender As Object, e As EventArgs) Handles toolsDebugUsingVSMenuItem.Click
		Me.ExecuteAppAction(AppAction.ToolsDebugUsingVisualStudio)
	End Sub

	''' <summary>
	''' Undo item N repeats Undo N times, to match undoNamesMenuItem_Popup labeling item N with the
	''' Nth entry from the top of the undo stack.
	''' </summary>
	Private Sub undoName1MenuItem_Click(sender As Object, e As EventArgs) Handles undoName1MenuItem.Click
		For i As Integer = 0 To 0
			Me.editor.Document.UndoRedo.Undo()
		Next i
	End Sub

	Private Sub undoName2MenuItem_Click(sender As Object, e As EventArgs) Handles undoName2MenuItem.Click
		For i As Integer = 0 To 1
			Me.editor.Document.UndoRedo.Undo()
		Next i
	End Sub

	Private Sub undoName3MenuItem_Click(sender As Object, e As EventArgs) Handles undoName3MenuItem.Click
		For i As Integer = 0 To 2
			Me.editor.Document.UndoRedo.Undo()
		Next i
	End Sub

	Private Sub undoName4MenuItem_Click(sender As Object, e As EventArgs) Handles undoName4MenuItem.Click
		For i As Integer = 0 To 3
			Me.editor.Document.UndoRedo.Undo()
		Next i
	End Sub

	Private Sub undoName5MenuItem_Click(sender As Object, e As EventArgs) Handles undoName5MenuItem.Click
		For i As Integer = 0 To 4
			Me.editor.Document.UndoRedo.Undo()
		Next i
	End Sub

	''' <summary>
	''' Same scheme as the redo popup, applied to the undo stack: a disabled "(No Actions)" item
	''' when the stack is empty, otherwise up to five visible items.
	''' </summary>
	Private Sub undoNamesMenuItem_Popup(sender As Object, e As EventArgs) Handles undoNames.Popup
		Dim count As Integer = Me.editor.Document.UndoRedo.UndoStack.Count
		If count = 0 Then
			Me.undoName1MenuItem.Visible = True
			Me.undoName1MenuItem.Enabled = False
			Me.undoName1MenuItem.Text = "(No Actions)"
			Me.undoName2MenuItem.Visible = False
			Me.undoName3MenuItem.Visible = False
			Me.undoName4MenuItem.Visible = False
			Me.undoName5MenuItem.Visible = False
			Return
		End If

		'Enabled / Visible
		Me.undoName1MenuItem.Visible = (count >= 1)
		Me.undoName1MenuItem.Enabled = True
		Me.undoName2MenuItem.Visible = (count >= 2)
		Me.undoName3MenuItem.Visible = (count >= 3)
		Me.undoName4MenuItem.Visible = (count >= 4)
		Me.undoName5MenuItem.Visible = (count >= 5)

		'Set Text

		If count >= 1 Then
			' Item k reads GetName(count - k), so item 1 names the most recent undo entry. With
			' count 7, items 1 to 5 read indexes 6 to 2, and older entries are not listed.
			Me.undoName1MenuItem.Text = Me.editor.Document.UndoRedo.UndoStack.GetName(count - 1)
		End If

		If count >= 2 Then
			Me.undoName2MenuItem.Text = Me.editor.Document.UndoRedo.UndoStack.GetName(count - 2)
		End If

		If count >= 3 Then
			Me.undoName3MenuItem.Text = Me.editor.Document.UndoRedo.UndoStack.GetName(count - 3)
		End If

		If count >= 4 Then
			Me.undoName4MenuItem.Text = Me.editor.Document.UndoRedo.UndoStack.GetName(count - 4)
		End If

		If count >= 5 Then
			Me.undoName5MenuItem.Text = Me.editor.Document.UndoRedo.UndoStack.GetName(count - 5)
		End If
	End Sub

#End Region

#End Region

End Class
