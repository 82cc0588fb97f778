' Stand-in for the outside library TalroVel.MiForms (CharSpec), which can't be had here.
' Template language: A = A-Z, a = A-Z a-z, N = 0-9, n = 0-9 and ".", X = A-Z 0-9, x = A-Z a-z 0-9,
' [set] = one character of the set (ranges such as 0-3 allowed), "text" = literal text, any other
' character = itself as a literal. A decimal count before an item repeats it ("6N", "$6N", "20x").
Namespace TalroVel.MiForms

    <Serializable()> Public Class CharSpec
        ' Each format has two names, one per family of callers.
        Public Enum CharFormat
            AlphaLegacy
            AlphaExt
            NumLegacy
            NumExt
            AlphaNumericLegacy
            AlphaNumericExt
            Custom
            Literal
            AZUC = AlphaLegacy
            AZAZ = AlphaExt
            N = NumLegacy
            N2 = NumExt
            AZUC_N = AlphaNumericLegacy
            AZAZ_n = AlphaNumericExt
            Unknown = Literal
        End Enum

        Private Const Upper As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        Private Const Digits As String = "0123456789"
        Private Const Classes As String = "AaNnXx"
        Private Shared ReadOnly ClassSets() As String = {Upper, Upper & Upper.ToLowerInvariant(), Digits, Digits & ".", Upper & Digits, Upper & Upper.ToLowerInvariant() & Digits}

        Public ReadOnly Property CharFmt As CharFormat
        Public ReadOnly Property Literal As Char
        Public ReadOnly Property CustomCharSet As String
        Public ReadOnly Property ExpandedCustomCharSet As String

        Private Sub New(fmt As CharFormat, lit As Char, setText As String, expanded As String)
            CharFmt = fmt
            Literal = lit
            CustomCharSet = setText
            ExpandedCustomCharSet = expanded
        End Sub

        Public ReadOnly Property IsNumeric As Boolean
            Get
                Return OnlyFrom(Digits)
            End Get
        End Property

        Public ReadOnly Property IsNumericOrNegativeSign As Boolean
            Get
                Return OnlyFrom(Digits & "-")
            End Get
        End Property

        Private Function OnlyFrom(allowed As String) As Boolean
            If CharFmt = CharFormat.NumLegacy OrElse CharFmt = CharFormat.NumExt Then Return True
            If CharFmt <> CharFormat.Custom Then Return False
            For Each c As Char In ExpandedCustomCharSet
                If allowed.IndexOf(c) < 0 Then Return False
            Next
            Return True
        End Function

        ' One spec per character position; throws ArithmeticException on a bad template.
        Public Shared Function GetCharSpecs(template As String) As ArrayList
            Dim result As New ArrayList()
            Dim t As String = If(template, "")
            Dim i As Integer = 0
            Do While i < t.Length
                Dim count As Integer = 1, hasCount As Boolean = False
                If Char.IsDigit(t(i)) Then
                    count = 0
                    Do While i < t.Length AndAlso Char.IsDigit(t(i))
                        count = count * 10 + AscW(t(i)) - 48
                        i += 1
                    Loop
                    If i >= t.Length OrElse count = 0 Then Throw New ArithmeticException("Bad repeat count in template")
                End If
                Dim items As New ArrayList()
                Dim c As Char = t(i)
                Dim k As Integer = Classes.IndexOf(c)
                If k >= 0 Then
                    items.Add(New CharSpec(CType(k, CharFormat), Nothing, "", ClassSets(k)))
                    i += 1
                ElseIf c = "["c Then
                    Dim j As Integer = t.IndexOf("]"c, i + 1)
                    If j <= i + 1 Then Throw New ArithmeticException("Bad character set in template")
                    Dim s As String = t.Substring(i + 1, j - i - 1)
                    items.Add(New CharSpec(CharFormat.Custom, Nothing, s, Expand(s)))
                    i = j + 1
                ElseIf c = """"c Then
                    Dim j As Integer = t.IndexOf(""""c, i + 1)
                    If j < 0 Then Throw New ArithmeticException("Unclosed literal in template")
                    For Each ch As Char In t.Substring(i + 1, j - i - 1)
                        items.Add(NewLiteral(ch))
                    Next
                    i = j + 1
                ElseIf c = "]"c Then
                    Throw New ArithmeticException("Unmatched ] in template")
                Else
                    items.Add(NewLiteral(c))
                    i += 1
                End If
                For n As Integer = 1 To count
                    result.AddRange(items)
                Next
            Loop
            Return result
        End Function

        Private Shared Function NewLiteral(c As Char) As CharSpec
            Return New CharSpec(CharFormat.Literal, c, c, c)
        End Function

        ' "0-3" gives "0123"; a "-" at either end stands for itself.
        Private Shared Function Expand(s As String) As String
            Dim sb As New Text.StringBuilder()
            Dim i As Integer = 0
            Do While i < s.Length
                Dim first As Char = s(i), last As Char = s(i)
                If i + 2 < s.Length AndAlso s(i + 1) = "-"c Then
                    last = s(i + 2)
                    If last < first Then Throw New ArithmeticException("Bad range in template")
                    i += 3
                Else
                    i += 1
                End If
                For code As Integer = AscW(first) To AscW(last)
                    If sb.ToString().IndexOf(ChrW(code)) < 0 Then sb.Append(ChrW(code))
                Next
            Loop
            Return sb.ToString()
        End Function
    End Class

End Namespace
