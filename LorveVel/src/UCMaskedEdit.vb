' Checks text typed into the inner TextBox against either a mask string or a list of CharSpec
' objects, and puts the last accepted text back when an edit breaks the rule. TextBox_TextChanged
' drives the checking: it uses ValidateInput when a spec list has been set and otherwise
' ValidateInputAgainstStringMask, then raises the shadowed TextChanged with the old and new text.
' Each rejection beeps and puts the caret back, and three rejections in a row bring up a message
' built with GetOrdinal. UCSingleSelectDataGrid keeps at most one row selected through its row
' headers.
Option Strict On
Option Explicit On 

Imports System.Windows.Forms

Public Class UCMaskedEdit

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    '
    Public Shadows Event TextChanged(ByVal sender As Object, ByVal e As EventArgs, ByVal strPrev As String, ByVal strNew As String)
    ''' <summary>
    ''' Set by the Text setter so that TextBox_TextChanged skips the one change event its own
    ''' assignment causes, which includes the reverts the validators make through Me.Text.
    ''' </summary>
    Private m_bIgnoreNextTextEdit As Boolean
    Private strMask As String = ""
    ''' <summary>
    ''' Last accepted text. Every rejection restores it, and it is passed as strPrev when
    ''' TextChanged is raised.
    ''' </summary>
    Private strPrevText As String
    ''' <summary>
    ''' Caret position to restore after a revert. KeyUp and each accepted edit update it, and
    ''' ErrorMsg receives it as the zero-based position of the bad character.
    ''' </summary>
    Private m_nCursorPos As Integer
    Private m_bAllowExtended As Boolean = False
    Private m_bAllowSpaces As Boolean = False
    ''' <summary>
    ''' Counts rejections in a row. An accepted edit, SetMask(String) and every ErrorMsg call reset
    ''' it to 0, so the message shows on every third rejection in a row.
    ''' </summary>
    Private m_nCancelCount As Integer
    '
    Public Overrides Property Text() As String
        Get
            Return TextBox.Text
        End Get
        Set(ByVal Value As String)
            ' The flag is raised only when the text really changes. A TextBox given its current
            ' text raises no TextChanged, so a flag set anyway would stay set and swallow the
            ' user's next real edit unchecked.
            If Value <> Me.Text Then
                m_bIgnoreNextTextEdit = True
            End If
            ' Text set from code becomes the baseline that later rejected edits return to.
            strPrevText = Value
            TextBox.Text = Value
        End Set
    End Property

    Property AllowSpaces() As Boolean
        Get
            Return m_bAllowSpaces
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowSpaces = Value
        End Set
    End Property
    '
    Property AllowExtended() As Boolean
        Get
            Return m_bAllowExtended
        End Get
        Set(ByVal Value As Boolean)
            m_bAllowExtended = Value
        End Set
    End Property
    '
    Public Sub SetMask(ByVal Mask As String)
        strMask = Mask
        ' Only the string mask resets the count. Once SetMask(ArrayList) has set a non-Nothing
        ' list, TextBox_TextChanged ignores strMask altogether.
        m_nCancelCount = 0
    End Sub
    '
    Public Sub SetMask(ByVal xCharSpecs As ArrayList)
        _xCharSpecs = xCharSpecs
    End Sub
    '
    Private Sub TextBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles TextBox.KeyUp
        '   Still need this code segment to keep track of the current
        '   curson position even if the user has not made any changes
        m_nCursorPos = Me.TextBox.SelectionStart
    End Sub
    '
    Private Sub ErrorMsg(ByVal nPos As Integer, ByVal chText As Char, ByVal chMask As Char)
        '   Show user an error message
        Dim strMask As String
        ' In the format string, {0} is the bad character, {1} the ordinal position, {2} and {4}
        ' the quote marks, {3} the allowed class or literal, and {5} the verb.
        Dim strMsg As String = rm.GetString("Err_InvalidChar")
        Dim strBracket, strVerb As String
        Select Case chMask
            Case "A"c
                strVerb = rm.GetString("are")
                strMask = rm.GetString("CharClass_A")
                strBracket = ""
            Case "N"c
                strVerb = rm.GetString("are")
                strMask = rm.GetString("CharClass_N")
                strBracket = ""
            Case "n"c
                strVerb = rm.GetString("are")
                strMask = rm.GetString("CharClass_N2")
                strBracket = ""
            Case "X"c
                strVerb = rm.GetString("are")
                strMask = rm.GetString("CharClass_X")
                strBracket = ""
            Case Else
                strVerb = rm.GetString("is")
                strMask = chMask
                ' A literal mask character is shown in quotes, for example "-", while the named
                ' classes above are shown without them.
                strBracket = """"

        End Select
        Dim strPos As String = nPos.ToString
        ' nPos is zero-based, so 1 is added to it: a caret at 0 is reported as the "1st"
        ' character.
        strMsg = String.Format(strMsg, chText, GetOrdinal(nPos + 1), strBracket, strMask, strBracket, strVerb)
        MFDMsgBox(strMsg, MsgBoxStyle.Exclamation)
        m_nCancelCount = 0
    End Sub
    '
    Private Function ValidateInputAgainstStringMask(ByVal strCurText As String) As Boolean
        '   validate input for Edit Mask Character String

        If strCurText.Length > strMask.Length Then
            ' Text longer than the mask is rejected without raising m_nCancelCount, so this case
            ' never leads to the message.
            Me.Text = strPrevText
            Beep()
            TextBox.Select(m_nCursorPos, 0)
            Return False
        Else
            ' Only the typed prefix is checked, so text shorter than the mask is accepted. For
            ' example, with mask "NN-NN", "12" passes, but "12a" fails at index 2 because 'a' is
            ' not the literal '-'.
            If strCurText.Length > 0 Then
                For i As Integer = 0 To strCurText.Length - 1

                    Dim ch As Char = strCurText.Chars(i)
                    Dim chMask As Char = strMask.Chars(i)
                    ' With AllowSpaces on, a space passes at any position, even one where the mask
                    ' holds a literal.
                    If (m_bAllowSpaces And (ch = " ")) Then
                        Continue For
                    End If
                    If (chMask = "A") Then
                        If (Not (Char.IsLetter(ch))) Then
                            Me.Text = strPrevText
                            TextBox.Select(m_nCursorPos, 0)
                            m_nCancelCount = m_nCancelCount + 1
                            beep()
                            If (m_nCancelCount > 2) Then
                                ErrorMsg(m_nCursorPos, ch, chMask)
                            End If
                            Return False
                        End If
                    ElseIf (chMask = "N") Then
                        If (Not (Char.IsDigit(ch))) Then
                            Me.Text = strPrevText
                            TextBox.Select(m_nCursorPos, 0)
                            m_nCancelCount = m_nCancelCount + 1
                            beep()
                            If (m_nCancelCount > 2) Then
                                ErrorMsg(m_nCursorPos, ch, chMask)
                            End If
                            Return False
                        End If
                    ElseIf (chMask = "n") Then
                        ' The n class accepts digits and '.', for example "3.5".
                        If (Not (Char.IsDigit(ch)) And Not (ch = ".")) Then
                            Me.Text = strPrevText
                            TextBox.Select(m_nCursorPos, 0)
                            m_nCancelCount = m_nCancelCount + 1
                            beep()
                            If (m_nCancelCount > 2) Then
                                ErrorMsg(m_nCursorPos, ch, chMask)
                            End If
                            Return False
                        End If
                    ElseIf (chMask = "X") Then
                        ' With AllowExtended on, an X position accepts any character. Otherwise it
                        ' accepts letters, digits and '_'.
                        If (Not (Me.m_bAllowExtended) AndAlso (Not (Char.IsLetterOrDigit(ch)) And Not (ch = "_"))) Then
                            Me.Text = strPrevText
                            TextBox.Select(m_nCursorPos, 0)
                            m_nCancelCount = m_nCancelCount + 1
                            beep()
                            If (m_nCancelCount > 2) Then
                                ErrorMsg(m_nCursorPos, ch, chMask)
                            End If
                            Return False
                        End If
                    Else
                        ' '*' accepts any character. Any other mask character that is not A, N, n
                        ' or X must be matched exactly.
                        If chMask = "*" Then Continue For

                        If Not ch = chMask Then
                            Me.Text = strPrevText
                            TextBox.Select(m_nCursorPos, 0)
                            m_nCancelCount = m_nCancelCount + 1
                            beep()
                            If (m_nCancelCount > 2) Then
                                ErrorMsg(m_nCursorPos, ch, chMask)
                            End If
                            Return False
                        End If
                    End If
                Next
            End If
        End If
        Return True
    End Function
    '
    Private Sub ErrorMsg(ByVal nPos As Integer, ByVal chText As Char, ByVal xspec As TalroVel.MiForms.CharSpec)
        '   Show user an error message
        Dim strMask As String
        Dim strMsg As String = rm.GetString("Err_InvalidChar")
        Dim strBracket, strVerb As String
        Select Case xspec.CharFmt()
            Case TalroVel.MiForms.CharSpec.CharFormat.AZUC
                strVerb = rm.GetString("are")
                strMask = rm.GetString("CharClass_A")
                strBracket = ""
            Case TalroVel.MiForms.CharSpec.CharFormat.AZAZ
                strVerb = rm.GetString("are")
                strMask = rm.GetString("CharClass_A2")
                strBracket = ""
            Case TalroVel.MiForms.CharSpec.CharFormat.N
                strVerb = rm.GetString("are")
                strMask = rm.GetString("CharClass_N")
                strBracket = ""
            Case TalroVel.MiForms.CharSpec.CharFormat.N2
                strVerb = rm.GetString("are")
                strMask = rm.GetString("CharClass_N2")
                strBracket = ""
            Case TalroVel.MiForms.CharSpec.CharFormat.AZUC_N
                strVerb = rm.GetString("are")
                strMask = rm.GetString("CharClass_X")
                strBracket = ""
            Case TalroVel.MiForms.CharSpec.CharFormat.AZAZ_n
                strVerb = rm.GetString("are")
                strMask = rm.GetString("CharClass_X2")
                strBracket = ""
            Case Else
                ' The verb agrees with the size of the expanded set: "is" for a single character
                ' and "are" otherwise. The message shows the unexpanded CustomCharSet in quotes.
                If (xspec.ExpandedCustomCharSet.Length = 1) Then
                    strVerb = rm.GetString("is")
                Else
                    strVerb = rm.GetString("are")
                End If
                strMask = xspec.CustomCharSet
                strBracket = """"
        End Select
        Dim strPos As String = nPos.ToString
        strMsg = String.Format(strMsg, chText, GetOrdinal(nPos + 1), strBracket, strMask, strBracket, strVerb)
        MFDMsgBox(strMsg, MsgBoxStyle.Exclamation)
        m_nCancelCount = 0
    End Sub
    '
    Private _xCharSpecs As System.Collections.ArrayList
    '
    Private Function ValidateInput(ByVal strVal As String) As Boolean
        '   validate input for Edit Mask Character Specs 
        If strVal.Length > _xCharSpecs.Count Then
            Me.Text = strPrevText
            beep()
            TextBox.Select(m_nCursorPos, 0)
            Return False
        Else
            If (strVal.Length > 0) Then
                Dim nIdx As Integer = 0
                Dim ch As Char
                Dim xspec As TalroVel.MiForms.CharSpec
                For Each ch In strVal.ToCharArray
                    xspec = CType(_xCharSpecs.Item(nIdx), TalroVel.MiForms.CharSpec)
                    nIdx = nIdx + 1
                    Dim bInvalid As Boolean = False
                    ' Literal specs need an exact match. Every other format passes only if the
                    ' character appears in ExpandedCustomCharSet.
                    If (xspec.CharFmt = TalroVel.MiForms.CharSpec.CharFormat.Literal) Then
                        If (Not (ch = xspec.Literal)) Then
                            bInvalid = True
                        End If
                    Else
                        If (xspec.ExpandedCustomCharSet.IndexOf(ch) = -1) Then
                            bInvalid = True
                        End If
                    End If
                    If (bInvalid) Then
                        Me.Text = strPrevText
                        TextBox.Select(m_nCursorPos, 0)
                        m_nCancelCount = m_nCancelCount + 1
                        beep()
                        If (m_nCancelCount > 2) Then
                            ErrorMsg(m_nCursorPos, ch, xspec)
                        End If
                        Return False
                    End If
                Next
            End If
        End If
        Return True
    End Function
    '
    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox.TextChanged
        ' The flag applies to a single event. Clearing it here means the next user edit is checked
        ' again.
        If (m_bIgnoreNextTextEdit) Then
            m_bIgnoreNextTextEdit = False
        Else
            Dim bValid As Boolean
            Dim strCurText As String = TextBox.Text
            bValid = True
            ' A spec list takes priority over the string mask. With neither set, strMask is "" and
            ' any non-empty text is too long and is reverted.
            If Not (_xCharSpecs Is Nothing) Then
                bValid = ValidateInput(strCurText)
            Else
                bValid = ValidateInputAgainstStringMask(strCurText)
            End If

            If (bValid) Then
                m_nCancelCount = 0
                ' The event is raised before strPrevText is overwritten, so handlers receive the
                ' previous accepted text and the new one.
                RaiseEvent TextChanged(Me, e, Me.strPrevText, strCurText)
                strPrevText = strCurText
                m_nCursorPos = Me.TextBox.SelectionStart
            End If
        End If
    End Sub
    '
    Function GetOrdinal(ByVal Number As Integer) As String
        Dim strNum As String
        Dim TempVal As Integer

        strNum = Number.ToString
        ' Numbers of three or more digits that end in 11, 12 or 13 take "th", for example 112
        ' gives "112th" and 113 gives "113th".
        If strNum.Length > 2 Then
            TempVal = CType(strNum.Substring(strNum.Length - 2, 2), Integer)
            If (TempVal >= 11 And TempVal <= 13) Then
                Select Case TempVal
                    Case 11, 12, 13
                        Return strNum & "th"
                End Select
            End If
        End If
        ' From 21 upward the last digit picks the suffix: 22 gives "22nd" and 101 gives "101st".
        If Number >= 21 Then
            Select Case CType(strNum.Substring(strNum.Length - 1, 1), Integer)
                Case 1 : Return strNum & "st"
                Case 2 : Return strNum & "nd"
                Case 3 : Return strNum & "rd"
                Case 0, 4 To 9 : Return strNum & "th"
                Case Else
                    Return ""
            End Select
        Else
            ' Values from 1 to 20 are handled directly, so 11 to 13 get "th". Zero and negative
            ' numbers fall through to "".
            Select Case Number
                Case 1 : Return strNum & "st"
                Case 2 : Return strNum & "nd"
                Case 3 : Return strNum & "rd"
                Case 4 To 20 : Return strNum & "th"
            End Select
        End If
        Return ""
    End Function
    '
End Class
'
Public Class UCSingleSelectDataGrid
    Inherits System.Windows.Forms.DataGrid

    ''' <summary>
    ''' Row last selected through a row header, or -1 when there is none. It lets OnMouseDown clear
    ''' that row before a new one is chosen.
    ''' </summary>
    Private oldSelectedRow As Integer = -1

    Public Sub New()
        MyBase.New()
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' While the left button is held, the base class never sees the move, so its drag handling
        ' for extending a selection does not run.
        If e.Button <> Windows.Forms.MouseButtons.Left Then MyBase.OnMouseMove(e)
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim hti As System.Windows.Forms.DataGrid.HitTestInfo
        hti = HitTest(New Point(e.X, e.Y))
        ' A click on a cell clears the row selected through a header, then lets the base class
        ' handle the click as usual.
        If hti.Type = Windows.Forms.DataGrid.HitTestType.Cell Then
            If oldSelectedRow > -1 Then
                UnSelect(oldSelectedRow)
            End If
            oldSelectedRow = -1

            MyBase.OnMouseDown(e)
        ElseIf hti.Type = Windows.Forms.DataGrid.HitTestType.RowHeader Then
            If oldSelectedRow > -1 Then
                UnSelect(oldSelectedRow)
            End If
            ' A click on a row header selects that single row without calling the base class,
            ' which keeps header clicks from building up several selected rows. Clicks on other
            ' areas of the grid are not passed on at all.
            Me.CurrentCell = New Windows.Forms.DataGridCell(hti.Row, hti.Column)
            [Select](hti.Row)
            oldSelectedRow = hti.Row
        End If
    End Sub
End Class
'
