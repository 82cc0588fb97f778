' Stand-in for the outside library PolarSpellChecker, which can't be had here.
' Dictionary: a UTF-8 word list, one word per line. Autocorrect file: "[AutoCorrect]" lines
' "wrong=right", then "[Exceptions]" lines of words never corrected for two initial capitals.
Imports System.Drawing
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace PolarSpellChecker

    Public Class SpellChecker
        Private ReadOnly _words As New HashSet(Of String)(StringComparer.Ordinal)
        Private ReadOnly _autoCorrect As New Dictionary(Of String, String)(StringComparer.Ordinal)
        Private ReadOnly _exceptions As New HashSet(Of String)(StringComparer.Ordinal)
        Private _linked As SpellCheckRichText
        Private _lastWord As String
        Private _lastSuggestions As New List(Of String)

        ' The checker that last opened a dictionary; SpellCheckForm uses it.
        Friend Shared Current As SpellChecker

        Public Property UnderlineCurrentlyTypedWord As Boolean
        Public Property IgnoreWordsInUppercase As Boolean
        Public Property IgnoreInternetAndFileAdresses As Boolean
        Public Property IgnoreWordsWithNumbers As Boolean
        Public Property AutoCorrectTextAsYouType As Boolean
        Public Property CorrectTwoInitCaps As Boolean
        Public Property CapitalizeSentence As Boolean
        Public Property CorrectCapsLock As Boolean
        Public Property AutoAddWordsToExceptionList As Boolean

        Public Property LinkedTextControl As SpellCheckRichText
            Get
                Return _linked
            End Get
            Set(value As SpellCheckRichText)
                If _linked IsNot Nothing Then _linked.Checker = Nothing
                _linked = value
                If value IsNot Nothing Then value.Checker = Me
            End Set
        End Property

        Public Sub OpenDictionary(file As String)
            Dim lines() As String = IO.File.ReadAllLines(file)
            _words.Clear()
            For Each l As String In lines
                If l.Trim() <> "" Then _words.Add(l.Trim())
            Next
            Current = Me
        End Sub

        Public Sub InitializeAutoCorrection(file As String)
            Dim section As String = ""
            For Each l As String In IO.File.ReadAllLines(file)
                l = l.Trim()
                If l.StartsWith("[") Then
                    section = l
                ElseIf l <> "" AndAlso section = "[AutoCorrect]" AndAlso l.IndexOf("="c) > 0 Then
                    _autoCorrect(l.Substring(0, l.IndexOf("="c))) = l.Substring(l.IndexOf("="c) + 1)
                ElseIf l <> "" AndAlso section = "[Exceptions]" Then
                    _exceptions.Add(l)
                End If
            Next
        End Sub

        Public Sub SaveInitializationFile(file As String)
            Dim lines As New List(Of String) From {"[AutoCorrect]"}
            For Each kv In _autoCorrect
                lines.Add(kv.Key & "=" & kv.Value)
            Next
            lines.Add("[Exceptions]")
            lines.AddRange(_exceptions)
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)))
            IO.File.WriteAllLines(file, lines)
        End Sub

        ' True when the word (punctuation at its ends is ignored) is not accepted.
        Public Function IsMisspelled(token As String) As Boolean
            If IgnoreInternetAndFileAdresses AndAlso Regex.IsMatch(token, "://|^www\.|@|[\\/]|\w\.\w{2,4}$") Then Return False
            Dim w As String = Core(token)
            If w = "" Then Return False
            If IgnoreWordsWithNumbers AndAlso Regex.IsMatch(w, "\d") Then Return False
            If Not Regex.IsMatch(w, "[^\W\d_]") Then Return False
            If IgnoreWordsInUppercase AndAlso w.Length > 1 AndAlso w = w.ToUpperInvariant() Then Return False
            Dim lower As String = w.ToLowerInvariant(), cap As String = Char.ToUpperInvariant(w(0)) & lower.Substring(1)
            Return Not (_words.Contains(w) OrElse ((w = cap OrElse w = w.ToUpperInvariant()) AndAlso (_words.Contains(lower) OrElse _words.Contains(cap))))
        End Function

        Private Shared Function Core(token As String) As String
            Return Regex.Match(token, "^\W*(.*?)\W*$", RegexOptions.Singleline).Groups(1).Value
        End Function

        ' Dictionary words within edit distance 2, closest first; a capital first letter is kept,
        ' and punctuation around the word stays around each suggestion.
        Public Function GetSuggestionCount(word As String) As Integer
            _lastWord = word
            _lastSuggestions = New List(Of String)
            Dim w As String = Core(word)
            If w = "" OrElse Not IsMisspelled(word) Then Return 0
            Dim lw As String = w.ToLowerInvariant()
            Dim found As New List(Of KeyValuePair(Of Integer, String))
            For Each d As String In _words
                If Math.Abs(d.Length - lw.Length) <= 2 Then
                    Dim dist As Integer = Distance(lw, d.ToLowerInvariant())
                    If dist <= 2 Then found.Add(New KeyValuePair(Of Integer, String)(dist, d))
                End If
            Next
            found.Sort(Function(a, b) If(a.Key <> b.Key, a.Key.CompareTo(b.Key), String.CompareOrdinal(a.Value, b.Value)))
            Dim i As Integer = word.IndexOf(w, StringComparison.Ordinal)
            For Each kv In found.Take(10)
                Dim s As String = kv.Value
                If Char.IsUpper(w(0)) Then s = Char.ToUpper(s(0)) & s.Substring(1)
                _lastSuggestions.Add(word.Substring(0, i) & s & word.Substring(i + w.Length))
            Next
            Return _lastSuggestions.Count
        End Function

        Public Function GetSuggestion(word As String, index As Integer) As String
            If word <> _lastWord Then GetSuggestionCount(word)
            Return _lastSuggestions(index - 1)
        End Function

        ' Optimal string alignment distance (adjacent transpositions count 1).
        Private Shared Function Distance(a As String, b As String) As Integer
            Dim d(a.Length, b.Length) As Integer
            For i As Integer = 0 To a.Length : d(i, 0) = i : Next
            For j As Integer = 0 To b.Length : d(0, j) = j : Next
            For i As Integer = 1 To a.Length
                For j As Integer = 1 To b.Length
                    Dim cost As Integer = If(a(i - 1) = b(j - 1), 0, 1)
                    d(i, j) = Math.Min(Math.Min(d(i - 1, j) + 1, d(i, j - 1) + 1), d(i - 1, j - 1) + cost)
                    If i > 1 AndAlso j > 1 AndAlso a(i - 1) = b(j - 2) AndAlso a(i - 2) = b(j - 1) Then d(i, j) = Math.Min(d(i, j), d(i - 2, j - 2) + 1)
                Next
            Next
            Return d(a.Length, b.Length)
        End Function

        ' The corrected form of a just-typed word, by the autocorrect options.
        Friend Function AutoCorrect(word As String, sentenceStart As Boolean) As String
            Dim r As String = Nothing
            If _autoCorrect.TryGetValue(word, r) Then word = r
            If CorrectCapsLock AndAlso word.Length > 1 AndAlso Char.IsLower(word(0)) AndAlso word.Substring(1) = word.Substring(1).ToUpperInvariant() AndAlso word.Substring(1) <> word.Substring(1).ToLowerInvariant() Then
                word = Char.ToUpper(word(0)) & word.Substring(1).ToLowerInvariant()
            End If
            If CorrectTwoInitCaps AndAlso word.Length > 2 AndAlso Char.IsUpper(word(0)) AndAlso Char.IsUpper(word(1)) AndAlso word.Substring(2) = word.Substring(2).ToLowerInvariant() AndAlso Char.IsLower(word(2)) AndAlso Not _exceptions.Contains(word) Then
                word = word(0) & Char.ToLower(word(1)) & word.Substring(2)
            End If
            If CapitalizeSentence AndAlso sentenceStart AndAlso Char.IsLower(word(0)) Then word = Char.ToUpper(word(0)) & word.Substring(1)
            Return word
        End Function

        Friend Sub AddException(word As String)
            If AutoAddWordsToExceptionList Then _exceptions.Add(word)
        End Sub
    End Class

    ' A RichTextBox that, while linked to a checker, underlines the word being typed in red when it
    ' is misspelt and applies the checker's corrections as words are finished. Backspace right
    ' after a correction takes it back.
    Public Class SpellCheckRichText
        Inherits RichTextBox

        Friend Checker As SpellChecker
        Private _badStart As Integer = -1, _badLength As Integer
        Private _undoAt As Integer = -1, _undoStart As Integer, _undoOld As String, _undoNew As String

        Private Function WordBefore(pos As Integer, ByRef start As Integer) As String
            start = pos
            Do While start > 0 AndAlso (Char.IsLetterOrDigit(Text(start - 1)) OrElse Text(start - 1) = "'"c)
                start -= 1
            Loop
            Return Text.Substring(start, pos - start)
        End Function

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            Dim pos As Integer = SelectionStart
            _undoAt = -1
            If Checker IsNot Nothing AndAlso Checker.AutoCorrectTextAsYouType AndAlso SelectionLength = 0 AndAlso (Char.IsWhiteSpace(e.KeyChar) OrElse Char.IsPunctuation(e.KeyChar)) Then
                Dim start As Integer, word As String = WordBefore(pos, start)
                If word <> "" Then
                    Dim before As String = Text.Substring(0, start).TrimEnd()
                    Dim fixedWord As String = Checker.AutoCorrect(word, before = "" OrElse ".!?".IndexOf(before(before.Length - 1)) >= 0)
                    If fixedWord <> word Then
                        [Select](start, word.Length)
                        SelectedText = fixedWord
                        [Select](start + fixedWord.Length, 0)
                        _undoStart = start : _undoOld = word : _undoNew = fixedWord
                        _undoAt = start + fixedWord.Length + 1
                    End If
                End If
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.Back AndAlso _undoAt >= 0 AndAlso SelectionStart = _undoAt AndAlso SelectionLength = 0 Then
                [Select](_undoStart, _undoNew.Length)
                SelectedText = _undoOld
                [Select](_undoAt - _undoNew.Length + _undoOld.Length, 0)
                Checker?.AddException(_undoOld)
                e.SuppressKeyPress = True
            End If
            If e.KeyCode <> Keys.ShiftKey Then _undoAt = -1
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            _badStart = -1
            If Checker IsNot Nothing AndAlso Checker.UnderlineCurrentlyTypedWord AndAlso SelectionStart > 0 Then
                Dim pos As Integer = SelectionStart, start As Integer
                Do While pos < TextLength AndAlso Char.IsLetterOrDigit(Text(pos))
                    pos += 1
                Loop
                Dim word As String = WordBefore(pos, start)
                If word = "" Then word = WordBefore(SelectionStart - 1, start) : pos = start + word.Length
                If word <> "" AndAlso Checker.IsMisspelled(word) Then _badStart = start : _badLength = word.Length
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub WndProc(ByRef m As Message)
            MyBase.WndProc(m)
            If m.Msg = &HF AndAlso _badStart >= 0 AndAlso _badStart + _badLength <= TextLength Then
                Dim p1 As Point = GetPositionFromCharIndex(_badStart)
                Dim p2 As Point = GetPositionFromCharIndex(_badStart + _badLength - 1)
                Dim f As Font = If(SelectionFont, Font)
                p2.X += TextRenderer.MeasureText(Text(_badStart + _badLength - 1).ToString(), f, Size.Empty, TextFormatFlags.NoPadding).Width
                Dim y As Integer = p1.Y + f.Height
                Dim pts As New List(Of Point)
                For x As Integer = p1.X To Math.Max(p1.X + 2, p2.X) Step 2
                    pts.Add(New Point(x, y + If((x - p1.X) Mod 4 = 0, 0, 2)))
                Next
                Using g As Graphics = CreateGraphics()
                    g.DrawLines(Pens.Red, pts.ToArray())
                End Using
            End If
        End Sub
    End Class

End Namespace

Namespace Polar.MiForms.Tools.SpellChecker

    ' Spell-checks the comments and string literals of a script editor's text (any control with a
    ' Text property), or every word of a text box's text, asking about each misspelt word with the
    ' checker's suggestions. Words ignored with Ignore All stay ignored for the dialog's life.
    Public Class SpellCheckForm
        Inherits Form

        Private ReadOnly _editor As Object
        Private ReadOnly _ignored As New HashSet(Of String)
        Private ReadOnly _lblWord As New Label With {.Location = New Point(10, 10), .AutoSize = True}
        Private ReadOnly _txtChange As New TextBox With {.Location = New Point(10, 32), .Width = 220}
        Private ReadOnly _lstSuggest As New ListBox With {.Location = New Point(10, 60), .Size = New Size(220, 120)}
        Private _answer As String

        Public Sub New(editor As Object)
            _editor = editor
            Text = "Spelling"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False : MaximizeBox = False
            ClientSize = New Size(340, 190)
            Controls.AddRange(New Control() {_lblWord, _txtChange, _lstSuggest})
            Dim y As Integer = 30
            For Each name As String In {"Change", "Ignore", "Ignore All", "Cancel"}
                Dim b As New Button With {.Text = name, .Location = New Point(245, y), .Width = 85}
                AddHandler b.Click, Sub(s, e)
                                        _answer = CType(s, Button).Text
                                        DialogResult = DialogResult.OK
                                    End Sub
                Controls.Add(b)
                y += 32
            Next
            AddHandler _lstSuggest.SelectedIndexChanged, Sub() If _lstSuggest.SelectedItem IsNot Nothing Then _txtChange.Text = CStr(_lstSuggest.SelectedItem)
        End Sub

        ' False when the user cancelled.
        Public Function CheckSpelling() As Boolean
            Dim checker As PolarSpellChecker.SpellChecker = PolarSpellChecker.SpellChecker.Current
            If checker Is Nothing Then
                MessageBox.Show("No dictionary is open.", "Spelling")
                Return False
            End If
            Dim plain As Boolean = TypeOf _editor Is TextBoxBase
            Dim pos As Integer = 0
            Do
                Dim text As String = CStr(_editor.Text)
                Dim m As Match = Regex.Match(text.Substring(Math.Min(pos, text.Length)), If(plain, "[\s\S]+", "'[^\r\n]*|""(?:[^""]|"""")*"""))
                If Not m.Success Then Exit Do
                Dim spanStart As Integer = pos + m.Index, delta As Integer = 0
                For Each w As Match In Regex.Matches(m.Value, "[^\W\d_][\w']*")
                    Dim word As String = w.Value.Trim("'"c)
                    If word = "" OrElse _ignored.Contains(word) OrElse Not checker.IsMisspelled(word) Then Continue For
                    _lblWord.Text = "Not in dictionary: " & word
                    _txtChange.Text = word
                    _lstSuggest.Items.Clear()
                    For i As Integer = 1 To checker.GetSuggestionCount(word)
                        _lstSuggest.Items.Add(checker.GetSuggestion(word, i))
                    Next
                    _answer = "Cancel"
                    ShowDialog()
                    Select Case _answer
                        Case "Cancel"
                            Return False
                        Case "Ignore All"
                            _ignored.Add(word)
                        Case "Change"
                            If _txtChange.Text <> word Then
                                Dim at As Integer = spanStart + delta + w.Index + w.Value.IndexOf(word, StringComparison.Ordinal)
                                text = text.Substring(0, at) & _txtChange.Text & text.Substring(at + word.Length)
                                If plain Then _editor.Select(at, word.Length) : _editor.SelectedText = _txtChange.Text Else _editor.Text = text
                                delta += _txtChange.Text.Length - word.Length
                            End If
                    End Select
                Next
                pos = spanStart + m.Length + delta
            Loop
            If Not plain Then MessageBox.Show("The spelling check is complete.", "Spelling")
            Return True
        End Function
    End Class

End Namespace
