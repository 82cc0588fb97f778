' Stand-in for Actipro SyntaxEditor for WinForms v4 (with its add-ons) and Actipro WinUICore, which can't be had here.
' The editor is a multi-line TextBox; language services only a full editor has are plain stand-ins.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace ActiproSoftware.WinUICore

    Public Class OwnerDrawMenuItem
        Inherits MenuItem
        Public Sub New()
        End Sub
        Public Sub New(text As String)
            MyBase.New(text)
        End Sub
        Public Sub New(text As String, imageIndex As Integer, onClick As EventHandler, shortcut As Shortcut, tag As Object)
            MyBase.New(text, onClick, shortcut)
            Me.ImageIndex = imageIndex
            Me.Tag = tag
        End Sub
        Public Property ImageIndex As Integer = -1
        ' Items are drawn by WinForms itself, so the owner-draw flag is only kept.
        Public Shadows Property OwnerDraw As Boolean
    End Class

    Public Class OwnerDrawMainMenu
        Inherits MainMenu
        Public Property ImageList As ImageList
    End Class

    Public Class OwnerDrawContextMenu
        Inherits ContextMenu
        Public Property ImageList As ImageList
    End Class

End Namespace

Namespace ActiproSoftware.SyntaxEditor

    Public Enum LineTerminator : Newline : CarriageReturn : CarriageReturnNewline : End Enum
    Public Enum OutliningMode : None : Manual : Automatic : End Enum
    Public Enum FindReplaceSearchType : Normal : RegularExpression : End Enum
    Public Enum FindReplaceStatusChangeType : Find : Replace : PastDocumentEnd : Ready : End Enum
    Public Enum ColumnGuideValueType : Characters : End Enum
    Public Enum SyntaxEditorSplitType : None : FourWay : End Enum
    Public Enum SyntaxEditorHitTestTarget : None = 0 : TextArea = 1 : IndicatorMargin = 10 : End Enum
    Public Enum MacroRecordingState : Stopped : Recording : Paused : End Enum
    Public Enum PasteDragDropSource : Paste : DragDrop : End Enum
    Public Enum IncrementalSearchEventType : Activated : Search : Deactivated : CharacterIgnored : End Enum
    Public Enum CodeSnippetTypes : Expansion = 1 : End Enum
    <Flags> Public Enum LexicalParseFlags : None = 0 : BeginsNestingStart = 1 : EndsNestingStart = 2 : End Enum
    <Flags> Public Enum IntelliPromptTypeMemberFlags : None = 0 : End Enum
    <Flags> Public Enum IntelliPromptNamespaceAndTypeFlags : None = 0 : End Enum

    Public Class TextRange
        Public Sub New(startOffset As Integer, endOffset As Integer)
            Me.StartOffset = startOffset
            Me.EndOffset = endOffset
        End Sub
        Public Property StartOffset As Integer
        Public Property EndOffset As Integer
        Friend Function OverlapsWith(r As TextRange) As Boolean
            Return Math.Min(StartOffset, EndOffset) < Math.Max(r.StartOffset, r.EndOffset) AndAlso Math.Min(r.StartOffset, r.EndOffset) < Math.Max(StartOffset, EndOffset)
        End Function
    End Class

    Public Class DocumentPosition
        Public Sub New(line As Integer, character As Integer)
            Me.Line = line
            Me.Character = character
        End Sub
        Public ReadOnly Property Line As Integer
        Public ReadOnly Property Character As Integer
    End Class

    Public Class InvalidLanguageDefinitionException
        Inherits Exception
    End Class

#Region "Languages"

    Public Class SyntaxLanguage
        Public Sub New(key As String, lineCommentDelimiter As String)
            Me.Key = key
            Me.LineCommentDelimiter = lineCommentDelimiter
        End Sub
        Public Property Key As String
        Public Property LineCommentDelimiter As String
        Public ReadOnly Property Properties As New Hashtable
        ' No IntelliPrompt services exist in this editor.
        Public ReadOnly Property IntelliPromptCodeSnippetsSupported As Boolean
        Public ReadOnly Property IntelliPromptMemberListSupported As Boolean
        Public ReadOnly Property IntelliPromptParameterInfoSupported As Boolean
        Public ReadOnly Property IntelliPromptQuickInfoSupported As Boolean
        Public Function ShowIntelliPromptInsertSnippetPopup(editor As SyntaxEditor, title As String, types As CodeSnippetTypes) As Boolean
            Return False
        End Function
        Public Sub ShowIntelliPromptMemberList(editor As SyntaxEditor)
        End Sub
        Public Sub ShowIntelliPromptParameterInfo(editor As SyntaxEditor)
        End Sub
        Public Sub ShowIntelliPromptQuickInfo(editor As SyntaxEditor)
        End Sub
        Public Sub IntelliPromptCompleteWord(editor As SyntaxEditor)
        End Sub
        Public Shared Function GetLanguageCollection(language As SyntaxLanguage) As SyntaxLanguageCollection
            Return New SyntaxLanguageCollection From {language}
        End Function
    End Class

    Public Class SyntaxLanguageCollection
        Inherits List(Of SyntaxLanguage)
        Public Overrides Function ToString() As String
            Return String.Join(", ", Me.Select(Function(l) l.Key))
        End Function
    End Class

#End Region

#Region "Document"

    Public Class Document
        Private _text As String = ""
        Private _language As SyntaxLanguage = New SyntaxLanguage("PlainText", Nothing)
        Private _modified, _readOnly As Boolean
        Private _lineStarts As List(Of Integer)
        Private _tokens As TokenCollection
        Friend Editor As SyntaxEditor

        Public Sub New()
            UndoRedo = New UndoRedoManager(Me)
            LineIndicators = New LineIndicatorCollection(New List(Of LineIndicator), -1)
        End Sub

        Public Property Filename As String
        Public Property LineModificationMarkingEnabled As Boolean
        Public Property AutoCaseCorrectEnabled As Boolean
        Public Property SemanticParsingEnabled As Boolean = True
        Public Property LexicalParsingEnabled As Boolean = True
        Public Property LanguageData As Object
        ' There is no semantic parser, so no parse data is ever produced.
        Public ReadOnly Property SemanticParseData As Object
        Public ReadOnly Property Guid As Guid = System.Guid.NewGuid()
        Public ReadOnly Property Outlining As New DocumentOutlining
        Public ReadOnly Property UndoRedo As UndoRedoManager
        Public ReadOnly Property LineIndicators As LineIndicatorCollection
        Public ReadOnly Property SpanIndicatorLayers As New SpanIndicatorLayerCollection
        Public ReadOnly Property FindReplace As New DocumentFindReplace(Me)

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                If _text = "" Then ApplyText(Regex.Replace(If(value, ""), "\r\n|\r|\n", vbCrLf), 0) Else SetText(value, "Set Text", 0)
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value
                Editor?.SyncReadOnly()
            End Set
        End Property

        Public Property Modified As Boolean
            Get
                Return _modified
            End Get
            Set(value As Boolean)
                If value = _modified Then Return
                _modified = value
                Editor?.RaiseModifiedChanged()
            End Set
        End Property

        Public Property Language As SyntaxLanguage
            Get
                Return _language
            End Get
            Set(value As SyntaxLanguage)
                _language = value
                _tokens = Nothing
                Editor?.RaiseLanguageLoaded(value)
            End Set
        End Property

        Public Sub ResetLanguage()
            Language = New SyntaxLanguage("PlainText", Nothing)
        End Sub

        ' Language definition files need Actipro's own lexer, which this editor lacks.
        Public Sub LoadLanguageFromXml(path As String, encryptionKey As Integer)
            Throw New NotSupportedException("XML language definitions are not supported by this editor.")
        End Sub
        Public Sub SaveLanguageToXml(path As String, encryptionKey As Integer)
            Throw New NotSupportedException("XML language definitions are not supported by this editor.")
        End Sub

        Public Sub Reparse()
            _tokens = Nothing
        End Sub

        Public Function GetText(terminator As LineTerminator) As String
            Select Case terminator
                Case LineTerminator.Newline : Return _text.Replace(vbCrLf, vbLf)
                Case LineTerminator.CarriageReturn : Return _text.Replace(vbCrLf, vbCr)
            End Select
            Return _text
        End Function

        Public Function GetSubstring(offset As Integer, length As Integer) As String
            Return _text.Substring(offset, length)
        End Function

        Public Function GetTextStatistics() As TextStatistics
            Return New TextStatistics(_text)
        End Function

        ' Replaces the whole text as one undoable step and leaves the caret at the given offset.
        Friend Sub SetText(value As String, undoName As String, caret As Integer, Optional merge As Boolean = False)
            value = Regex.Replace(If(value, ""), "\r\n|\r|\n", vbCrLf)
            If value = _text Then Return
            UndoRedo.Record(undoName, _text, If(Editor Is Nothing, 0, Editor.Caret.Offset), merge)
            ApplyText(value, caret)
        End Sub

        Friend Sub ApplyText(value As String, caret As Integer)
            _text = value
            _lineStarts = Nothing
            _tokens = Nothing
            Modified = True
            Editor?.DocumentChanged(caret)
        End Sub

#Region "Lines and positions"

        Private ReadOnly Property LineStarts As List(Of Integer)
            Get
                If _lineStarts Is Nothing Then
                    _lineStarts = New List(Of Integer) From {0}
                    Dim i As Integer = _text.IndexOf(vbLf)
                    While i >= 0
                        _lineStarts.Add(i + 1)
                        i = _text.IndexOf(vbLf, i + 1)
                    End While
                End If
                Return _lineStarts
            End Get
        End Property

        Public ReadOnly Property Lines As New DocumentLineCollection(Me)

        Friend ReadOnly Property LineCount As Integer
            Get
                Return LineStarts.Count
            End Get
        End Property

        Friend Function LineStart(line As Integer) As Integer
            Return LineStarts(Math.Max(0, Math.Min(line, LineStarts.Count - 1)))
        End Function

        Friend Function LineLength(line As Integer) As Integer
            line = Math.Max(0, Math.Min(line, LineStarts.Count - 1))
            Return If(line = LineStarts.Count - 1, _text.Length, LineStarts(line + 1) - 2) - LineStarts(line)
        End Function

        Public Function PositionToOffset(position As DocumentPosition) As Integer
            Return LineStart(position.Line) + Math.Max(0, Math.Min(position.Character, LineLength(position.Line)))
        End Function

        Public Function OffsetToPosition(offset As Integer) As DocumentPosition
            offset = Math.Max(0, Math.Min(offset, _text.Length))
            Dim line As Integer = LineStarts.BinarySearch(offset)
            If line < 0 Then line = (Not line) - 1
            Return New DocumentPosition(line, offset - LineStarts(line))
        End Function

#End Region

#Region "Tokens"

        Public ReadOnly Property Tokens As TokenCollection
            Get
                If _tokens Is Nothing Then _tokens = New TokenCollection(Me, _text)
                Return _tokens
            End Get
        End Property

        Public Function GetTokenText(token As IToken) As String
            Return _text.Substring(token.StartOffset, token.Length)
        End Function

        Public Function GetTextStream(offset As Integer) As TextStream
            Return New TextStream(Me, offset)
        End Function

        Public Function GetTokenStream(index As Integer) As TokenStream
            Return New TokenStream(Me, index)
        End Function

#End Region

    End Class

    Public Class DocumentLineCollection
        Private ReadOnly doc As Document
        Friend Sub New(doc As Document)
            Me.doc = doc
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return doc.LineCount
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As DocumentLine
            Get
                Return New DocumentLine(doc, index)
            End Get
        End Property
    End Class

    Public Class DocumentLine
        Private ReadOnly doc As Document
        Private ReadOnly index As Integer
        Friend Sub New(doc As Document, index As Integer)
            Me.doc = doc
            Me.index = index
        End Sub
        Public ReadOnly Property StartOffset As Integer
            Get
                Return doc.LineStart(index)
            End Get
        End Property
        Public ReadOnly Property Length As Integer
            Get
                Return doc.LineLength(index)
            End Get
        End Property
        Public ReadOnly Property LineIndicators As LineIndicatorCollection
            Get
                Return New LineIndicatorCollection(doc.LineIndicators.Items, index)
            End Get
        End Property
        Public ReadOnly Property SpanIndicators As LineSpanIndicators
            Get
                Return New LineSpanIndicators(doc, New TextRange(StartOffset, StartOffset + Length))
            End Get
        End Property
    End Class

    Public Class UndoRedoStack
        Friend ReadOnly Entries As New List(Of Tuple(Of String, String, Integer))
        Public ReadOnly Property Count As Integer
            Get
                Return Entries.Count
            End Get
        End Property
        Public Function GetName(index As Integer) As String
            Return Entries(index).Item1
        End Function
        Friend Function Pop() As Tuple(Of String, String, Integer)
            Dim e = Entries(Entries.Count - 1)
            Entries.RemoveAt(Entries.Count - 1)
            Return e
        End Function
    End Class

    ' Undo keeps whole-text snapshots; consecutive typing merges into one step.
    Public Class UndoRedoManager
        Private ReadOnly doc As Document
        Friend Sub New(doc As Document)
            Me.doc = doc
        End Sub
        Public ReadOnly Property UndoStack As New UndoRedoStack
        Public ReadOnly Property RedoStack As New UndoRedoStack
        Public ReadOnly Property CanUndo As Boolean
            Get
                Return UndoStack.Count > 0
            End Get
        End Property
        Public ReadOnly Property CanRedo As Boolean
            Get
                Return RedoStack.Count > 0
            End Get
        End Property

        Friend Sub Record(name As String, text As String, caret As Integer, merge As Boolean)
            Dim was As Boolean() = {CanUndo, CanRedo}
            RedoStack.Entries.Clear()
            If Not (merge AndAlso CanUndo AndAlso UndoStack.GetName(UndoStack.Count - 1) = name) Then UndoStack.Entries.Add(Tuple.Create(name, text, caret))
            Changed(was)
        End Sub

        Public Sub Undo()
            Move(UndoStack, RedoStack)
        End Sub

        Public Sub Redo()
            Move(RedoStack, UndoStack)
        End Sub

        Private Sub Move(from As UndoRedoStack, [to] As UndoRedoStack)
            If from.Count = 0 Then Return
            Dim was As Boolean() = {CanUndo, CanRedo}
            Dim e = from.Pop()
            [to].Entries.Add(Tuple.Create(e.Item1, doc.Text, If(doc.Editor Is Nothing, 0, doc.Editor.Caret.Offset)))
            doc.ApplyText(e.Item2, e.Item3)
            Changed(was)
        End Sub

        Private Sub Changed(was As Boolean())
            doc.Editor?.RaiseUndoRedoStateChanged(was(0) <> CanUndo OrElse was(1) <> CanRedo)
        End Sub
    End Class

    Public Class DocumentFindReplace
        Private ReadOnly doc As Document
        Friend Sub New(doc As Document)
            Me.doc = doc
        End Sub
        ' Returns every match at or after startOffset.
        Public Function Find(options As FindReplaceOptions, startOffset As Integer) As FindReplaceResultSet
            Dim result As New FindReplaceResultSet
            If String.IsNullOrEmpty(options.FindText) Then Return result
            Dim pattern As String = If(options.SearchType = FindReplaceSearchType.RegularExpression, options.FindText, Regex.Escape(options.FindText))
            For Each m As Match In New Regex(pattern, If(options.MatchCase, RegexOptions.None, RegexOptions.IgnoreCase) Or RegexOptions.Multiline).Matches(doc.Text, Math.Max(0, Math.Min(startOffset, doc.Text.Length)))
                If m.Length > 0 Then result.Add(New FindReplaceResult(m.Index, m.Length))
            Next
            Return result
        End Function
    End Class

    Public Class FindReplaceOptions
        Public Property FindText As String = ""
        Public Property ReplaceText As String = ""
        Public Property SearchType As FindReplaceSearchType
        Public Property MatchCase As Boolean
        Public Property SearchUp As Boolean
    End Class

    Public Class FindReplaceResult
        Public Sub New(startOffset As Integer, length As Integer)
            Me.StartOffset = startOffset
            Me.Length = length
        End Sub
        Public ReadOnly Property StartOffset As Integer
        Public ReadOnly Property Length As Integer
    End Class

    Public Class FindReplaceResultSet
        Inherits Collection(Of FindReplaceResult)
    End Class

    Public Class FindReplaceStatusChangeEventArgs
        Inherits EventArgs
        Public Sub New(changeType As FindReplaceStatusChangeType, options As FindReplaceOptions)
            Me.ChangeType = changeType
            Me.Options = options
        End Sub
        Public ReadOnly Property ChangeType As FindReplaceStatusChangeType
        Public ReadOnly Property Options As FindReplaceOptions
    End Class

    Public Class TextStatistics
        Private ReadOnly text As String
        Public Sub New(text As String)
            Me.text = text
        End Sub
        Public Sub Show(owner As IWin32Window, title As String)
            Dim lines As Integer = If(text.Length = 0, 0, Regex.Matches(text, vbLf).Count + 1)
            Dim words As Integer = Regex.Matches(text, "\w+").Count
            Dim white As Integer = text.Count(Function(c) Char.IsWhiteSpace(c))
            MessageBox.Show(owner, String.Format("Lines: {0}{4}Words: {1}{4}Characters: {2}{4}Non-whitespace characters: {3}", lines, words, text.Length, text.Length - white, vbCrLf), title)
        End Sub
    End Class

#End Region

#Region "Tokens"

    Public Class LexicalState
        Public Property Key As String
    End Class

    Public Interface IToken
        ReadOnly Property Key As String
        ReadOnly Property StartOffset As Integer
        ReadOnly Property Length As Integer
        ReadOnly Property Language As SyntaxLanguage
        ReadOnly Property LexicalState As LexicalState
        ReadOnly Property LexicalStateID As Integer
        ReadOnly Property NestingDepth As Integer
        ReadOnly Property IsDocumentEnd As Boolean
        Function HasFlag(flag As LexicalParseFlags) As Boolean
    End Interface

    ' A plain lexer: words, white space, line ends, links and single punctuation characters.
    Friend Class SimpleToken
        Implements IToken
        Public Sub New(key As String, start As Integer, length As Integer, language As SyntaxLanguage)
            Me.Key = key : StartOffset = start : Me.Length = length : Me.Language = language
        End Sub
        Public ReadOnly Property Key As String Implements IToken.Key
        Public ReadOnly Property StartOffset As Integer Implements IToken.StartOffset
        Public ReadOnly Property Length As Integer Implements IToken.Length
        Public ReadOnly Property Language As SyntaxLanguage Implements IToken.Language
        Public ReadOnly Property LexicalState As LexicalState Implements IToken.LexicalState
        Public ReadOnly Property LexicalStateID As Integer Implements IToken.LexicalStateID
        Public ReadOnly Property NestingDepth As Integer Implements IToken.NestingDepth
        Public ReadOnly Property IsDocumentEnd As Boolean Implements IToken.IsDocumentEnd
            Get
                Return Key = "DocumentEndToken"
            End Get
        End Property
        Public Function HasFlag(flag As LexicalParseFlags) As Boolean Implements IToken.HasFlag
            Return False
        End Function
    End Class

    Public Class TokenCollection
        Private ReadOnly list As New List(Of IToken)
        Friend Sub New(doc As Document, text As String)
            For Each m As Match In Regex.Matches(text, "(?<CommentURLToken>(https?|ftp)://[^\s'""<>]+)|(?<IdentifierToken>\w+)|(?<WhitespaceToken>[ \t]+)|(?<LineTerminatorToken>\r\n)|(?<PunctuationToken>.)", RegexOptions.Singleline)
                Dim key As String = {"CommentURLToken", "IdentifierToken", "WhitespaceToken", "LineTerminatorToken", "PunctuationToken"}.First(Function(k) m.Groups(k).Success)
                list.Add(New SimpleToken(key, m.Index, m.Length, doc.Language))
            Next
            list.Add(New SimpleToken("DocumentEndToken", text.Length, 0, doc.Language))
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As IToken
            Get
                Return list(index)
            End Get
        End Property
        Public Function IndexOf(offset As Integer) As Integer
            Dim lo As Integer = 0, hi As Integer = list.Count - 1
            While lo < hi
                Dim mid As Integer = (lo + hi + 1) \ 2
                If list(mid).StartOffset <= offset Then lo = mid Else hi = mid - 1
            End While
            Return lo
        End Function
        Public Function GetTokenAtOffset(offset As Integer) As IToken
            Return list(IndexOf(offset))
        End Function
    End Class

    Public Class TokenStream
        Private ReadOnly doc As Document
        Friend Sub New(doc As Document, index As Integer)
            Me.doc = doc
            Position = index
        End Sub
        Public Property Position As Integer
        ' Returns the token at the position and steps back one token.
        Public Function ReadReverse() As IToken
            Dim t As IToken = doc.Tokens(Math.Max(0, Math.Min(Position, doc.Tokens.Count - 1)))
            Position -= 1
            Return t
        End Function
    End Class

    Public Class TextStream
        Private ReadOnly doc As Document
        Friend Sub New(doc As Document, offset As Integer)
            Me.doc = doc
            Me.Offset = offset
        End Sub
        Public Property Offset As Integer
        Public ReadOnly Property Token As IToken
            Get
                Return doc.Tokens.GetTokenAtOffset(Offset)
            End Get
        End Property
        Public Sub GoToPreviousToken()
            Dim i As Integer = doc.Tokens.IndexOf(Offset)
            Offset = If(i > 0, doc.Tokens(i - 1).StartOffset, 0)
        End Sub
    End Class

#End Region

#Region "Outlining, indicators and parse data"

    Public Class DocumentOutlining
        Public Property Mode As OutliningMode
        Public ReadOnly Property RootNode As New OutliningNode(0, 0)
        Public Sub EnsureVisible(range As TextRange)
        End Sub
        Public Sub Remove(node As OutliningNode, removeChildren As Boolean)
            RootNode.Remove(node)
        End Sub
        Public Sub Clear()
            RootNode.Children.Clear()
        End Sub
    End Class

    ' No text is ever hidden here, so nodes only keep their range and state.
    Public Class OutliningNode
        Friend ReadOnly Children As New List(Of OutliningNode)
        Public Sub New(startOffset As Integer, endOffset As Integer)
            Me.StartOffset = startOffset
            Me.EndOffset = endOffset
        End Sub
        Public Property StartOffset As Integer
        Public Property EndOffset As Integer
        Public Property Expanded As Boolean = True
        Public ReadOnly Property Count As Integer
            Get
                Return Children.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As OutliningNode
            Get
                Return Children(index)
            End Get
        End Property
        Public Sub ToggleExpansion()
            Expanded = Not Expanded
        End Sub
        Public Sub ExpandDescendants()
            SetDescendants(True)
        End Sub
        Public Sub CollapseDescendants()
            SetDescendants(False)
        End Sub
        Private Sub SetDescendants(value As Boolean)
            For Each c In Children
                c.Expanded = value
                c.SetDescendants(value)
            Next
        End Sub
        Public Function FindNodeRecursive(offset As Integer) As OutliningNode
            For Each c In Children
                If offset >= c.StartOffset AndAlso offset < c.EndOffset Then Return If(c.FindNodeRecursive(offset), c)
            Next
            Return Nothing
        End Function
        Friend Sub Remove(node As OutliningNode)
            If Not Children.Remove(node) Then Children.ForEach(Sub(c) c.Remove(node))
        End Sub
    End Class

    Public MustInherit Class LineIndicator
        Friend Line As Integer
        Public Property Name As String
        Public Property CanNavigateTo As Boolean = True
    End Class

    Public Class BookmarkLineIndicator
        Inherits LineIndicator
        Public Const DefaultName As String = "Bookmark"
        Public Sub New()
            Name = DefaultName
        End Sub
    End Class

    ' Line indicators of the document, or of one line when line >= 0.
    Public Class LineIndicatorCollection
        Friend ReadOnly Items As List(Of LineIndicator)
        Private ReadOnly line As Integer
        Friend Sub New(items As List(Of LineIndicator), line As Integer)
            Me.Items = items
            Me.line = line
        End Sub
        Private Function Visible() As List(Of LineIndicator)
            Return Items.Where(Function(i) line < 0 OrElse i.Line = line).ToList()
        End Function
        Public Sub Add(indicator As LineIndicator, line As Integer)
            indicator.Line = line
            Items.Add(indicator)
        End Sub
        Public Sub Clear(name As String)
            Items.RemoveAll(Function(i) i.Name = name AndAlso (line < 0 OrElse i.Line = line))
        End Sub
        Public Function IndexOf(name As String) As Integer
            Return Visible().FindIndex(Function(i) i.Name = name)
        End Function
        Public Function Contains(name As String) As Boolean
            Return IndexOf(name) >= 0
        End Function
        Default Public ReadOnly Property Item(index As Integer) As LineIndicator
            Get
                Return Visible()(index)
            End Get
        End Property
    End Class

    ' Span indicators are kept but not drawn by the text box.
    Public MustInherit Class SpanIndicator
    End Class

    Public Class WaveLineSpanIndicator
        Inherits SpanIndicator
        Public Sub New(color As Color)
            Me.Color = color
        End Sub
        Public ReadOnly Property Color As Color
    End Class

    Public Class CurrentStatementSpanIndicator
        Inherits SpanIndicator
    End Class

    Public Class BreakpointSpanIndicator
        Inherits SpanIndicator
    End Class

    Public Class SpanIndicatorLayer
        Friend ReadOnly Spans As New List(Of Tuple(Of SpanIndicator, TextRange))
        Public Sub New(key As String, displayPriority As Integer)
            Me.Key = key
            Me.DisplayPriority = displayPriority
        End Sub
        Public ReadOnly Property Key As String
        Public ReadOnly Property DisplayPriority As Integer
        Public Function OverlapsWith(range As TextRange) As Boolean
            Return Spans.Any(Function(s) s.Item2.OverlapsWith(range))
        End Function
        Public Sub Add(indicator As SpanIndicator, range As TextRange)
            Spans.Add(Tuple.Create(indicator, range))
        End Sub
        Public Sub Add(indicator As SpanIndicator, offset As Integer, length As Integer)
            Add(indicator, New TextRange(offset, offset + length))
        End Sub
        Public Sub Clear()
            Spans.Clear()
        End Sub
    End Class

    Public Class SpanIndicatorLayerCollection
        Friend ReadOnly Layers As New List(Of SpanIndicatorLayer)
        Default Public ReadOnly Property Item(key As String) As SpanIndicatorLayer
            Get
                Return Layers.FirstOrDefault(Function(l) l.Key = key)
            End Get
        End Property
        Public Sub Add(layer As SpanIndicatorLayer)
            Layers.Add(layer)
        End Sub
    End Class

    Public Class LineSpanIndicators
        Private ReadOnly doc As Document
        Private ReadOnly range As TextRange
        Friend Sub New(doc As Document, range As TextRange)
            Me.doc = doc
            Me.range = range
        End Sub
        Public Sub Clear()
            For Each l In doc.SpanIndicatorLayers.Layers
                l.Spans.RemoveAll(Function(s) s.Item2.OverlapsWith(New TextRange(range.StartOffset, range.EndOffset + 1)))
            Next
        End Sub
    End Class

    Public Interface IAstNode
        ReadOnly Property NavigationOffset As Integer
    End Interface

    Public Interface ICompilationUnit
        Inherits IAstNode
        ReadOnly Property SyntaxErrors As IList
    End Interface

    Public Class SyntaxError
        Public Sub New(range As TextRange, message As String)
            TextRange = range
            Me.Message = message
        End Sub
        Public ReadOnly Property TextRange As TextRange
        Public ReadOnly Property Message As String
    End Class

    ' No background parser runs in this editor.
    Public Class SemanticParserService
        Public Shared Sub Start()
        End Sub
        Public Shared Sub [Stop]()
        End Sub
    End Class

#End Region

#Region "IntelliPrompt, snippets and macros"

    Public Class SmartTag
        Public Sub New(key As String, image As Image, text As String)
            Me.Key = key
            Me.Image = image
            Me.Text = text
        End Sub
        Public ReadOnly Property Key As String
        Public ReadOnly Property Image As Image
        Public ReadOnly Property Text As String
    End Class

    ' Smart tags are kept but never shown, so none is ever clicked.
    Public Class IntelliPromptSmartTag
        Public Property ClearOnDocumentModification As Boolean
        Public Property MultipleSmartTagsEnabled As Boolean
        Public Property ActiveSmartTag As SmartTag
        Public Property Bounds As Rectangle
        Public Sub Add(tag As SmartTag, range As TextRange)
            ActiveSmartTag = tag
        End Sub
        Public Sub Hide()
            ActiveSmartTag = Nothing
        End Sub
    End Class

    Public Class IntelliPromptMemberListItem
        Public Sub New(text As String, imageIndex As Integer, tag As Object)
            Me.Text = text
            Me.ImageIndex = imageIndex
            Me.Tag = tag
        End Sub
        Public Property Text As String
        Public Property ImageIndex As Integer
        Public Property Description As String
        Public Property Tag As Object
    End Class

    ' Filled by reflection like the real list, but there is no popup to show it in.
    Public Class IntelliPromptMemberList
        Inherits Collection(Of IntelliPromptMemberListItem)
        Public Property ImageList As ImageList
        Public Property SelectedItem As IntelliPromptMemberListItem
        Public Sub ResetAllowedCharacters()
        End Sub
        Public Sub Show()
        End Sub
        Public Sub AddReflectionForTypeMembers(type As Type, flags As IntelliPromptTypeMemberFlags)
            For Each m In type.GetMembers().GroupBy(Function(x) x.Name)
                Add(New IntelliPromptMemberListItem(m.Key, -1, m.First()))
            Next
        End Sub
        Public Sub AddReflectionForAssemblyNamespacesAndTypes(assemblies As Reflection.Assembly(), flags As IntelliPromptNamespaceAndTypeFlags(), namespaces As Specialized.StringCollection, namespaceFilter As Object, addNamespaces As Boolean)
            For Each a In assemblies
                Try
                    For Each t In a.GetExportedTypes().Where(Function(x) namespaces.Contains(x.Namespace))
                        Add(New IntelliPromptMemberListItem(t.Name, -1, t))
                    Next
                Catch ex As Exception
                End Try
            Next
        End Sub
    End Class

    Public Class IntelliPromptParameterInfo
        Public ReadOnly Property Info As New Specialized.StringCollection
        Public Sub Show(offset As Integer)
        End Sub
    End Class

    Public Class CodeSnippet
        Public Property Text As String
        ' Reads the Code elements of a Visual Studio .snippet file.
        Public Shared Function LoadFromXml(path As String) As CodeSnippet()
            Return Xml.Linq.XDocument.Load(path).Descendants().Where(Function(x) x.Name.LocalName = "Code").Select(Function(x) New CodeSnippet With {.Text = x.Value}).ToArray()
        End Function
    End Class

    Public Class CodeSnippetFolder
        Public Sub New(name As String, path As String)
            Me.Name = name
            Me.Path = path
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Path As String
    End Class

    Public Class IntelliPromptCodeSnippets
        Private ReadOnly editor As SyntaxEditor
        Friend Sub New(editor As SyntaxEditor)
            Me.editor = editor
        End Sub
        ' Inserts the snippet text (without its fields' markers) at the caret.
        Public Sub Activate(snippet As CodeSnippet)
            editor.SelectedView.InsertText(Regex.Replace(snippet.Text, "\$(\w+)\$", "$1"), "Insert Snippet")
        End Sub
    End Class

    Public Class EditorIntelliPrompt
        Friend Sub New(editor As SyntaxEditor)
            CodeSnippets = New IntelliPromptCodeSnippets(editor)
        End Sub
        Public Property DropShadowEnabled As Boolean
        Public ReadOnly Property SmartTag As New IntelliPromptSmartTag
        Public ReadOnly Property MemberList As New IntelliPromptMemberList
        Public ReadOnly Property ParameterInfo As New IntelliPromptParameterInfo
        Public ReadOnly Property CodeSnippets As IntelliPromptCodeSnippets
    End Class

    ' Macros are not recorded by this editor.
    Public Class MacroRecording
        Public Property State As MacroRecordingState
        Public Property LastMacroCommand As Commands.EditCommand
    End Class

#End Region

#Region "Event arguments"

    Public Class DocumentModificationEventArgs
        Inherits EventArgs
    End Class

    Public Class AutoReplaceEventArgs
        Inherits EventArgs
    End Class

    Public Class CodeSnippetEventArgs
        Inherits EventArgs
    End Class

    Public Class CodeSnippetFieldEventArgs
        Inherits EventArgs
    End Class

    Public Class CutCopyDragEventArgs
        Inherits EventArgs
    End Class

    Public Class IndicatorEventArgs
        Inherits EventArgs
    End Class

    Public Class SyntaxEditorSplitEventArgs
        Inherits EventArgs
    End Class

    Public Class ContextMenuRequestEventArgs
        Inherits EventArgs
        Public Property MenuLocation As Point
    End Class

    Public Class SyntaxLanguageEventArgs
        Inherits EventArgs
        Public Sub New(language As SyntaxLanguage)
            Me.Language = language
        End Sub
        Public ReadOnly Property Language As SyntaxLanguage
    End Class

    Public Class UndoRedoStateChangedEventArgs
        Inherits EventArgs
        Public Sub New(enabledStatesChanged As Boolean)
            Me.EnabledStatesChanged = enabledStatesChanged
        End Sub
        Public ReadOnly Property EnabledStatesChanged As Boolean
    End Class

    Public Class IncrementalSearchEventArgs
        Inherits EventArgs
        Public Property EventType As IncrementalSearchEventType
        Public Property ResultSet As New FindReplaceResultSet
    End Class

    Public Class KeyTypedEventArgs
        Inherits EventArgs
        Public Sub New(keyChar As Char)
            Me.KeyChar = keyChar
        End Sub
        Public ReadOnly Property KeyChar As Char
    End Class

    Public Class KeyTypingEventArgs
        Inherits CancelEventArgs
        Public Sub New(keyChar As Char)
            Me.KeyChar = keyChar
        End Sub
        Public ReadOnly Property KeyChar As Char
    End Class

    Public Class PasteDragDropEventArgs
        Inherits EventArgs
        Public Sub New(source As PasteDragDropSource, text As String, data As IDataObject)
            Me.Source = source
            Me.Text = text
            DataObject = data
        End Sub
        Public ReadOnly Property Source As PasteDragDropSource
        Public Property Text As String
        Public ReadOnly Property DataObject As IDataObject
    End Class

    Public Class SelectionEventArgs
        Inherits EventArgs
        Public Sub New(position As DocumentPosition, column As Integer)
            DisplayCaretDocumentPosition = position
            DisplayCaretCharacterColumn = column
        End Sub
        Public ReadOnly Property DisplayCaretDocumentPosition As DocumentPosition
        Public ReadOnly Property DisplayCaretCharacterColumn As Integer
    End Class

    Public Class SmartIndentEventArgs
        Inherits EventArgs
        Public Property IndentAmount As Integer
    End Class

    Public Class EditorTrigger
        Public Property Key As String
    End Class

    Public Class TriggerEventArgs
        Inherits EventArgs
        Public Property Trigger As EditorTrigger
    End Class

    Public Class EditorHitTestResult
        Public Property Target As SyntaxEditorHitTestTarget
        Public Property Token As IToken
        Public Property DisplayLineIndex As Integer
    End Class

    Public Class EditorViewMouseEventArgs
        Inherits MouseEventArgs
        Public Sub New(e As MouseEventArgs, hit As EditorHitTestResult)
            MyBase.New(e.Button, e.Clicks, e.X, e.Y, e.Delta)
            HitTestResult = hit
        End Sub
        Public ReadOnly Property HitTestResult As EditorHitTestResult
        Public Property Cancel As Boolean
        Public Property ToolTipText As String
    End Class

#End Region

#Region "Editor"

    Public Class ColumnGuide
        Public Sub New(valueType As ColumnGuideValueType, value As Integer, color As Color)
            Me.ValueType = valueType
            Me.Value = value
            Me.Color = color
        End Sub
        Public ReadOnly Property ValueType As ColumnGuideValueType
        Public ReadOnly Property Value As Integer
        Public ReadOnly Property Color As Color
    End Class

    Public Class Caret
        Private ReadOnly editor As SyntaxEditor
        Friend Sub New(editor As SyntaxEditor)
            Me.editor = editor
        End Sub
        Public Property Offset As Integer
            Get
                Return editor.Box.SelectionStart + editor.Box.SelectionLength
            End Get
            Set(value As Integer)
                editor.SelectedView.Selection.SelectRange(New TextRange(value, value))
            End Set
        End Property
        Public ReadOnly Property DocumentPosition As DocumentPosition
            Get
                Return editor.Document.OffsetToPosition(Offset)
            End Get
        End Property
    End Class

    Public Class Selection
        Private ReadOnly editor As SyntaxEditor
        Friend Sub New(editor As SyntaxEditor)
            Me.editor = editor
        End Sub
        Public Property StartOffset As Integer
            Get
                Return editor.Box.SelectionStart
            End Get
            Set(value As Integer)
                SelectRange(New TextRange(value, EndOffset))
            End Set
        End Property
        Public ReadOnly Property EndOffset As Integer
            Get
                Return editor.Box.SelectionStart + editor.Box.SelectionLength
            End Get
        End Property
        Public ReadOnly Property FirstOffset As Integer
            Get
                Return editor.Box.SelectionStart
            End Get
        End Property
        Public ReadOnly Property Length As Integer
            Get
                Return editor.Box.SelectionLength
            End Get
        End Property
        Public ReadOnly Property TextRange As TextRange
            Get
                Return New TextRange(StartOffset, EndOffset)
            End Get
        End Property
        Public Sub SelectRange(range As TextRange)
            Dim len As Integer = editor.Box.TextLength
            Dim a As Integer = Math.Max(0, Math.Min(len, Math.Min(range.StartOffset, range.EndOffset)))
            Dim b As Integer = Math.Max(0, Math.Min(len, Math.Max(range.StartOffset, range.EndOffset)))
            editor.Box.Select(a, b - a)
            editor.Box.ScrollToCaret()
            editor.CheckSelection()
        End Sub
    End Class

    Public Class IncrementalSearchState
        Public Property FindText As String = ""
        Public Property SearchUp As Boolean
        ' Incremental search is not offered by this editor.
        Public Sub PerformSearch(searchUp As Boolean)
            Me.SearchUp = searchUp
        End Sub
    End Class

    Public Class EditorViewFindReplace
        Public ReadOnly Property IncrementalSearch As New IncrementalSearchState
    End Class

    ' The editing commands of the view, done on the document text and the text box selection.
    Public Class EditorView
        Private ReadOnly editor As SyntaxEditor
        Friend Sub New(editor As SyntaxEditor)
            Me.editor = editor
            Selection = New Selection(editor)
        End Sub
        Public ReadOnly Property Selection As Selection
        Public ReadOnly Property FindReplace As New EditorViewFindReplace

        Private ReadOnly Property Doc As Document
            Get
                Return editor.Document
            End Get
        End Property

        Public ReadOnly Property CurrentDocumentLine As DocumentLine
            Get
                Return Doc.Lines(editor.Caret.DocumentPosition.Line)
            End Get
        End Property

        Public Property SelectedText As String
            Get
                Return editor.Box.SelectedText
            End Get
            Set(value As String)
                InsertText(value, "Replace")
            End Set
        End Property

        ' Replaces a range as one undo step and selects [selStart, selStart + selLength).
        Friend Sub Replace(start As Integer, length As Integer, text As String, undoName As String, selStart As Integer, selLength As Integer, Optional merge As Boolean = False)
            If Doc.ReadOnly Then Return
            Doc.SetText(Doc.Text.Remove(start, length).Insert(start, text), undoName, selStart, merge)
            Selection.SelectRange(New TextRange(selStart, selStart + selLength))
        End Sub

        Friend Sub InsertText(text As String, undoName As String, Optional merge As Boolean = False)
            text = Regex.Replace(text, "\r\n|\r|\n", vbCrLf)
            Replace(Selection.FirstOffset, Selection.Length, text, undoName, Selection.FirstOffset + text.Length, 0, merge)
        End Sub

        ' Rewrites the whole lines touched by the selection and selects them.
        Private Sub EditLines(undoName As String, edit As Func(Of String(), IEnumerable(Of String)))
            Dim first As Integer = Doc.OffsetToPosition(Selection.FirstOffset).Line
            Dim lastPos As DocumentPosition = Doc.OffsetToPosition(Selection.EndOffset)
            Dim last As Integer = If(lastPos.Line > first AndAlso lastPos.Character = 0, lastPos.Line - 1, lastPos.Line)
            Dim s As Integer = Doc.LineStart(first), e As Integer = Doc.LineStart(last) + Doc.LineLength(last)
            Dim result As String = String.Join(vbCrLf, edit(Doc.GetSubstring(s, e - s).Split({vbCrLf}, StringSplitOptions.None)))
            Replace(s, e - s, result, undoName, s, result.Length)
        End Sub

        Private Sub EditSelection(undoName As String, edit As Func(Of String, String))
            If Selection.Length = 0 Then Return
            Replace(Selection.FirstOffset, Selection.Length, edit(SelectedText), undoName, Selection.FirstOffset, Selection.Length)
        End Sub

        Public Sub Indent()
            EditLines("Indent", Function(ls) ls.Select(Function(l) vbTab & l))
        End Sub

        Public Sub Outdent()
            EditLines("Outdent", Function(ls) ls.Select(Function(l) Regex.Replace(l, "^(\t| {1,4})", "")))
        End Sub

        Public Sub CommentLines()
            Dim d As String = Doc.Language.LineCommentDelimiter
            If d Is Nothing Then Return
            EditLines("Comment Lines", Function(ls) ls.Select(Function(l) If(l.Trim() = "", l, d & l)))
        End Sub

        Public Sub UncommentLines()
            Dim d As String = Doc.Language.LineCommentDelimiter
            If d Is Nothing Then Return
            EditLines("Uncomment Lines", Function(ls) ls.Select(Function(l) Regex.Replace(l, "^(\s*)" & Regex.Escape(d), "$1")))
        End Sub

        Public Sub ConvertTabsToSpaces()
            EditSelection("Convert Tabs To Spaces", Function(t) t.Replace(vbTab, "    "))
        End Sub

        Public Sub ConvertSpacesToTabs()
            EditSelection("Convert Spaces To Tabs", Function(t) t.Replace("    ", vbTab))
        End Sub

        Public Sub TabifySelectedLines()
            EditLines("Tabify", Function(ls) ls.Select(Function(l) Regex.Replace(l, "^[ \t]+", Function(m) m.Value.Replace("    ", vbTab))))
        End Sub

        Public Sub UntabifySelectedLines()
            EditLines("Untabify", Function(ls) ls.Select(Function(l) Regex.Replace(l, "^[ \t]+", Function(m) m.Value.Replace(vbTab, "    "))))
        End Sub

        ' Normal casing capitalizes each word.
        Public Sub ChangeCharacterCasing(casing As CharacterCasing)
            EditSelection("Change Case", Function(t) If(casing = CharacterCasing.Upper, t.ToUpper(), If(casing = CharacterCasing.Lower, t.ToLower(), Regex.Replace(t.ToLower(), "\b\w", Function(m) m.Value.ToUpper()))))
        End Sub

        Public Sub ToggleCharacterCasing()
            EditSelection("Toggle Case", Function(t) New String(t.Select(Function(c) If(Char.IsUpper(c), Char.ToLower(c), Char.ToUpper(c))).ToArray()))
        End Sub

        Public Sub DeleteHorizontalWhitespace()
            If Selection.Length > 0 Then
                EditSelection("Delete Whitespace", Function(x) Regex.Replace(x, "[ \t]+", ""))
                Return
            End If
            Dim t As String = Doc.Text, s As Integer = editor.Caret.Offset, e As Integer = s
            While s > 0 AndAlso (t(s - 1) = " "c OrElse t(s - 1) = vbTab) : s -= 1 : End While
            While e < t.Length AndAlso (t(e) = " "c OrElse t(e) = vbTab) : e += 1 : End While
            If e > s Then Replace(s, e - s, "", "Delete Whitespace", s, 0)
        End Sub

        Public Sub TrimTrailingWhitespace()
            EditLines("Trim Trailing Whitespace", Function(ls) ls.Select(Function(l) l.TrimEnd(" "c, CChar(vbTab))))
        End Sub

        Public Sub DeleteBlankLines()
            EditLines("Delete Blank Lines", Function(ls) ls.Where(Function(l) l.Trim() <> ""))
        End Sub

        Public Sub DeleteLine()
            Dim first As Integer = Doc.OffsetToPosition(Selection.FirstOffset).Line, last As Integer = Doc.OffsetToPosition(Selection.EndOffset).Line
            Dim s As Integer = Doc.LineStart(first)
            Dim e As Integer = If(last + 1 < Doc.LineCount, Doc.LineStart(last + 1), Doc.Text.Length)
            If e = Doc.Text.Length AndAlso s >= 2 Then s -= 2
            Replace(s, e - s, "", "Delete Line", Math.Min(Doc.LineStart(first), Doc.Text.Length - (e - s)), 0)
        End Sub

        Public Sub DuplicateLine()
            Dim line As DocumentLine = CurrentDocumentLine
            Dim text As String = Doc.GetSubstring(line.StartOffset, line.Length)
            Replace(line.StartOffset + line.Length, 0, vbCrLf & text, "Duplicate Line", editor.Caret.Offset + text.Length + 2, 0)
        End Sub

        ' Swaps the caret line with the next one.
        Public Sub TransposeLines()
            Dim i As Integer = editor.Caret.DocumentPosition.Line
            If i + 1 >= Doc.LineCount Then Return
            Dim a As String = Doc.GetSubstring(Doc.LineStart(i), Doc.LineLength(i)), b As String = Doc.GetSubstring(Doc.LineStart(i + 1), Doc.LineLength(i + 1))
            Replace(Doc.LineStart(i), a.Length + 2 + b.Length, b & vbCrLf & a, "Transpose Lines", Doc.LineStart(i) + b.Length + 2, 0)
        End Sub

        Public Sub TransposeWords()
            Dim t As String = Doc.Text, s As Integer = editor.Caret.Offset
            While s > 0 AndAlso (Char.IsLetterOrDigit(t(s - 1)) OrElse t(s - 1) = "_"c) : s -= 1 : End While
            Dim m As Match = New Regex("\G(\w+)([^\w\r\n]+)(\w+)").Match(t, s)
            If m.Success Then Replace(m.Index, m.Length, m.Groups(3).Value & m.Groups(2).Value & m.Groups(1).Value, "Transpose Words", m.Index + m.Length, 0)
        End Sub

        Public Sub TransposeCharacters()
            Dim t As String = Doc.Text, c As Integer = editor.Caret.Offset
            If c >= t.Length OrElse t(c) = vbCr Then c -= 1
            If c < 1 OrElse t(c) = vbCr OrElse t(c) = vbLf OrElse t(c - 1) = vbCr OrElse t(c - 1) = vbLf Then Return
            Replace(c - 1, 2, t(c) & t(c - 1), "Transpose Characters", c + 1, 0)
        End Sub

        Public Sub CopyToClipboard()
            If Selection.Length > 0 Then Clipboard.SetText(SelectedText)
        End Sub

        Public Sub CopyAndAppendToClipboard()
            If Selection.Length > 0 Then Clipboard.SetText(Clipboard.GetText() & SelectedText)
        End Sub

        Public Sub CutToClipboard()
            If Selection.Length = 0 OrElse Doc.ReadOnly Then Return
            CopyToClipboard()
            InsertText("", "Cut")
        End Sub

        Public Sub CutAndAppendToClipboard()
            If Selection.Length = 0 OrElse Doc.ReadOnly Then Return
            CopyAndAppendToClipboard()
            InsertText("", "Cut")
        End Sub

        Public Sub PasteFromClipboard()
            Dim data As IDataObject = Clipboard.GetDataObject()
            If data Is Nothing OrElse Not (Clipboard.ContainsText() OrElse data.GetDataPresent(DataFormats.FileDrop)) Then Return
            editor.InsertFromPasteDragDrop(PasteDragDropSource.Paste, Clipboard.GetText(), data)
        End Sub

        Public Sub Delete()
            If Selection.Length > 0 Then
                InsertText("", "Delete")
            ElseIf editor.Caret.Offset < Doc.Text.Length Then
                Dim c As Integer = editor.Caret.Offset
                Replace(c, If(Doc.Text(c) = vbCr, 2, 1), "", "Delete", c, 0)
            End If
        End Sub

        Public Sub InsertFile(path As String)
            InsertText(File.ReadAllText(path), "Insert File")
        End Sub

        Public Sub GoToLine(line As Integer, character As Integer)
            editor.Caret.Offset = Doc.PositionToOffset(New DocumentPosition(line, character))
        End Sub

        Public Sub EnsureVisible(offset As Integer, center As Boolean)
            ' The offset and center arguments are ignored here. This stub only scrolls the text
            ' box to its current caret, whereas the real view scrolls the given offset into view.
            editor.Box.ScrollToCaret()
        End Sub

        Public Sub GotoNextLineIndicator(name As String)
            GotoLineIndicator(name, 1)
        End Sub

        Public Sub GotoPreviousLineIndicator(name As String)
            GotoLineIndicator(name, -1)
        End Sub

        Private Sub GotoLineIndicator(name As String, direction As Integer)
            Dim lines = Doc.LineIndicators.Items.Where(Function(i) i.Name = name AndAlso i.CanNavigateTo).Select(Function(i) i.Line * direction).OrderBy(Function(l) l).ToList()
            If lines.Count = 0 Then Return
            Dim cur As Integer = editor.Caret.DocumentPosition.Line * direction
            GoToLine(lines.Where(Function(l) l > cur).DefaultIfEmpty(lines(0)).First() * direction, 0)
        End Sub

        Public Function CreateOutliningNodeFromSelection(parent As OutliningNode) As OutliningNode
            ' This stub always returns Nothing and adds no node, whereas the real view creates an
            ' outlining node covering the selection.
            Return Nothing
        End Function

        ''' <summary>
        ''' The body is empty, so the command is never run here, unlike the real view, which
        ''' executes the edit command it is given.
        ''' </summary>
        Public Sub RaiseEditCommand(command As Commands.EditCommand)
        End Sub

        Public Function GetTextStatisticsForSelectedText() As TextStatistics
            Return New TextStatistics(SelectedText)
        End Function

        Public Function GetCurrentLanguageForContext() As SyntaxLanguage
            Return Doc.Language
        End Function
    End Class

    Public Class SyntaxEditor
        Inherits Control

        Friend WithEvents Box As New TextBox With {.Multiline = True, .AcceptsTab = True, .AcceptsReturn = True, .WordWrap = False,
            .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .MaxLength = 0, .HideSelection = False}
        Private WithEvents outliningTimer As New System.Windows.Forms.Timer With {.Interval = 300}
        Private _document As Document
        Private updating, breakUndo, _overwrite As Boolean
        Private typed As Char?
        Private selStart As Integer = -1, selLength As Integer = -1
        Private pageSettings As PageSettings

        Public Event AutoReplacePerformed As EventHandler(Of AutoReplaceEventArgs)
        Public Event CodeSnippetActivating As EventHandler(Of CodeSnippetEventArgs)
        Public Event CodeSnippetDeactivated As EventHandler(Of CodeSnippetEventArgs)
        Public Event CodeSnippetFieldActivated As EventHandler(Of CodeSnippetFieldEventArgs)
        Public Event CodeSnippetFieldDeactivating As EventHandler(Of CodeSnippetFieldEventArgs)
        Public Event CodeSnippetFieldModified As EventHandler(Of CodeSnippetFieldEventArgs)
        Public Event ContextMenuRequested As EventHandler(Of ContextMenuRequestEventArgs)
        Public Event CutCopyDrag As EventHandler(Of CutCopyDragEventArgs)
        Public Event DocumentIndicatorAdded As EventHandler(Of IndicatorEventArgs)
        Public Event DocumentIndicatorRemoved As EventHandler(Of IndicatorEventArgs)
        Public Event DocumentIndicatorResized As EventHandler(Of IndicatorEventArgs)
        Public Event DocumentModifiedChanged As EventHandler
        Public Event DocumentSyntaxLanguageLoaded As EventHandler(Of SyntaxLanguageEventArgs)
        Public Event DocumentTextChanged As EventHandler(Of DocumentModificationEventArgs)
        Public Event DocumentAutomaticOutliningComplete As EventHandler(Of DocumentModificationEventArgs)
        Public Event DocumentUndoRedoStateChanged As EventHandler(Of UndoRedoStateChangedEventArgs)
        Public Event IncrementalSearch As EventHandler(Of IncrementalSearchEventArgs)
        Public Event IntelliPromptMemberListClosing As EventHandler(Of CancelEventArgs)
        Public Event IntelliPromptMemberListSelectedItemChanged As EventHandler
        Public Event IntelliPromptSmartTagClicked As EventHandler
        Public Event KeyTyped As EventHandler(Of KeyTypedEventArgs)
        Public Event KeyTyping As EventHandler(Of KeyTypingEventArgs)
        Public Event MacroRecordingStateChanged As EventHandler
        Public Event OverwriteModeChanged As EventHandler
        Public Event PasteDragDrop As EventHandler(Of PasteDragDropEventArgs)
        Public Event SelectedViewChanged As EventHandler
        Public Event SelectionChanged As EventHandler(Of SelectionEventArgs)
        Public Event SmartIndent As EventHandler(Of SmartIndentEventArgs)
        Public Event TokenMouseEnter As EventHandler(Of EditorViewMouseEventArgs)
        Public Event TokenMouseLeave As EventHandler(Of EditorViewMouseEventArgs)
        Public Event TriggerActivated As EventHandler(Of TriggerEventArgs)
        Public Event UserInterfaceUpdate As EventHandler
        Public Event ViewMouseDown As EventHandler(Of EditorViewMouseEventArgs)
        Public Event ViewMouseHover As EventHandler(Of EditorViewMouseEventArgs)
        Public Event ViewSplitAdded As EventHandler(Of SyntaxEditorSplitEventArgs)
        Public Event ViewSplitMoved As EventHandler(Of SyntaxEditorSplitEventArgs)
        Public Event ViewSplitRemoved As EventHandler(Of SyntaxEditorSplitEventArgs)

        Public Sub New()
            Controls.Add(Box)
            Font = New Font(FontFamily.GenericMonospace, 10)
            BackColor = SystemColors.Window
            Caret = New Caret(Me)
            SelectedView = New EditorView(Me)
            IntelliPrompt = New EditorIntelliPrompt(Me)
            Document = New Document()
        End Sub

        Public Shared ReadOnly Property ReflectionImageList As New ImageList
        Public ReadOnly Property Caret As Caret
        Public ReadOnly Property SelectedView As EditorView
        Public ReadOnly Property IntelliPrompt As EditorIntelliPrompt
        Public ReadOnly Property MacroRecording As New MacroRecording
        Public ReadOnly Property ColumnGuides As New List(Of ColumnGuide)
        Public Property BracketHighlightingVisible As Boolean
        Public Property LineNumberMarginVisible As Boolean
        Public Property IndentationGuidesVisible As Boolean
        Public Property WhitespaceLineEndsVisible As Boolean
        Public Property WhitespaceSpacesVisible As Boolean
        Public Property WhitespaceTabsVisible As Boolean
        Public Property CurrentLineHighlightingVisible As Boolean
        Public Property SplitType As SyntaxEditorSplitType
        ' Views are never split; the positions are only kept.
        Public Property HorizontalSplitPosition As Integer
        Public Property VerticalSplitPosition As Integer

        Public Property HasHorizontalSplit As Boolean
            Get
                Return HorizontalSplitPosition > 0
            End Get
            Set(value As Boolean)
                HorizontalSplitPosition = If(value, Math.Max(1, Height \ 2), 0)
            End Set
        End Property

        Public Property HasVerticalSplit As Boolean
            Get
                Return VerticalSplitPosition > 0
            End Get
            Set(value As Boolean)
                VerticalSplitPosition = If(value, Math.Max(1, Width \ 2), 0)
            End Set
        End Property

        ''' <summary>
        ''' This stub returns the TextBox itself, whereas the real editor returns its renderer
        ''' object.
        ''' </summary>
        Public ReadOnly Property RendererResolved As Object
            Get
                Return Box
            End Get
        End Property

        Public Property Document As Document
            Get
                Return _document
            End Get
            Set(value As Document)
                If _document IsNot Nothing Then _document.Editor = Nothing
                _document = value
                value.Editor = Me
                SyncReadOnly()
                If value.Text <> Box.Text Then DocumentChanged(0)
            End Set
        End Property

        Public Property OverwriteMode As Boolean
            Get
                Return _overwrite
            End Get
            Set(value As Boolean)
                If value = _overwrite Then Return
                _overwrite = value
                RaiseEvent OverwriteModeChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Overrides Property AllowDrop As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
            Set(value As Boolean)
                MyBase.AllowDrop = value
                Box.AllowDrop = value
            End Set
        End Property

        Public Shadows Function Focus() As Boolean
            Return Box.Focus()
        End Function

        Protected Overrides Sub OnBackColorChanged(e As EventArgs)
            MyBase.OnBackColorChanged(e)
            Box.BackColor = BackColor
        End Sub

        Protected Overrides Sub OnForeColorChanged(e As EventArgs)
            MyBase.OnForeColorChanged(e)
            Box.ForeColor = ForeColor
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then outliningTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Public Sub SuspendPainting()
            ' In WinForms, SuspendLayout only defers layout and does not stop painting, so the
            ' text box keeps repainting here, unlike the real editor, which stops painting until
            ' ResumePainting.
            Box.SuspendLayout()
        End Sub

        Public Sub ResumePainting()
            Box.ResumeLayout()
            Box.Invalidate()
        End Sub

        Public Sub RefreshOutlining(Optional range As TextRange = Nothing)
            Invalidate(True)
        End Sub

        Public Sub ShowAboutForm()
            ' This stub shows a plain message box, whereas the real editor opens its own About
            ' form.
            MessageBox.Show(FindForm(), "Plain-text script editor.", "About")
        End Sub

#Region "Printing"

        Private Function CreatePrintDocument() As PrintDocument
            Dim pd As New PrintDocument With {.DocumentName = If(_document.Filename, "Script")}
            If pageSettings IsNot Nothing Then pd.DefaultPageSettings = pageSettings
            Dim lines As String() = _document.Text.Split({vbCrLf}, StringSplitOptions.None)
            Dim index As Integer = 0
            AddHandler pd.BeginPrint, Sub() index = 0
            AddHandler pd.PrintPage,
                Sub(s As Object, e As PrintPageEventArgs)
                    Dim y As Single = e.MarginBounds.Top, h As Single = Font.GetHeight(e.Graphics)
                    While index < lines.Length AndAlso y + h <= e.MarginBounds.Bottom
                        e.Graphics.DrawString(lines(index).Replace(vbTab, "    "), Font, Brushes.Black, e.MarginBounds.Left, y)
                        y += h
                        index += 1
                    End While
                    e.HasMorePages = index < lines.Length
                End Sub
            Return pd
        End Function

        Public Sub Print(showDialog As Boolean)
            Using pd As PrintDocument = CreatePrintDocument()
                If showDialog Then
                    Using dlg As New PrintDialog With {.Document = pd, .UseEXDialog = True}
                        If dlg.ShowDialog(FindForm()) <> DialogResult.OK Then Return
                    End Using
                End If
                pd.Print()
            End Using
        End Sub

        Public Sub PrintPreview()
            Using pd As PrintDocument = CreatePrintDocument(), dlg As New PrintPreviewDialog With {.Document = pd}
                dlg.ShowDialog(FindForm())
            End Using
        End Sub

        Public Sub ShowPageSetupForm(owner As IWin32Window)
            If pageSettings Is Nothing Then pageSettings = New PageSettings()
            Using dlg As New PageSetupDialog With {.PageSettings = pageSettings}
                dlg.ShowDialog(owner)
            End Using
        End Sub

#End Region

#Region "Document and text box synchronisation"

        Friend Sub SyncReadOnly()
            Box.ReadOnly = _document.ReadOnly
            Box.BackColor = BackColor
        End Sub

        Friend Sub RaiseModifiedChanged()
            RaiseEvent DocumentModifiedChanged(Me, EventArgs.Empty)
        End Sub

        Friend Sub RaiseLanguageLoaded(language As SyntaxLanguage)
            RaiseEvent DocumentSyntaxLanguageLoaded(Me, New SyntaxLanguageEventArgs(language))
        End Sub

        Friend Sub RaiseUndoRedoStateChanged(changed As Boolean)
            RaiseEvent DocumentUndoRedoStateChanged(Me, New UndoRedoStateChangedEventArgs(changed))
        End Sub

        ' Brings the text box in line with the document (replacing only the changed middle so the view keeps its place).
        Friend Sub DocumentChanged(caret As Integer)
            Dim old As String = Box.Text, nw As String = _document.Text
            If old <> nw Then
                Dim p As Integer = 0, s As Integer = 0
                While p < old.Length AndAlso p < nw.Length AndAlso old(p) = nw(p) : p += 1 : End While
                If p > 0 AndAlso old(p - 1) = vbCr Then p -= 1
                While s < old.Length - p AndAlso s < nw.Length - p AndAlso old(old.Length - 1 - s) = nw(nw.Length - 1 - s) : s += 1 : End While
                If s > 0 AndAlso nw(nw.Length - s) = vbLf Then s -= 1
                updating = True
                Box.Select(p, old.Length - p - s)
                Box.SelectedText = nw.Substring(p, nw.Length - p - s)
                updating = False
            End If
            If caret >= 0 Then Box.Select(Math.Min(caret, Box.TextLength), 0)
            If IntelliPrompt.SmartTag.ClearOnDocumentModification Then IntelliPrompt.SmartTag.Hide()
            RaiseEvent DocumentTextChanged(Me, New DocumentModificationEventArgs())
            outliningTimer.Stop()
            outliningTimer.Start()
            CheckSelection()
        End Sub

        Private Sub outliningTimer_Tick(sender As Object, e As EventArgs) Handles outliningTimer.Tick
            outliningTimer.Stop()
            If _document.Outlining.Mode = OutliningMode.Automatic Then RaiseEvent DocumentAutomaticOutliningComplete(Me, New DocumentModificationEventArgs())
        End Sub

        Friend Sub CheckSelection()
            If Box.SelectionStart = selStart AndAlso Box.SelectionLength = selLength Then Return
            selStart = Box.SelectionStart
            selLength = Box.SelectionLength
            Dim p As DocumentPosition = _document.OffsetToPosition(Caret.Offset)
            Dim column As Integer = 0
            For Each c As Char In _document.GetSubstring(_document.LineStart(p.Line), p.Character)
                column = If(c = vbTab, (column \ 4 + 1) * 4, column + 1)
            Next
            RaiseEvent SelectionChanged(Me, New SelectionEventArgs(New DocumentPosition(p.Line + 1, p.Character + 1), column + 1))
        End Sub

        Friend Sub InsertFromPasteDragDrop(source As PasteDragDropSource, text As String, data As IDataObject)
            Dim e As New PasteDragDropEventArgs(source, text, data)
            RaiseEvent PasteDragDrop(Me, e)
            If Not String.IsNullOrEmpty(e.Text) Then SelectedView.InsertText(e.Text, If(source = PasteDragDropSource.Paste, "Paste", "Drag and Drop"))
        End Sub

        Private Sub Box_TextChanged(sender As Object, e As EventArgs) Handles Box.TextChanged
            If updating Then Return
            Dim caret As Integer = Box.SelectionStart
            _document.UndoRedo.Record("Typing", _document.Text, Math.Max(0, selStart), Not breakUndo)
            breakUndo = False
            Dim text As String = Regex.Replace(Box.Text, "\r\n|\r|\n", vbCrLf)
            _document.ApplyText(text, If(text = Box.Text, -1, caret))
            If typed.HasValue Then RaiseEvent KeyTyped(Me, New KeyTypedEventArgs(typed.Value))
            typed = Nothing
        End Sub

        Private Sub Box_KeyDown(sender As Object, e As KeyEventArgs) Handles Box.KeyDown
            OnKeyDown(e)
            If e.Handled Then Return
            e.SuppressKeyPress = True
            Select Case e.KeyData
                Case Keys.Insert : OverwriteMode = Not OverwriteMode
                Case Keys.Control Or Keys.V, Keys.Shift Or Keys.Insert : SelectedView.PasteFromClipboard()
                Case Keys.Control Or Keys.X, Keys.Shift Or Keys.Delete : SelectedView.CutToClipboard()
                Case Keys.Control Or Keys.Z : _document.UndoRedo.Undo()
                Case Keys.Control Or Keys.Y : _document.UndoRedo.Redo()
                Case Keys.Control Or Keys.A : Box.SelectAll()
                Case Keys.Delete : SelectedView.Delete()
                Case Keys.Tab, Keys.Shift Or Keys.Tab
                    If Box.SelectedText.Contains(vbLf) OrElse e.Shift Then
                        If e.Shift Then SelectedView.Outdent() Else SelectedView.Indent()
                    Else
                        e.SuppressKeyPress = False
                    End If
                Case Keys.Enter
                    If _document.ReadOnly Then Return
                    Dim line As DocumentLine = SelectedView.CurrentDocumentLine
                    Dim indent As String = Regex.Match(_document.GetSubstring(line.StartOffset, line.Length), "^[ \t]*").Value
                    Dim width As Integer = indent.Replace(vbTab, "    ").Length \ 4
                    Dim args As New SmartIndentEventArgs With {.IndentAmount = width}
                    RaiseEvent SmartIndent(Me, args)
                    SelectedView.InsertText(vbCrLf & If(args.IndentAmount = width, indent, New String(" "c, Math.Max(0, args.IndentAmount) * 4)), "Enter")
                Case Else : e.SuppressKeyPress = False
            End Select
            CheckSelection()
        End Sub

        Private Sub Box_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Box.KeyPress
            If Char.IsControl(e.KeyChar) Then
                breakUndo = True
                Return
            End If
            Dim args As New KeyTypingEventArgs(e.KeyChar)
            RaiseEvent KeyTyping(Me, args)
            If args.Cancel Then
                e.Handled = True
                Return
            End If
            breakUndo = Not Char.IsLetterOrDigit(e.KeyChar)
            If OverwriteMode AndAlso Box.SelectionLength = 0 AndAlso Box.SelectionStart < Box.TextLength AndAlso Box.Text(Box.SelectionStart) <> vbCr Then Box.SelectionLength = 1
            typed = e.KeyChar
        End Sub

        Private Sub Box_Selection(sender As Object, e As EventArgs) Handles Box.KeyUp, Box.MouseUp
            CheckSelection()
        End Sub

        Private Sub Box_MouseDown(sender As Object, e As MouseEventArgs) Handles Box.MouseDown
            Dim offset As Integer = Box.GetCharIndexFromPosition(e.Location)
            Dim hit As New EditorHitTestResult With {.Target = SyntaxEditorHitTestTarget.TextArea, .Token = _document.Tokens.GetTokenAtOffset(offset), .DisplayLineIndex = _document.OffsetToPosition(offset).Line}
            RaiseEvent ViewMouseDown(Me, New EditorViewMouseEventArgs(e, hit))
        End Sub

        Private Sub Box_DragEnter(sender As Object, e As DragEventArgs) Handles Box.DragEnter
            e.Effect = If(e.Data.GetDataPresent(DataFormats.Text) OrElse e.Data.GetDataPresent(DataFormats.FileDrop), DragDropEffects.Copy, DragDropEffects.None)
        End Sub

        Private Sub Box_DragDrop(sender As Object, e As DragEventArgs) Handles Box.DragDrop
            Caret.Offset = Box.GetCharIndexFromPosition(Box.PointToClient(New Point(e.X, e.Y)))
            InsertFromPasteDragDrop(PasteDragDropSource.DragDrop, TryCast(e.Data.GetData(DataFormats.Text), String), e.Data)
        End Sub

#End Region

    End Class

#End Region

End Namespace

Namespace ActiproSoftware.SyntaxEditor.Commands

    Public MustInherit Class EditCommand
    End Class

    Public Class CancelMacroRecordingCommand
        Inherits EditCommand
    End Class

    Public Class PauseResumeMacroRecordingCommand
        Inherits EditCommand
    End Class

    Public Class ToggleMacroRecordingCommand
        Inherits EditCommand
    End Class

    Public Class RunMacroCommand
        Inherits EditCommand
    End Class

End Namespace

Namespace ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom

    Public MustInherit Class DotNetSyntaxLanguage
        Inherits SyntaxLanguage
        Protected Sub New(key As String, lineCommentDelimiter As String)
            MyBase.New(key, lineCommentDelimiter)
        End Sub
    End Class

    ' Keeps the references it is given (by full assembly name where it can be read).
    Public Class DotNetProjectResolver
        Implements IDisposable
        Private ReadOnly references As New List(Of String)
        Public ReadOnly Property CodeSnippetFolders As New List(Of CodeSnippetFolder)
        Public Property CachePath As String

        Public Sub AddExternalReference(path As String)
            Dim name As String = path
            Try
                name = Reflection.AssemblyName.GetAssemblyName(path).FullName
            Catch ex As Exception
            End Try
            If Not references.Contains(name) Then references.Add(name)
        End Sub

        Public Sub AddExternalReference(assembly As Reflection.Assembly)
            If Not references.Contains(assembly.FullName) Then references.Add(assembly.FullName)
        End Sub

        Public Sub AddExternalReferenceForMSCorLib()
            AddExternalReference(GetType(Object).Assembly)
        End Sub

        Public Sub AddExternalReferenceForSystemAssembly(name As String)
            If Not references.Contains(name) Then references.Add(name)
        End Sub

        Public Sub RemoveExternalReference(name As String)
            references.RemoveAll(Function(r) r = name OrElse r.StartsWith(name & ","))
        End Sub

        ''' <summary>
        ''' The body is empty, so no cached files are pruned, unlike the real resolver, which cleans
        ''' its cache at CachePath.
        ''' </summary>
        Public Sub PruneCache()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            references.Clear()
        End Sub
    End Class

    ' The type and member drop-downs need a code model; this one stays empty.
    Public Class TypeMemberDropDownList
        Inherits Control
        Public Property SyntaxEditor As SyntaxEditor
    End Class

End Namespace

Namespace ActiproSoftware.SyntaxEditor.Addons.VB
    Public Class VBSyntaxLanguage
        Inherits DotNet.Dom.DotNetSyntaxLanguage
        Public Sub New()
            MyBase.New("VB.NET", "'")
        End Sub
    End Class
End Namespace

Namespace ActiproSoftware.SyntaxEditor.Addons.CSharp
    Public Class CSharpSyntaxLanguage
        Inherits DotNet.Dom.DotNetSyntaxLanguage
        Public Sub New()
            MyBase.New("C#", "//")
        End Sub
    End Class
End Namespace

Namespace ActiproSoftware.SyntaxEditor.Addons.Xml
    Public Class XmlSyntaxLanguage
        Inherits SyntaxLanguage
        Public Sub New()
            MyBase.New("XML", Nothing)
        End Sub
    End Class

    Public Class XmlSchemaResolver
    End Class
End Namespace

Namespace ActiproSoftware.SyntaxEditor.Addons.Dynamic
    Public Class DynamicSyntaxLanguage
        Inherits SyntaxLanguage
        Public Sub New(key As String, lineCommentDelimiter As String)
            MyBase.New(key, lineCommentDelimiter)
        End Sub
    End Class
End Namespace
