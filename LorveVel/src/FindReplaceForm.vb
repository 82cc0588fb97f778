Imports System.Text.RegularExpressions
Imports ActiproSoftware.SyntaxEditor

''' <summary>
''' Modeless find and replace over the editor's document. The form hides rather than closes so
''' it can be shown again with the same options; StatusChanged reports each step.
''' </summary>
Public Class FindReplaceForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Raised with the shared options object after a find, a replace, a wrap past the end, a failed
    ''' search and whenever the form is hidden.
    ''' </summary>
    Public Event StatusChanged As EventHandler(Of FindReplaceStatusChangeEventArgs)

    Private ReadOnly m_editor As SyntaxEditor
    ''' <summary>
    ''' Supplied by the caller and written back by ReadOptions before every search, so the caller's
    ''' object always holds the dialog's latest settings.
    ''' </summary>
    Private ReadOnly m_options As FindReplaceOptions
    Private ReadOnly TBFind As New TextBox With {.Location = New Point(95, 10), .Width = 170}
    Private ReadOnly TBReplace As New TextBox With {.Location = New Point(95, 38), .Width = 170}
    Private ReadOnly CBMatchCase As New CheckBox With {.Text = "Match &case", .Location = New Point(95, 66), .AutoSize = True}
    Private ReadOnly CBSearchUp As New CheckBox With {.Text = "Search &up", .Location = New Point(95, 88), .AutoSize = True}
    Private ReadOnly CBRegex As New CheckBox With {.Text = "Regular e&xpression", .Location = New Point(95, 110), .AutoSize = True}

    ''' <summary>
    ''' The controls start from the values in options, so showing a form built on the same object
    ''' restores the last search.
    ''' </summary>
    Public Sub New(editor As SyntaxEditor, options As FindReplaceOptions)
        m_editor = editor
        m_options = options
        Text = "Find and Replace"
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(365, 140)
        TBFind.Text = options.FindText
        TBReplace.Text = options.ReplaceText
        CBMatchCase.Checked = options.MatchCase
        CBSearchUp.Checked = options.SearchUp
        ' Only the regular-expression search type checks the box; any other type shows unchecked,
        ' and ReadOptions later writes it back as Normal.
        CBRegex.Checked = (options.SearchType = FindReplaceSearchType.RegularExpression)
        Controls.AddRange(New Control() {New Label With {.Text = "Fi&nd what:", .Location = New Point(8, 13), .AutoSize = True}, TBFind,
            New Label With {.Text = "Re&place with:", .Location = New Point(8, 41), .AutoSize = True}, TBReplace, CBMatchCase, CBSearchUp, CBRegex})
        ' Enter runs Find Next, and Escape hides the form through the Close button.
        AcceptButton = AddButton("&Find Next", 8, AddressOf BtnFindNext_Click)
        AddButton("&Replace", 36, AddressOf BtnReplace_Click)
        AddButton("Replace &All", 64, AddressOf BtnReplaceAll_Click)
        CancelButton = AddButton("Close", 92, Sub() Hide())
    End Sub

    ''' <summary>
    ''' Buttons are stacked in one column on the right at the given top offset, with the handler
    ''' already attached.
    ''' </summary>
    Private Function AddButton(text As String, top As Integer, handler As EventHandler) As Button
        Dim btn As New Button With {.Text = text, .Location = New Point(275, top), .Width = 82}
        AddHandler btn.Click, handler
        Controls.Add(btn)
        Return btn
    End Function

    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible Then
            ' A one-line selection becomes the text to find.
            Dim selected As String = m_editor.SelectedView.SelectedText
            ' A selection that contains a line feed is ignored, so the previous find text stays.
            If selected.Length > 0 AndAlso Not selected.Contains(vbLf) Then TBFind.Text = selected
            TBFind.Focus()
            TBFind.SelectAll()
        Else
            ' Hiding the form resets listeners to the Ready status.
            RaiseStatus(FindReplaceStatusChangeType.Ready)
        End If
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        ' Only a close by the user becomes a hide, keeping the instance and its values for reuse;
        ' other reasons, such as the owner closing, go ahead.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub

    Private Sub RaiseStatus(changeType As FindReplaceStatusChangeType)
        RaiseEvent StatusChanged(Me, New FindReplaceStatusChangeEventArgs(changeType, m_options))
    End Sub

    Private Sub ReadOptions()
        m_options.FindText = TBFind.Text
        m_options.ReplaceText = TBReplace.Text
        m_options.MatchCase = CBMatchCase.Checked
        m_options.SearchUp = CBSearchUp.Checked
        m_options.SearchType = If(CBRegex.Checked, FindReplaceSearchType.RegularExpression, FindReplaceSearchType.Normal)
    End Sub

    ' The pattern and replacement for Regex, so plain text and regular expressions take one path.
    Private Function Pattern() As Regex
        ' In plain mode the text is escaped, so "." or "(" match literally; IgnoreCase is added
        ' unless Match case is on, and an invalid pattern makes the Regex constructor throw
        ' ArgumentException.
        Return New Regex(If(CBRegex.Checked, TBFind.Text, Regex.Escape(TBFind.Text)), If(CBMatchCase.Checked, RegexOptions.Multiline, RegexOptions.Multiline Or RegexOptions.IgnoreCase))
    End Function

    Private Function Replacement() As String
        ' In plain mode each "$" is doubled because Regex substitution treats "$" specially: "$5"
        ' becomes "$$5" and inserts "$5" literally.
        Return If(CBRegex.Checked, TBReplace.Text, TBReplace.Text.Replace("$", "$$"))
    End Function

    ''' <summary>
    ''' Selects the next match after the selection (before it when searching up). Past the end it
    ''' reports PastDocumentEnd and wraps round to the first (or last) match.
    ''' </summary>
    Private Function FindNext() As Boolean
        ReadOptions()
        Dim results As FindReplaceResultSet
        Try
            ' An ArgumentException from the search is shown to the user and ends this search with
            ' False.
            results = m_editor.Document.FindReplace.Find(m_options, 0)
        Catch ex As ArgumentException
            MessageBox.Show(Me, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
        If results.Count = 0 Then
            MessageBox.Show(Me, "The text was not found.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            RaiseStatus(FindReplaceStatusChangeType.Ready)
            Return False
        End If
        Dim sel As Selection = m_editor.SelectedView.Selection
        Dim match As FindReplaceResult
        If m_options.SearchUp Then
            ' Searching up takes the last match starting before the selection; searching down
            ' takes the first starting at or after its end, so the selected match is skipped. With
            ' matches at 10 and 40 and selection 10 to 15, down picks 40.
            match = results.LastOrDefault(Function(r) r.StartOffset < sel.FirstOffset)
        Else
            match = results.FirstOrDefault(Function(r) r.StartOffset >= sel.EndOffset)
        End If
        ' Nothing found in that direction, so the search wraps to the first match, or the last
        ' when searching up.
        If match Is Nothing Then
            RaiseStatus(FindReplaceStatusChangeType.PastDocumentEnd)
            match = If(m_options.SearchUp, results.Last(), results.First())
        Else
            RaiseStatus(FindReplaceStatusChangeType.Find)
        End If
        sel.SelectRange(New TextRange(match.StartOffset, match.StartOffset + match.Length))
        Return True
    End Function

    Private Sub BtnFindNext_Click(sender As Object, e As EventArgs)
        FindNext()
    End Sub

    ' Replaces the selection when it is a match, then moves on to the next one.
    Private Sub BtnReplace_Click(sender As Object, e As EventArgs)
        ReadOptions()
        Dim selected As String = m_editor.SelectedView.SelectedText
        ' With empty find text there is no match, so nothing is replaced, though Find Next still
        ' runs.
        Dim m As Match = If(TBFind.Text.Length = 0, Nothing, Pattern().Match(selected))
        ' A match must span the whole selection: with "ca" selected as part of "cat" it passes,
        ' but with "cat" selected and find text "ca" the lengths differ and nothing is replaced; a
        ' read-only document is never changed.
        If m IsNot Nothing AndAlso m.Success AndAlso m.Length = selected.Length AndAlso Not m_editor.Document.ReadOnly Then
            ' Result expands group references such as $1 in regular-expression mode.
            m_editor.SelectedView.SelectedText = m.Result(Replacement())
            RaiseStatus(FindReplaceStatusChangeType.Replace)
        End If
        FindNext()
    End Sub

    Private Sub BtnReplaceAll_Click(sender As Object, e As EventArgs)
        ReadOptions()
        ' An empty find text or a read-only document leaves everything unchanged, with no status
        ' and no message.
        If TBFind.Text.Length = 0 OrElse m_editor.Document.ReadOnly Then Exit Sub
        Dim count As Integer
        Try
            ' The count is taken from the same text before replacing, so the message reports how
            ' many were replaced; with zero matches the document text is not reassigned.
            count = Pattern().Matches(m_editor.Document.Text).Count
            If count > 0 Then m_editor.Document.Text = Pattern().Replace(m_editor.Document.Text, Replacement())
        Catch ex As ArgumentException
            MessageBox.Show(Me, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try
        ' The Replace status and the message are raised even when the count is 0.
        RaiseStatus(FindReplaceStatusChangeType.Replace)
        MessageBox.Show(Me, String.Format("{0} occurrence(s) replaced.", count), Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
End Class
