' Hosts a WPF window for editing a form's JavaScript in an Actipro syntax editor. The script is
' split into a generated header, a hand-written body and a generated footer. Incoming text goes
' through ParseInputScript, which reads a version marker. ParseScriptByVersion then splits the
' text with a regex, and SetScriptParts puts the pieces into the editor document. The Script,
' GeneratedCodeHidden and auto-event paths all come back to ShowAppropriateCode, so every change
' re-parses the full merged text. Key chords and menu items go through one KeyChordMapping to
' command functions. A process-wide parse dispatcher is shared between windows by counting its
' users, and parse errors reach the error list only on the editor's UI-update event.
Imports ActiproSoftware.Windows.Themes
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports TalroVel.MiForms.CDISC
Imports System.ComponentModel
Imports ActiproSoftware.Text
Imports ActiproSoftware.Text.Parsing.LLParser
Imports ActiproSoftware.Text.Parsing
Imports ActiproSoftware.Text.Implementation
Imports ActiproSoftware.Text.Languages.JavaScript
Imports ActiproSoftware.Windows.Controls.SyntaxEditor
Imports ActiproSoftware.Windows.Controls.SyntaxEditor.EditActions
Imports ActiproSoftware.Windows.Controls.SyntaxEditor.Primitives
Imports ActiproSoftware.Text.Languages.JavaScript.Implementation
Imports ActiproSoftware.Text.Tagging
Imports ActiproSoftware.Text.Tagging.Implementation
Imports System.Windows.Data

''' <summary>
''' Implements INotifyPropertyChanged so bindings see changes to GeneratedCodeHidden, CodeVersion,
''' IsUnparsableLegacyCode, Script and DisplayedCode; the constructor sets the window itself as the
''' DataContext of mnuHideGeneratedCode.
''' </summary>
Public Class FrmScriptJSEditor
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Form that owns this editor; it supplies the OnRefreshJSSynchronization event and builds the
    ''' combined script used when synchronizing. It is assigned only when the constructor receives a
    ''' non-null form.
    ''' </summary>
    ReadOnly _parentForm As FormView
    Private Const JQUERY_API_URL As String = "http://api.jquery.com/"
    Private Const JQUERY_UI_API_URL As String = "http://api.jqueryui.com/"
    ''' <summary>
    ''' Lowest skeleton version whose header and footer markers are split out. It is also the
    ''' fallback when the version digits cannot be parsed into an Integer.
    ''' </summary>
    Private Const JS_HOTEP_VERSION As Integer = 2
    ''' <summary>
    ''' Marks a script with no SkeletonVersion line; such text is never split and stays whole in the
    ''' body.
    ''' </summary>
    Private Const JS_LEGACY_VERSION As Integer = -1
    ''' <summary>
    ''' Height in pixels the error row expands to when its splitter is double-clicked while the row
    ''' is at its minimum.
    ''' </summary>
    Private Const ROW_COLUMN_STD As Integer = 100
    ''' <summary>
    ''' Set once in the constructor from ErrorRow.MinHeight, rounded, so it can be compared with the
    ''' rounded ActualHeight in ErrorSplitter_MouseDoubleClick.
    ''' </summary>
    ReadOnly ROW_COLUMN_MIN As Integer
    Private Const INVALID_SCRIPT_ERROR As String = "The supplied script code does not match its given version."

    Private _keyboardMappings As KeyChordMapping
    ''' <summary>
    ''' Built around the editor in InitDocumentAndTree. It is the DataContext of both tree views and
    ''' raises AutoGenEventsChanged, which triggers rewriting of the event wireup.
    ''' </summary>
    Dim _currentDocumentTree As MiJSDocumentTree
    Dim _jsCodeVersion As Integer = JS_LEGACY_VERSION
    ''' <summary>
    ''' Set by DocumentParseDataChanged and cleared on the next UserInterfaceUpdate, so the error
    ''' list is refreshed on the UI thread once per batch of parse results.
    ''' </summary>
    Dim _hasPendingParseData As Boolean
    ''' <summary>
    ''' Caret offset saved by ReinsertAutoEventWireup before the script is replaced. SetScriptParts
    ''' restores it, clamped to the new text length, and then clears it, so it affects only one
    ''' reload.
    ''' </summary>
    Private _findOffset As Integer?
    ''' <summary>
    ''' Number of open editor windows sharing the process-wide parse request dispatcher.
    ''' </summary>
    Private Shared _dispatcherUsers As Integer

    ''' <summary>
    ''' The user's preference to hide generated code. GeneratedCodeHidden honours it only while the
    ''' code is parsable.
    ''' </summary>
    Private _codeHidden As Boolean = True
    Private _isUnparsableLegacyCode As Boolean

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged for a name given as a plain string; the names must match the bound
    ''' property names exactly.
    ''' </summary>
    Private Sub NotifyPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Sets the theme first. If no parent form is given, it shows an error and closes, and none of
    ''' the Init steps run.
    ''' </summary>
    Sub New(ParentForm As FormView)
        ' This call is required by the designer.
        InitializeComponent()

        ' JS Editor theme management.
        ThemeManager.BeginUpdate()
        ' The catalog is registered inside BeginUpdate/EndUpdate, so the registration and the
        ' theme choice below are applied as one update.
        ThemeCatalogRegistrarBase(Of ThemesMetroThemeCatalog).Register()

        ' Picks the theme from the OS version: major 10 or 6.2 selects the first branch, while 6.1
        ' or 5.1 selects the second.
        If System.Environment.OSVersion.Version.Major > 6 OrElse
           (System.Environment.OSVersion.Version.Major = 6 AndAlso
           System.Environment.OSVersion.Version.Minor >= 2) Then
            ThemeManager.CurrentTheme = CType(7, ThemeName).ToString()
        Else
            ThemeManager.CurrentTheme = CType(12, ThemeName).ToString()
        End If
        ThemeManager.EndUpdate()

        ' check the instance of the JS Parent form
        If ParentForm Is Nothing Then
            MessageBox.Show("The MainForm object is not valid.", "JS IDE Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Me.Close()
        Else
            ' init ui binding
            _parentForm = ParentForm

            ' The wait cursor stays for the whole initialization; Finally restores the arrow even
            ' if an Init step throws.
            Me.Cursor = Cursors.Wait
            Try
                ' Because ROW_COLUMN_MIN is ReadOnly, the constructor is the only place it can be
                ' assigned.
                ROW_COLUMN_MIN = CInt(Math.Round(ErrorRow.MinHeight))

                ' parse error flag
                _hasPendingParseData = False

                ' init components
                InitEditor()
                ' InitDocumentAndTree must run before InitEventBinding, which subscribes to an
                ' event on _currentDocumentTree and would fail on Nothing. InitEditor comes first
                ' so the tree is built around an editor that already has the JavaScript language.
                InitDocumentAndTree()
                InitSearchBox()
                InitKeyboardAndMenuMappings()
                InitEventBinding()

                ' init main grid change
                DocumentTree.DataContext = _currentDocumentTree
                ' Makes bindings on this menu item resolve against this window's properties, such
                ' as GeneratedCodeHidden.
                mnuHideGeneratedCode.DataContext = Me
                DocumentTreeList.DataContext = _currentDocumentTree
            Catch ex As Exception
                ' Any failure during initialization is reported and the window is closed, rather
                ' than leaving a half-built editor open.
                MessageBox.Show("There was an error loading the JavaScript editor: " & ex.Message, "JavaScript Error", MessageBoxButton.OK, MessageBoxImage.Exclamation)

                ' if we couldn't initialize correctly, shut down, too.
                CloseEditor(Me)
            Finally
                Me.Cursor = Cursors.Arrow
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Paired with DeInitEvents, which removes these same two handlers when the window is closing
    ''' so the parent form and the tree stop calling into a closed window.
    ''' </summary>
    Private Sub InitEventBinding()
        AddHandler _parentForm.OnRefreshJSSynchronization, AddressOf JSSynchronization_Invalidate
        AddHandler _currentDocumentTree.AutoGenEventsChanged, AddressOf OnAutoGenEventsChanged
    End Sub

    ''' <summary>
    ''' Tells listeners the editor is open only after the window has loaded, not during
    ''' construction.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        RaiseEvent OnIDEOpening(New JSEditorEventArgs(Me))
    End Sub

#Region "Init Keyboard Mappings"

    ''' <summary>
    ''' Each AddMapping links one key chord, or a sequence of two chords, to a handler that takes
    ''' the sender and returns Boolean. When a menu item is also given, that item triggers the same
    ''' handler. AddMenuMappingWithoutKeys links a menu item with no shortcut.
    ''' </summary>
    Private Sub InitKeyboardAndMenuMappings()
        _keyboardMappings = New KeyChordMapping(Me)

        ' Toggles Selected Line as comment
        _keyboardMappings.AddMapping(
            Key.K, ModifierKeys.Control,
            Key.C, ModifierKeys.Control,
            AddressOf CommentSelected, mnuCommentSelection
        )

        ' Toggles Selected Line as uncomment
        _keyboardMappings.AddMapping(
            Key.K, ModifierKeys.Control,
            Key.U, ModifierKeys.Control,
            AddressOf UncommentSelected, mnuUncommentSelected
        )

        ' Shows Search Panel
        _keyboardMappings.AddMapping(
            Key.F, ModifierKeys.Control,
            AddressOf ShowSearchPanel, mnuFind
        )

        _keyboardMappings.AddMapping(
            Key.H, ModifierKeys.Control,
            AddressOf ShowReplacePanel, mnuReplace
        )
        ' Escape has no menu item; it only hides the search or replace panel.
        _keyboardMappings.AddMapping(Key.Escape, ModifierKeys.None, AddressOf HideSearchReplacedPanel)

        ' Indent Selected
        _keyboardMappings.AddMapping(
            Key.Right, ModifierKeys.Control Or ModifierKeys.Alt,
            AddressOf IndentSelected, mnuIncreaseIndent
        )

        ' Outdent Selected
        _keyboardMappings.AddMapping(
            Key.Left, ModifierKeys.Control Or ModifierKeys.Alt,
            AddressOf OutdentSelected, mnuDecreaseIndent
        )

        ' One delegate serves two chord sequences, Ctrl+K,Ctrl+D and Ctrl+E,Ctrl+D. Only the first
        ' sequence is tied to the menu item.
        Dim formatDoc As New KeyChordMapping.KeySequenceAction(AddressOf FormatDocument)

        ' Formats Selected Document
        _keyboardMappings.AddMapping(
            Key.K, ModifierKeys.Control,
            Key.D, ModifierKeys.Control,
            formatDoc, mnuFormatDocument
        )

        ' Alternative sequence for the same action, with no menu item attached.
        _keyboardMappings.AddMapping(
            Key.E, ModifierKeys.Control,
            Key.D, ModifierKeys.Control,
            formatDoc
        )

        ' Same pattern as formatDoc: Ctrl+K,Ctrl+F and Ctrl+E,Ctrl+F both format the selection.
        Dim formatSel As New KeyChordMapping.KeySequenceAction(AddressOf FormatSelected)

        _keyboardMappings.AddMapping(
            Key.K, ModifierKeys.Control,
            Key.F, ModifierKeys.Control,
            formatSel, mnuFormatSelection
        )

        _keyboardMappings.AddMapping(
            Key.E, ModifierKeys.Control,
            Key.F, ModifierKeys.Control,
            formatSel
        )

        ' Change Selected to Upper Case
        _keyboardMappings.AddMapping(
            Key.U, ModifierKeys.Control Or ModifierKeys.Shift,
            AddressOf SelectedToUpper, mnuToUppercase
        )

        ' Change Selected to Lower Case
        _keyboardMappings.AddMapping(
            Key.U, ModifierKeys.Control,
            AddressOf SelectedToLower, mnuToLowercase
        )

        ' Change Selected to Toggle Case
        _keyboardMappings.AddMenuMappingWithoutKeys(New KeyChordMapping.KeySequenceAction(AddressOf SelectedToToggle), mnuToggleCase)

        ' Copy Selected
        _keyboardMappings.AddMapping(
            Key.C, ModifierKeys.Control,
            AddressOf Copy, mnuCopy
        )

        _keyboardMappings.AddMapping(
            Key.X, ModifierKeys.Control,
            AddressOf Cut, mnuCut
        )

        _keyboardMappings.AddMapping(
            Key.V, ModifierKeys.Control,
            AddressOf Paste, mnuPaste
        )

        _keyboardMappings.AddMapping(
            Key.Delete, ModifierKeys.None,
            AddressOf Delete, mnuDelete
        )


        ' copy append
        _keyboardMappings.AddMenuMappingWithoutKeys(New KeyChordMapping.KeySequenceAction(AddressOf CopyAppend), mnuCopyAppend)

        ' cut append
        _keyboardMappings.AddMenuMappingWithoutKeys(New KeyChordMapping.KeySequenceAction(AddressOf CutAppend), mnuCutAppend)

        ' Startup Outlining
        _keyboardMappings.AddMapping(
            Key.M, ModifierKeys.Control,
            Key.P, ModifierKeys.None,
            AddressOf EnableOutlining, mnuEnableOutlining
        )

        ' Collapse to Definitions
        _keyboardMappings.AddMapping(
            Key.M, ModifierKeys.Control,
            Key.O, ModifierKeys.None,
            AddressOf CollapseToDefinitions, mnuCollapseToDefinitions
        )

        ' Toggle All Outlining
        _keyboardMappings.AddMapping(
            Key.M, ModifierKeys.Control,
            Key.L, ModifierKeys.None,
            AddressOf ToggleAllOutlining, mnuToggleAllOutlining
        )

        ' The second key of each Ctrl+M sequence is pressed without modifiers, for example Ctrl+M
        ' then M.
        _keyboardMappings.AddMapping(
            Key.M, ModifierKeys.Control,
            Key.M, ModifierKeys.None,
            AddressOf ToggleOutlining, mnuToggleOutlining
        )

        ' Passing mnuHideGeneratedCode lets ToggleGeneratedCodeHidden tell a menu click, where the
        ' item is the sender, from the key chord.
        _keyboardMappings.AddMapping(
            Key.M, ModifierKeys.Control,
            Key.G, ModifierKeys.None,
            AddressOf ToggleGeneratedCodeHidden, mnuHideGeneratedCode
        )

        _keyboardMappings.AddMapping(
            Key.G, ModifierKeys.Control,
            AddressOf GotoLine, mnuGotoLine
        )

        ' Undo and Redo go through WPF routed commands, so they act on whatever element has
        ' keyboard focus.
        _keyboardMappings.AddMapping(
            Key.Z, ModifierKeys.Control,
            AddressOf Undo, mnuUndo
        )

        _keyboardMappings.AddMapping(
            Key.Y, ModifierKeys.Control,
            AddressOf Redo, mnuRedo
        )

        ' printing shortcut ctrl p
        _keyboardMappings.AddMapping(
            Key.P, ModifierKeys.Control,
            AddressOf PrintDocument, mnuPrint
        )

        ' print preview
        _keyboardMappings.AddMapping(
            Key.P, ModifierKeys.Control Or ModifierKeys.Shift,
            AddressOf PrintPreviewDocument, mnuPrintPreview
        )

        ' Close the Editor Ctrl+F4
        _keyboardMappings.AddMapping(
            Key.F4, ModifierKeys.Control,
            AddressOf CloseEditor, mnuClose
        )

        ' API Reference
        _keyboardMappings.AddMapping(
            Key.F1, ModifierKeys.None,
            AddressOf ShowAPIReference, mnuAPIReference
        )

        ' API Reference Web menu item
        _keyboardMappings.AddMenuMappingWithoutKeys(New KeyChordMapping.KeySequenceAction(AddressOf ShowAPIReferenceWeb), mnuAPIReferenceWeb)

        ' JQuery API Reference
        _keyboardMappings.AddMenuMappingWithoutKeys(New KeyChordMapping.KeySequenceAction(AddressOf ShowJQueryAPI), mnuJQueryAPI)

        ' JQuery UI API Reference
        _keyboardMappings.AddMenuMappingWithoutKeys(New KeyChordMapping.KeySequenceAction(AddressOf ShowJQueryUIAPI), mnuJQueryUIAPI)
    End Sub

#End Region

#Region "Init Editor Controls"
    ''' <summary>
    ''' Registers the display classification types, makes sure the shared dispatcher exists, counts
    ''' this window as a user, and gives the document a JavaScript language with a word-highlight
    ''' tagger.
    ''' </summary>
    Private Sub InitEditor()
        Dim classificationTypeProvider As New DisplayItemClassificationTypeProvider()
        classificationTypeProvider.RegisterAll()

        ' The dispatcher is process-wide and shared by open editor windows; DisposeEditor clears
        ' and disposes it when the last window closes. Results reach this window through DocumentParseDataChanged.
        If AmbientParseRequestDispatcherProvider.Dispatcher Is Nothing Then
            AmbientParseRequestDispatcherProvider.Dispatcher = New ActiproSoftware.Text.Parsing.Implementation.ThreadedParseRequestDispatcher()
        End If
        ' Every window that gets here adds one user. For example, with two windows the count is 2;
        ' closing one leaves 1 and keeps the dispatcher, and closing the other disposes it.
        _dispatcherUsers += 1
        Dim language As New JavaScriptSyntaxLanguage()
        ' The tagger provider is registered on the language before the language is assigned to the
        ' document, so views of the document get word highlighting.
        language.RegisterService(New TextViewTaggerProvider(Of WordHighlightTagger)(GetType(WordHighlightTagger)))

        Editor.Document.Language = language
        Editor.IsLineNumberMarginVisible = True
        Editor.IsCurrentLineHighlightingEnabled = True
        Editor.AreIndentationGuidesVisible = True
        Editor.IsDelimiterHighlightingEnabled = True
        Editor.AreLineModificationMarksVisible = False
        Editor.VerticalScrollBarVisibility = ScrollBarVisibility.Visible
    End Sub

    Private Sub InitDocumentAndTree()
        ' The tree is given the editor itself.
        _currentDocumentTree = New MiJSDocumentTree(Editor)
    End Sub

    ''' <summary>
    ''' Binds the search control to the editor and offsets the panel from the right edge. For
    ''' example, a 17-pixel scroll bar, a 5-pixel splitter and a 1-pixel border give a 23-pixel
    ''' margin after CInt.
    ''' </summary>
    Private Sub InitSearchBox()
        ' Let the search box know about the editor instance
        Search.SyntaxEditor = Editor
        Dim rightOffset As Integer = CInt(SystemParameters.VerticalScrollBarWidth +
                EditorTreeSplitter.Width +
                SearchBorder.BorderThickness.Right
                )
        SearchPanel.Margin = New Thickness(0, 0, rightOffset, 0)

        ' Any change to the search options, such as new find text, re-applies match highlighting
        ' in the editor.
        AddHandler CType(Search.SearchOptions, ActiproSoftware.Windows.Controls.SyntaxEditor.Implementation.EditorSearchOptions).PropertyChanged, AddressOf UpdatedSearchText
    End Sub

#End Region

#Region "Parser Helper Methods"

    Public Event OnIDEOpening(ByVal e As JSEditorEventArgs)
    Public Event OnIDEClosed(ByVal e As JSEditorEventArgs)

    ''' <summary>
    ''' Asks the parent form to rebuild the combined script from the current merged text, then
    ''' assigns it back through Script, which re-parses it.
    ''' </summary>
    Private Sub JSSynchronization_Invalidate(e As JSEditorEventArgs)
        Me.Script = e.ParentForm.EmitUpdatedCombinedDesignerJSIDEScripts(Me.Script)
    End Sub

    Private Sub OnAutoGenEventsChanged(e As MiJSDocumentTreeEventArgs)
        ReinsertAutoEventWireup()
    End Sub

    ''' <summary>
    ''' Parses without adding any generated code.
    ''' </summary>
    Public Sub ParseInputScript(InputScript As String)
        ParseInputScript(InputScript, "")
    End Sub

    ''' <summary>
    ''' Reads the version from the first line starting with "///" and a SkeletonVersion tag;
    ''' Multiline lets ^ match at any line start. Because VB copies a property passed ByRef back
    ''' after the call, TryParse writes through the CodeVersion setter even when it fails. For
    ''' example, "99999999999" overflows, TryParse stores 0, and the next line then sets the version
    ''' to JS_HOTEP_VERSION.
    ''' </summary>
    Public Sub ParseInputScript(InputScript As String, ScriptAddition As String)
        Dim JSVersionMatch As Match =
            Regex.Match(InputScript, "^\s*///\s*<SkeletonVersion>\s*(\d+)\s*</SkeletonVersion>", RegexOptions.Multiline)
        If JSVersionMatch.Success Then
            Dim sVersionNumber As String = JSVersionMatch.Groups(1).Value
            If Not Integer.TryParse(sVersionNumber, Me.CodeVersion) Then
                Me.CodeVersion = JS_HOTEP_VERSION
            End If
        Else
            ' If we can't find a version number, assume v1.
            Me.CodeVersion = JS_LEGACY_VERSION
        End If

        ' Legacy text goes into the body unchanged with an empty header and footer. The requested
        ' addition is dropped, and the user is asked to add it by hand.
        If Me.CodeVersion = JS_LEGACY_VERSION Then
            ' automation disabled, omit the script addition but don't modify anything.
            SetScriptParts(String.Empty, InputScript, String.Empty)

            ' This message is shown before IsUnparsableLegacyCode is set below, so it appears
            ' before that setter turns on SuppressScriptErrors.
            If Not String.IsNullOrWhiteSpace(ScriptAddition) Then
                ShowScriptError("The auto-generated code, " & ScriptAddition & ", could not be added automatically because this is an older version of MiForms JavaScript. Please add it manually.", "Auto-Gen Error")
            End If

            IsUnparsableLegacyCode = True
            NotifyPropertyChanged("IsUnparsableLegacyCode")
        Else
            ' hand off to particular version's parsing handlers.
            ParseScriptByVersion(InputScript, Me.CodeVersion, ScriptAddition)
        End If

        NotifyPropertyChanged("CanHideCode")
    End Sub

    ''' <summary>
    ''' Splits versioned text into header, body and footer, or falls back to putting everything in
    ''' the body and flagging it as legacy.
    ''' </summary>
    Private Sub ParseScriptByVersion(ByVal InputScript As String, ByVal ScriptVersion As Integer, Optional ScriptAddition As String = "")
        Dim headerScript As String
        Dim bodyScript As String
        Dim footerScript As String
        Select Case ScriptVersion
            ' Versions from 2 upward share one layout. -1 never reaches here because
            ' ParseInputScript handles it, so Case Else covers versions such as 0 or 1.
            Case Is >= JS_HOTEP_VERSION
                ' Headers and footers: Parsing the Input Script.
                Dim scriptMatches As Match =
                    Regex.Match(InputScript, "(.*^\s*///\s*!END_HEADER[^$]*?$)(.*)(^\s*///\s*!BEGIN_FOOTER[^$]*?$.*)",
                                           RegexOptions.Multiline Or RegexOptions.Singleline)

                ' Singleline lets "." cross lines, and the greedy groups place the split at the
                ' last usable marker lines. For example, "H", "/// !END_HEADER", "body", "///
                ' !BEGIN_FOOTER", "F" gives a header ending at the END_HEADER line, a body of
                ' "body", and a footer starting at the BEGIN_FOOTER line.
                If scriptMatches.Success Then
                    ' Copy in the header, the manual code, and the footer.
                    headerScript = String.Format("{0}{1}{1}", scriptMatches.Groups(1).Value.Trim(), Environment.NewLine)
                    ' With an addition the body becomes body, blank line, addition, blank line;
                    ' without one it is body followed by two newlines. The footer's leading two
                    ' newlines then separate it from the body.
                    Dim sScriptBodyFormat As String = CStr(IIf(ScriptAddition <> "", "{0}{2}{2}{1}{2}{2}", "{0}{2}{2}"))
                    bodyScript = String.Format(sScriptBodyFormat, scriptMatches.Groups(2).Value.Trim(), ScriptAddition.Trim(), Environment.NewLine)
                    footerScript = String.Format("{0}{0}{1}", Environment.NewLine, scriptMatches.Groups(3).Value.Trim())
                    ' When generated code is shown, all three parts are joined into the editable
                    ' body and the header and footer are left empty, so everything can be edited.
                    If Not GeneratedCodeHidden Then
                        bodyScript = headerScript & bodyScript & footerScript
                        headerScript = String.Empty
                        footerScript = String.Empty
                    End If
                    ' Setting this to False does not turn SuppressScriptErrors back off.
                    IsUnparsableLegacyCode = False
                Else
                    ' Markers were not found, so the code cannot be trusted to have all three
                    ' parts. The text goes whole into the body, and GeneratedCodeHidden will then
                    ' report False.
                    bodyScript = InputScript
                    headerScript = String.Empty
                    footerScript = String.Empty
                    Me.IsUnparsableLegacyCode = True
                End If
            Case Else
                ' Unless we don't see the killer special text, can't trust this code to have
                '   all three chunks to function. Drop everything into the Manual Code.
                bodyScript = InputScript
                headerScript = String.Empty
                footerScript = String.Empty
                Me.IsUnparsableLegacyCode = True
        End Select

        ' Set the code into the UI
        SetScriptParts(headerScript, bodyScript, footerScript)
        NotifyPropertyChanged("IsUnparsableLegacyCode")
    End Sub

    ''' <summary>
    ''' Header and footer are stored on the document separately from the edited text. The body
    ''' replaces the document text while keeping the selection where possible.
    ''' </summary>
    Private Sub SetScriptParts(ByVal Header As String, ByVal Script As String, ByVal Footer As String)
        ' Stuff into the IDE
        Editor.Document.SetHeaderAndFooterText(Header, Footer)
        Dim ChangeOptions As New TextChangeOptions
        ChangeOptions.RetainSelection = True
        Editor.Document.SetText(TextChangeTypes.Typing, Script, ChangeOptions)
        ' Restores the caret saved by ReinsertAutoEventWireup. Math.Min keeps it inside shorter
        ' text: a saved offset of 500 with 420 characters of new text puts the caret at 420, with
        ' an empty selection.
        If _findOffset.HasValue Then
            Editor.ActiveView.Selection.StartOffset = Math.Min(_findOffset.Value, Editor.Text.Length)
            Editor.ActiveView.Selection.EndOffset = Editor.ActiveView.Selection.StartOffset
            Editor.Focus()
            _findOffset = Nothing
        End If

        ' DisplayedCode reads Editor.Text, which has just changed.
        NotifyPropertyChanged("DisplayedCode")
    End Sub

    ''' <summary>
    ''' The guard calls the GeneratedCodeHidden setter only when the value would change; that setter
    ''' re-parses the current text through ShowAppropriateCode before Code is parsed here.
    ''' </summary>
    Private Sub ShowAllCode(Code As String)
        ' Show code in UI
        If Me.GeneratedCodeHidden Then
            Me.GeneratedCodeHidden = False
        End If
        'Back to full code now
        ParseInputScript(Code)
    End Sub

    ''' <summary>
    ''' Mirror of ShowAllCode. For legacy code the getter stays False even after the setter, and
    ''' that setter's re-parse goes through ShowAllCode.
    ''' </summary>
    Private Sub ShowOnlyManualCode(AllCode As String)
        If Not Me.GeneratedCodeHidden Then ' Then set to true...
            Me.GeneratedCodeHidden = True
        End If
        ' Hide Auto Generated Code
        ParseInputScript(AllCode)
    End Sub

    ''' <summary>
    ''' Re-parses the current merged text under the current hidden/shown setting.
    ''' </summary>
    Private Sub ShowAppropriateCode()
        ShowAppropriateCode(Me.Script)
    End Sub

    Private Sub ShowAppropriateCode(Code As String)
        If GeneratedCodeHidden Then
            ShowOnlyManualCode(Code)
        Else
            ShowAllCode(Code)
        End If
    End Sub

    ''' <summary>
    ''' The first argument is the message text and the second is the caption. Nothing is shown once
    ''' SuppressScriptErrors is True.
    ''' </summary>
    Private Sub ShowScriptError(ErrorName As String, ErrorDescript As String)
        If Not SuppressScriptErrors Then MessageBox.Show(ErrorName, ErrorDescript, MessageBoxButton.OK, MessageBoxImage.Warning)
    End Sub


    ''' <summary>
    ''' The getter reads the merged buffer, which includes header and footer, so the result can go
    ''' back through ParseInputScript whether generated code is hidden or shown.
    ''' </summary>
    Public Property Script As String
        Get
            ' Gets the merged current snapshot text as read from the control, including auto-generated code if shown
            Dim text As String = Editor.Document.CurrentSnapshot.GetMergedBufferReader().AsTextReader().ReadToEnd()
            Return text
        End Get
        Set(value As String)
            ' Set the edit content and reparse the hidden / shown code version.
            ShowAppropriateCode(value)
            NotifyPropertyChanged("Script")
        End Set
    End Property

    ''' <summary>
    ''' True only when the user asked to hide the code and it is parsable. For example, _codeHidden
    ''' True with legacy code gives False, so legacy code is always shown whole. The setter
    ''' re-parses even when the value does not change.
    ''' </summary>
    Public Property GeneratedCodeHidden As Boolean
        Get
            Return _codeHidden And Not _isUnparsableLegacyCode
        End Get
        Set(value As Boolean)
            _codeHidden = value
            ShowAppropriateCode()
            NotifyPropertyChanged("GeneratedCodeHidden")
        End Set
    End Property

    ''' <summary>
    ''' The setter is private and is assigned only while parsing. It also raises CanHideCode.
    ''' </summary>
    Public Property CodeVersion As Integer
        Get
            Return _jsCodeVersion
        End Get
        Private Set(value As Integer)
            _jsCodeVersion = value
            NotifyPropertyChanged("CodeVersion")
            NotifyPropertyChanged("CanHideCode")
        End Set
    End Property

    ''' <summary>
    ''' Setting this to True shows the legacy warning, unless warnings are already suppressed, and
    ''' then suppresses all later script errors. Nothing in this class sets SuppressScriptErrors
    ''' back to False.
    ''' </summary>
    Public Property IsUnparsableLegacyCode As Boolean
        Get
            Return _isUnparsableLegacyCode
        End Get
        Private Set(value As Boolean)
            _isUnparsableLegacyCode = value
            If value Then
                Me.ShowScriptError("This code appears to be from an older MiForms JavaScript version. Some auto-code generation features are disabled. The code will function normally.", "Auto-Gen Error")
                Me.SuppressScriptErrors = True
            End If

            NotifyPropertyChanged("IsUnparsableLegacyCode")
        End Set
    End Property

    Public Property SuppressScriptErrors As Boolean

    ''' <summary>
    ''' Only the text in the editor's edit area, unlike Script, which reads the merged buffer.
    ''' </summary>
    Public ReadOnly Property DisplayedCode As String
        Get
            Return Editor.Text
        End Get
    End Property

    Public ReadOnly Property IsParsableCode As Boolean
        Get
            Return Not Me.IsUnparsableLegacyCode
        End Get
    End Property

    ''' <summary>
    ''' Gives callers the editor control itself.
    ''' </summary>
    ReadOnly Property JSSyntaxEditor As SyntaxEditor
        Get
            Return Editor
        End Get
    End Property
#End Region

#Region "Editor Commands"

    ''' <summary>
    ''' Any search option change re-applies highlighting, even while the panel is hidden.
    ''' </summary>
    Private Sub UpdatedSearchText(sender As Object, e As PropertyChangedEventArgs)
        HighlightSearchText()
    End Sub

    Private Sub HighlightSearchText()
        ' Giving the view search options highlights every match; setting them to Nothing, as
        ' UnHighlightSearchText does, clears the highlights.
        Editor.ActiveView.HighlightedResultSearchOptions = Search.SearchOptions
    End Sub

    Private Sub UnHighlightSearchText()
        Editor.ActiveView.HighlightedResultSearchOptions = Nothing
    End Sub

    ''' <summary>
    ''' Sets the mode before showing the panel, then highlights matches and focuses the find box so
    ''' the user can type at once.
    ''' </summary>
    Private Sub ShowSearch(Display As EditorSearchMode)
        Search.Mode = Display
        SearchPanel.Visibility = Windows.Visibility.Visible
        HighlightSearchText()
        Search.FocusFindWhatTextBox()
    End Sub

    Private Sub HideSearch()
        ' Hidden keeps the panel's layout space; focus goes back to the editor and highlights are
        ' cleared.
        SearchPanel.Visibility = Windows.Visibility.Hidden
        Editor.Focus()
        UnHighlightSearchText()
    End Sub

    ' Comment Selected Lines
    Public Function CommentSelected(sender As Object) As Boolean
        ' Each edit-action command returns ExecuteEditAction's result to the mapping.
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New CommentLinesAction())
        Return result
    End Function

    ' Uncomment Selected Lines
    Public Function UncommentSelected(sender As Object) As Boolean
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New UncommentLinesAction())
        Return result
    End Function

    ''' <summary>
    ''' The panel commands below always return True.
    ''' </summary>
    Public Function ShowSearchPanel(sender As Object) As Boolean
        ShowSearch(EditorSearchMode.Find)
        Return True
    End Function

    Public Function ShowReplacePanel(sender As Object) As Boolean
        ShowSearch(EditorSearchMode.Replace)
        Return True
    End Function

    Public Function HideSearchReplacedPanel(sender As Object) As Boolean
        HideSearch()
        Return True
    End Function

    ' Indent Selected Lines
    Public Function IndentSelected(sender As Object) As Boolean
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New IndentAction())
        Return result
    End Function

    ' Outdent Selected Lines
    Public Function OutdentSelected(sender As Object) As Boolean
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New OutdentAction())
        Return result
    End Function

    ' Format Selected Document
    Public Function FormatDocument(sender As Object) As Boolean
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New FormatDocumentAction())
        Return result
    End Function

    ' Format Selected Selection
    Public Function FormatSelected(sender As Object) As Boolean
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New FormatSelectionAction())
        Return result
    End Function

    Public Function SelectedToUpper(sender As Object) As Boolean
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New MakeUppercaseAction())
        Return result
    End Function

    Public Function SelectedToLower(sender As Object) As Boolean
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New MakeLowercaseAction())
        Return result
    End Function

    Public Function SelectedToToggle(sender As Object) As Boolean
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New ToggleCharacterCasingAction())
        Return result
    End Function

    ''' <summary>
    ''' Flips current-line highlighting and returns the new state.
    ''' </summary>
    Public Function ToggleCurrentLineHighlighting(sender As Object) As Boolean
        Editor.IsCurrentLineHighlightingEnabled = Not Editor.IsCurrentLineHighlightingEnabled
        Return Editor.IsCurrentLineHighlightingEnabled
    End Function

    Public Function Copy(sender As Object) As Boolean
        ' With a null target, the routed command acts on the focused element, so copy also works
        ' in the search box.
        ApplicationCommands.Copy.Execute(Nothing, Nothing)
        Return True
    End Function

    Public Function CopyAppend(sender As Object) As Boolean
        ' Adds the selection to the existing clipboard contents instead of replacing them.
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New CopyAndAppendToClipboardAction())
        Return result
    End Function

    Public Function Cut(sender As Object) As Boolean
        ApplicationCommands.Cut.Execute(Nothing, Nothing)
        Return True
    End Function

    Public Function CutAppend(sender As Object) As Boolean
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New CutAndAppendToClipboardAction())
        Return result
    End Function

    Public Function Paste(sender As Object) As Boolean
        ApplicationCommands.Paste.Execute(Nothing, Nothing)
        Return True
    End Function

    Public Function Delete(sender As Object) As Boolean
        Return False
    End Function

    'Toggles Outlining Expansion 
    Public Function ToggleOutlining(sender As Object) As Boolean
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New ToggleOutliningExpansionAction())
        Return result
    End Function

    'Toggles Outlining Expansion 
    Public Function ToggleAllOutlining(sender As Object) As Boolean
        Dim result As Boolean = Editor.ActiveView.ExecuteEditAction(New ToggleAllOutliningExpansionAction())
        Return result
    End Function

    ''' <summary>
    ''' A key chord passes a sender other than the menu item, so the check mark is flipped here; a
    ''' menu click has already flipped it. The resulting check state decides whether automatic
    ''' outlining starts or stops.
    ''' </summary>
    Public Function EnableOutlining(sender As Object) As Boolean
        ' toggle the menu item mapping... just in case it wasn't clicked
        If mnuEnableOutlining IsNot sender Then mnuEnableOutlining.IsChecked = Not mnuEnableOutlining.IsChecked

        If mnuEnableOutlining.IsChecked Then
            Return Editor.ActiveView.ExecuteEditAction(New StartAutomaticOutliningAction())
        Else
            Return Editor.ActiveView.ExecuteEditAction(New StopOutliningAction())
        End If
    End Function

    Public Function CollapseToDefinitions(sender As Object) As Boolean
        Return Editor.ActiveView.ExecuteEditAction(New CollapseToDefinitionsAction())
    End Function

    ''' <summary>
    ''' Same check-mark handling as EnableOutlining. The check state then goes to
    ''' GeneratedCodeHidden, whose setter re-parses and re-displays the script.
    ''' </summary>
    Public Function ToggleGeneratedCodeHidden(sender As Object) As Boolean
        If mnuHideGeneratedCode IsNot sender Then
            ' toggle the menu item mapping... just in case it wasn't clicked
            mnuHideGeneratedCode.IsChecked = Not mnuHideGeneratedCode.IsChecked
        End If

        GeneratedCodeHidden = mnuHideGeneratedCode.IsChecked
        Return True
    End Function

    Public Function Undo(sender As Object) As Boolean
        ApplicationCommands.Undo.Execute(Nothing, Nothing)
        Return True
    End Function

    Public Function Redo(sender As Object) As Boolean
        ApplicationCommands.Redo.Execute(Nothing, Nothing)
        Return True
    End Function

    Public Function PrintDocument(sender As Object) As Boolean
        Dim result As Boolean = Editor.ShowPrintDialog()
        Return result
    End Function

    Public Function PrintPreviewDocument(sender As Object) As Boolean
        Dim result As Boolean = Editor.ShowPrintPreviewDialog()
        Return result
    End Function

    ''' <summary>
    ''' Closing the window runs Window_Closing_1, which releases this window's share of the
    ''' dispatcher.
    ''' </summary>
    Public Function CloseEditor(sender As Object) As Boolean
        Me.Close()
    End Function

    Public Function GotoLine(sender As Object) As Boolean
        Dim totalLines As Integer = Editor.Document.CurrentSnapshot.Lines.Count
        Dim position = Editor.Caret.Position
        Dim currentLine As Integer = position.DisplayLine

        ' get the line number from user
        Dim gotoLineForm As New JSGotoLineForm(totalLines, currentLine)
        Dim DialogResult As Boolean? = gotoLineForm.ShowDialog()

        If DialogResult = True Then
            ' if user clicked the OK button, navigate to the
            ' specified position in the editor
            Editor.Caret.Position = New TextPosition(gotoLineForm.SelectedLineNumber - 1, 0)
        End If
        Return True
    End Function
#End Region

#Region "Help Menu"

    Public Function ShowAPIReference(sender As Object) As Boolean
        ' Opens the compiled help file under the application folder at its table of contents,
        ' using Windows Forms help.
        Dim FullPathToIndex As String = System.Windows.Forms.Application.StartupPath & "\documentation\javascript api\javascript api.chm"
        Help.ShowHelp(Nothing, FullPathToIndex, HelpNavigator.TableOfContents)
        Return True
    End Function

    Public Function ShowAPIReferenceWeb(sender As Object) As Boolean
        Dim FullPathToIndex As String = System.Windows.Forms.Application.StartupPath & "\documentation\javascript api\index.html"
        ' Opens the local HTML index with the shell's default handler.
        Process.Start(FullPathToIndex)
    End Function

    Public Function ShowJQueryAPI(sender As Object) As Boolean
        ' Opens the jQuery API site in the default browser.
        Process.Start(JQUERY_API_URL)
    End Function

    Public Function ShowJQueryUIAPI(sender As Object) As Boolean
        Process.Start(JQUERY_UI_API_URL)
    End Function

#End Region

#Region "Auto Generation of Code"
    Public Sub InsertAutoEvent(EventType As MiJSBuiltInFunctions.DefaultItems)
        ' For parsable code, looks up the default code for the event and tells the tree which
        ' event to navigate to after the next parse. It then re-parses the current text with that
        ' code as the addition, which lands at the end of the body, before the footer.
        If Not Me.IsUnparsableLegacyCode Then
            Dim EventToInsert As String = MiJSBuiltInFunctions.GetDefaultItemCode(EventType)
            _currentDocumentTree.NavigateToEventOnParse = EventType
            ParseInputScript(Script, EventToInsert)
        Else
            Me.ShowScriptError("This code appears to be from an older MiForms JavaScript version, and it cannot auto-generate events. Please insert the event manually.", "Auto-Gen Error")
        End If

    End Sub

    ''' <summary>
    ''' The caret offset is saved first because replacing Script resets the text; SetScriptParts
    ''' restores it, clamped, during the re-parse started by the Script setter.
    ''' </summary>
    Private Sub ReinsertAutoEventWireup()
        ' Reinsert auto generated events for added controls.
        _findOffset = Editor.ActiveView.Selection.StartOffset

        ' Reinsert auto-generated event code
        Script = MiJSBuiltInFunctions.ReplaceEventWireup(Script, _currentDocumentTree.AutoGeneratedEventWireup)

    End Sub

#End Region

#Region "Event Double Clicked"

    ' Controls have already been generated
    Private Sub ListedNodeDoubleClicked(SelectedNode As MiJSDocumentTreeNode, CreateIfNotExists As Boolean)
        ' A node that TryCast could not convert is ignored. A node already in use navigates to its
        ' code. An unused node inserts its default event only when CreateIfNotExists is True, and
        ' the default is found from the node's ToString text.
        If SelectedNode IsNot Nothing Then
            If SelectedNode.IsInUse Then
                _currentDocumentTree.NavigateToLocation(SelectedNode)
            ElseIf CreateIfNotExists Then
                InsertAutoEvent(MiJSBuiltInFunctions.GetDefaultItemFromString(SelectedNode.ToString))
            End If
        End If
    End Sub

#End Region

#Region "Destroy Unmanaged Resources"

    ' Destroy the parse request dispatcher (for releasing unmanaged resources)
    Private Shared Sub DisposeEditor()
        ' Shared across windows. It returns while other windows still use the dispatcher.
        ' Resetting to zero keeps the count from staying negative if a window closes without
        ' having been counted.
        _dispatcherUsers -= 1
        If _dispatcherUsers > 0 Then Return
        _dispatcherUsers = 0
        Dim dispatcher As IParseRequestDispatcher = AmbientParseRequestDispatcherProvider.Dispatcher
        If dispatcher IsNot Nothing Then
            ' The provider is cleared before disposal, so a window opened later creates a new
            ' dispatcher instead of getting the disposed one.
            AmbientParseRequestDispatcherProvider.Dispatcher = Nothing
            dispatcher.Dispose()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Removes exactly the handlers added in InitEventBinding.
    ''' </summary>
    Private Sub DeInitEvents()
        RemoveHandler _parentForm.OnRefreshJSSynchronization, AddressOf JSSynchronization_Invalidate
        RemoveHandler _currentDocumentTree.AutoGenEventsChanged, AddressOf OnAutoGenEventsChanged
    End Sub

    ''' <summary>
    ''' Releases the dispatcher share, unhooks events, then tells listeners the editor closed;
    ''' e.Cancel is not set, so closing always goes ahead.
    ''' </summary>
    Private Sub Window_Closing_1(sender As Object, e As CancelEventArgs)
        DisposeEditor()
        DeInitEvents()
        RaiseEvent OnIDEClosed(New JSEditorEventArgs(Me))
    End Sub

    ''' <summary>
    ''' The auto-events list passes True, so double-clicking an unused event creates it.
    ''' </summary>
    Private Sub DocumentTreeAutoEvents_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles DocumentTreeAutoEvents.MouseDoubleClick
        If DocumentTreeAutoEvents.SelectedItem IsNot Nothing Then
            ListedNodeDoubleClicked(TryCast(DocumentTreeAutoEvents.SelectedItem, MiJSDocumentTreeNode), True)
        End If
    End Sub

    ''' <summary>
    ''' The document tree list passes False, so it only navigates to code that already exists.
    ''' </summary>
    Private Sub DocumentTreeListView_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles DocumentTreeList.MouseDoubleClick
        If DocumentTreeList.SelectedItem IsNot Nothing Then
            ListedNodeDoubleClicked(TryCast(DocumentTreeList.SelectedItem, MiJSDocumentTreeNode), False)
        End If
    End Sub

    Private Sub Editor_DocumentParseDataChanged(sender As Object, e As RoutedEventArgs) Handles Editor.DocumentParseDataChanged
        ' Only sets a flag; the parse result is read later in Editor_UserInterfaceUpdate.
        _hasPendingParseData = True
    End Sub

    Private Sub Editor_UserInterfaceUpdate(sender As Object, e As RoutedEventArgs) Handles Editor.UserInterfaceUpdate

        ' The flag is cleared before the data is read, so new parse data that arrives later
        ' triggers another refresh.
        If _hasPendingParseData Then
            _hasPendingParseData = False

            ' Use this event instead of the Document.Parsed event so all UI updates happen 
            ' on the main UI thread (makes life easier when dealing with UI components)

            ' Get the parse data from the document and check the root node for parse errors
            Dim parseData As JavaScriptParseData = CType(Editor.Document.ParseData, JavaScriptParseData)

            ' Update the list view if necessary
            errorListView.ItemsSource = parseData.Errors
        End If
    End Sub

    Private Sub ErrorListView_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles errorListView.MouseDoubleClick
        If Not errorListView.SelectedItem Is Nothing Then
            ' If an item is double clicked, go to that item's position range in the editor
            Dim parseError As IParseError = CType(errorListView.SelectedItem, IParseError)
            If parseError IsNot Nothing Then
                Editor.ActiveView.Selection.StartPosition = parseError.PositionRange.StartPosition
                Editor.Focus()
            End If
        End If
    End Sub

    Private Sub ErrorSplitter_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles ErrorSplitter.MouseDoubleClick
        ' Toggles between minimum and standard height. If MinHeight is 24.4, both sides round to
        ' 24, so an ActualHeight of 24.4 expands to 100, and any other height drops back to the
        ' minimum.
        If Math.Round(ErrorRow.ActualHeight) = ROW_COLUMN_MIN Then
            ErrorRow.Height = New GridLength(ROW_COLUMN_STD)
        Else
            ErrorRow.Height = New GridLength(ROW_COLUMN_MIN)
        End If
    End Sub

    Private Sub OnErrorListViewDoubleClick(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' Accepts any ListBox as sender and ignores other senders; the selected error's start
        ' position becomes the caret position.
        Dim listBox As System.Windows.Controls.ListBox = TryCast(sender, System.Windows.Controls.ListBox)
        If listBox Is Nothing Then Return

        Dim parseError As IParseError = CType(listBox.SelectedItem, IParseError)
        If parseError IsNot Nothing Then
            Editor.ActiveView.Selection.StartPosition = parseError.PositionRange.StartPosition
            Editor.Focus()
        End If
    End Sub

    Private Sub SnippetButton_Click(sender As Object, e As RoutedEventArgs)
        ' Opens IntelliPrompt's snippet picker at the caret in the active view.
        Editor.ActiveView.IntelliPrompt.RequestInsertSnippetSession()
    End Sub

End Class
