Imports ActiproSoftware.SyntaxEditor

''' <summary>
''' Asks for a line number and moves the editor's caret to the start of that line.
''' </summary>
Public Class GoToLineForm
    Inherits System.Windows.Forms.Form

    Private ReadOnly m_editor As SyntaxEditor
    ''' <summary>
    ''' Holds the one-based line number; the constructor limits it to 1 through the document's line
    ''' count.
    ''' </summary>
    Private ReadOnly NUDLine As New NumericUpDown With {.Location = New Point(10, 30), .Width = 230}

    Public Sub New(editor As SyntaxEditor)
        m_editor = editor
        Dim count As Integer = editor.Document.Lines.Count
        Text = "Go To Line"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(250, 95)
        NUDLine.Minimum = 1
        NUDLine.Maximum = count
        ' The caret line is zero-based, so adding 1 gives the number shown. Math.Min keeps it
        ' within Maximum, which Value may not exceed. For example, a caret on line index 4 shows
        ' 5.
        NUDLine.Value = Math.Min(count, editor.Caret.DocumentPosition.Line + 1)
        Dim BtnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(84, 62)}
        Dim BtnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(165, 62)}
        Controls.AddRange(New Control() {New Label With {.Text = String.Format("Line number (1 - {0}):", count), .Location = New Point(10, 10), .AutoSize = True}, NUDLine, BtnOK, BtnCancel})
        ' Both buttons carry a DialogResult, so Enter and Esc close the form with OK or Cancel
        ' without click handlers.
        AcceptButton = BtnOK
        CancelButton = BtnCancel
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        ' Selecting the whole number once the form is visible lets typing replace it at once.
        NUDLine.Select(0, NUDLine.Text.Length)
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        ' The jump happens while closing and only after OK; Cancel leaves the caret where it was.
        If DialogResult = DialogResult.OK Then
            ' GoToLine takes a zero-based line.
            m_editor.SelectedView.GoToLine(CInt(NUDLine.Value) - 1, 0)
            m_editor.Focus()
        End If
        MyBase.OnFormClosed(e)
    End Sub
End Class
