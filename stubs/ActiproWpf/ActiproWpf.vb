' Stand-in for the WPF syntax editor library (ActiproSoftware.*.Wpf), which can't be had here. Compile-only.
Imports System.Windows

Namespace ActiproSoftware.Windows.Controls.SyntaxEditor
    ' Holds the text only: no view, no parser. Setting text counts as a new parse.
    Public Class SyntaxEditor
        Inherits System.Windows.Controls.Control
        Public ReadOnly Property Document As New EditorDocument
        Public ReadOnly Property ActiveView As New EditorView
        Public ReadOnly Property Caret As New EditorCaret
        Public Property IsLineNumberMarginVisible As Boolean
        Public Property IsCurrentLineHighlightingEnabled As Boolean
        Public Property AreIndentationGuidesVisible As Boolean
        Public Property IsDelimiterHighlightingEnabled As Boolean
        Public Property AreLineModificationMarksVisible As Boolean
        Public Property VerticalScrollBarVisibility As System.Windows.Controls.ScrollBarVisibility
        Public Event DocumentParseDataChanged As RoutedEventHandler
        Public Event UserInterfaceUpdate As RoutedEventHandler

        Public Sub New()
            ' DocumentParseDataChanged fires here at once on every text set, and the document's
            ' ParseData is never filled in; in Actipro the event fires only after a parser assigns
            ' new parse data.
            AddHandler Document.TextChanged, Sub() RaiseEvent DocumentParseDataChanged(Me, New RoutedEventArgs())
        End Sub

        Public Property Text As String
            Get
                Return Document.Body
            End Get
            Set(value As String)
                Document.SetText(ActiproSoftware.Text.TextChangeTypes.Typing, value, Nothing)
            End Set
        End Property

        ''' <summary>
        ''' Neither print method shows anything here, and both just return False, whereas Actipro
        ''' opens the print and print preview dialogs.
        ''' </summary>
        Public Function ShowPrintDialog() As Boolean
            Return False
        End Function

        Public Function ShowPrintPreviewDialog() As Boolean
            Return False
        End Function
    End Class

    Public Class EditorDocument
        Private _header As String = "", _footer As String = ""
        Friend Body As String = ""
        Friend Event TextChanged()
        Public Property Language As ActiproSoftware.Text.ISyntaxLanguage
        Public Property ParseData As ActiproSoftware.Text.Parsing.IParseData

        Public Sub SetHeaderAndFooterText(header As String, footer As String)
            _header = If(header, "") : _footer = If(footer, "")
        End Sub

        Public Sub SetText(changeType As ActiproSoftware.Text.TextChangeTypes, text As String, options As ActiproSoftware.Text.TextChangeOptions)
            Body = If(text, "")
            RaiseEvent TextChanged()
        End Sub

        Public ReadOnly Property CurrentSnapshot As ActiproSoftware.Text.ITextSnapshot
            Get
                Return New ActiproSoftware.Text.TextSnapshot(_header, Body, _footer)
            End Get
        End Property
    End Class

    Public Class EditorCaret
        Public Property Position As ActiproSoftware.Text.TextPosition
    End Class

    Public Class EditorView
        Public ReadOnly Property Selection As New EditorViewSelection
        Public ReadOnly Property IntelliPrompt As New IntelliPromptManager
        Public Property HighlightedResultSearchOptions As Implementation.EditorSearchOptions

        ''' <summary>
        ''' The action is ignored here and False is returned; Actipro runs the given edit action
        ''' against the view.
        ''' </summary>
        Public Function ExecuteEditAction(action As EditActions.EditAction) As Boolean
            Return False
        End Function
    End Class

    Public Class EditorViewSelection
        Public Property StartOffset As Integer
        Public Property EndOffset As Integer
        Public Property StartPosition As ActiproSoftware.Text.TextPosition
    End Class

    Public Class IntelliPromptManager
        Public Function RequestInsertSnippetSession() As Boolean
            Return False
        End Function
    End Class

    Public Class DisplayItemClassificationTypeProvider
        ''' <summary>
        ''' Registers nothing here; in Actipro this registers the default classification types and
        ''' their styles.
        ''' </summary>
        Public Sub RegisterAll()
        End Sub
    End Class
End Namespace

Namespace ActiproSoftware.Windows.Controls.SyntaxEditor.EditActions
    Public MustInherit Class EditAction
    End Class
    Public Class CommentLinesAction : Inherits EditAction : End Class
    Public Class UncommentLinesAction : Inherits EditAction : End Class
    Public Class IndentAction : Inherits EditAction : End Class
    Public Class OutdentAction : Inherits EditAction : End Class
    Public Class FormatDocumentAction : Inherits EditAction : End Class
    Public Class FormatSelectionAction : Inherits EditAction : End Class
    Public Class MakeUppercaseAction : Inherits EditAction : End Class
    Public Class MakeLowercaseAction : Inherits EditAction : End Class
    Public Class ToggleCharacterCasingAction : Inherits EditAction : End Class
    Public Class CopyAndAppendToClipboardAction : Inherits EditAction : End Class
    Public Class CutAndAppendToClipboardAction : Inherits EditAction : End Class
    Public Class ToggleOutliningExpansionAction : Inherits EditAction : End Class
    Public Class ToggleAllOutliningExpansionAction : Inherits EditAction : End Class
    Public Class StartAutomaticOutliningAction : Inherits EditAction : End Class
    Public Class StopOutliningAction : Inherits EditAction : End Class
    Public Class CollapseToDefinitionsAction : Inherits EditAction : End Class
End Namespace

Namespace ActiproSoftware.Windows.Controls.SyntaxEditor.Primitives
    Public Enum EditorSearchMode
        Find
        Replace
    End Enum

    Public Class EditorSearchView
        Inherits System.Windows.Controls.Control
        Public Property SyntaxEditor As ActiproSoftware.Windows.Controls.SyntaxEditor.SyntaxEditor
        Public Property SearchOptions As New Implementation.EditorSearchOptions
        Public Property Mode As EditorSearchMode

        Public Sub FocusFindWhatTextBox()
            ' Focuses the search view itself, whereas Actipro moves focus to its find text box.
            Focus()
        End Sub
    End Class
End Namespace

Namespace ActiproSoftware.Windows.Controls.SyntaxEditor.Implementation
    Public Class EditorSearchOptions
        Implements System.ComponentModel.INotifyPropertyChanged
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    End Class
End Namespace

Namespace ActiproSoftware.Windows.Controls.SyntaxEditor.IntelliPrompt.Implementation
    Public Enum CommonImage
        Field
        FunctionMember
        Variable
    End Enum

    Public Class CommonImageSourceProvider
        Public Sub New(image As CommonImage)
        End Sub

        ''' <summary>
        ''' This is always Nothing here, so no glyph appears; Actipro returns the image for the
        ''' chosen common image.
        ''' </summary>
        Public Function GetImageSource() As System.Windows.Media.ImageSource
            Return Nothing
        End Function
    End Class
End Namespace

Namespace ActiproSoftware.Windows.Themes
    Public Enum ThemeName
        [Default]
    End Enum

    Public Class ThemesMetroThemeCatalog
    End Class

    Public Class ThemeCatalogRegistrarBase(Of T)
        Public Shared Sub Register()
        End Sub
    End Class

    ''' <summary>
    ''' Register, BeginUpdate and EndUpdate do nothing here, and setting CurrentTheme changes no
    ''' styling, unlike Actipro, where they register theme catalogs and apply theme changes.
    ''' </summary>
    Public Class ThemeManager
        Public Shared Property CurrentTheme As String
        Public Shared Sub BeginUpdate()
        End Sub
        Public Shared Sub EndUpdate()
        End Sub
    End Class
End Namespace

Namespace ActiproSoftware.Text
    Public Enum TextChangeTypes
        Typing
    End Enum

    Public Class TextChangeOptions
        Public Property RetainSelection As Boolean
    End Class

    Public Structure TextPosition
        Public ReadOnly Line As Integer, Character As Integer
        Public Sub New(line As Integer, character As Integer)
            Me.Line = line : Me.Character = character
        End Sub
        Public ReadOnly Property DisplayLine As Integer
            Get
                Return Line + 1
            End Get
        End Property
        Public ReadOnly Property DisplayCharacter As Integer
            Get
                Return Character + 1
            End Get
        End Property
    End Structure

    Public Class TextPositionRange
        Public Property StartPosition As TextPosition
    End Class

    Public Interface ISyntaxLanguage
        Sub RegisterService(service As Object)
    End Interface

    Public Interface ITextSnapshot
        ReadOnly Property Lines As IList(Of String)
        Function GetMergedBufferReader() As ITextBufferReader
    End Interface

    Public Interface ITextBufferReader
        Function AsTextReader() As IO.TextReader
        Function GetSubstring(offset As Integer, length As Integer) As String
    End Interface

    ' Lines are the editable body's; the merged reader reads header, body and footer.
    Friend Class TextSnapshot
        Implements ITextSnapshot, ITextBufferReader
        Private ReadOnly _body As String, _merged As String

        Public Sub New(header As String, body As String, footer As String)
            _body = body : _merged = header & body & footer
        End Sub

        Public ReadOnly Property Lines As IList(Of String) Implements ITextSnapshot.Lines
            Get
                Return _body.Split({vbCrLf, vbLf}, StringSplitOptions.None)
            End Get
        End Property

        Public Function GetMergedBufferReader() As ITextBufferReader Implements ITextSnapshot.GetMergedBufferReader
            Return Me
        End Function

        Public Function AsTextReader() As IO.TextReader Implements ITextBufferReader.AsTextReader
            Return New IO.StringReader(_merged)
        End Function

        Public Function GetSubstring(offset As Integer, length As Integer) As String Implements ITextBufferReader.GetSubstring
            Return _merged.Substring(offset, length)
        End Function
    End Class
End Namespace

Namespace ActiproSoftware.Text.Parsing
    Public Interface IAstNode
        ReadOnly Property Id As Integer
        ReadOnly Property StartOffset As Integer?
        ReadOnly Property EndOffset As Integer?
        ReadOnly Property HasChildren As Boolean
        ReadOnly Property Children As IEnumerable(Of IAstNode)
    End Interface

    Public Interface IParseData
    End Interface

    Public Interface IParseError
        ReadOnly Property PositionRange As ActiproSoftware.Text.TextPositionRange
        ReadOnly Property Description As String
    End Interface

    Public Interface IParseRequestDispatcher
        Inherits IDisposable
    End Interface

    Public Class AmbientParseRequestDispatcherProvider
        Public Shared Property Dispatcher As IParseRequestDispatcher
    End Class
End Namespace

Namespace ActiproSoftware.Text.Parsing.Implementation
    Public Class ThreadedParseRequestDispatcher
        Implements ActiproSoftware.Text.Parsing.IParseRequestDispatcher
        ''' <summary>
        ''' Dispose does nothing here; Actipro's threaded dispatcher stops its parse worker threads.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace

Namespace ActiproSoftware.Text.Tagging.Implementation
    Public Class TextViewTaggerProvider(Of T)
        Public Sub New(taggerType As Type)
        End Sub
    End Class
End Namespace

Namespace ActiproSoftware.Text.Languages.JavaScript.Implementation
    Public Class JavaScriptSyntaxLanguage
        Implements ActiproSoftware.Text.ISyntaxLanguage
        Private ReadOnly _services As New List(Of Object)
        Public Sub RegisterService(service As Object) Implements ActiproSoftware.Text.ISyntaxLanguage.RegisterService
            _services.Add(service)
        End Sub
    End Class

    Public Class JavaScriptParseData
        Implements ActiproSoftware.Text.Parsing.IParseData
        Public ReadOnly Property Errors As New List(Of ActiproSoftware.Text.Parsing.IParseError)
    End Class
End Namespace
