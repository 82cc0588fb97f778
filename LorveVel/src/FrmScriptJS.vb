''' <summary>
''' Dialog for editing script text that stores LF line endings outside the text box and CRLF inside
''' it. Callers set Script, show the form and read Script back when the result is OK. The closing
''' handler turns every close into OK unless the Cancel button set its flag first.
''' </summary>
Public Class FrmScriptJS
    Property Script() As String
        Get
            Return tbScript.Text.Replace(vbCrLf, vbLf)
        End Get
        Set(ByVal Value As String)
            tbScript.Text = Value.Replace(vbLf, vbCrLf)
            ' Puts the caret at the start with nothing selected.
            tbScript.Select(0, 0)
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        DialogResult = DialogResult.OK

        Me.Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        ' Must be set before Close, because FormClosing checks it.
        _CancelHit = True
        Me.Close()

    End Sub
    Dim _CancelHit As Boolean
    Private Sub FrmScriptJS_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _CancelHit Then
        Else
            ' Closing by the window's close box or Alt+F4 also counts as OK.
            DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub tbScript_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles tbScript.KeyUp
        ' Fires only when Control is the sole modifier, so Ctrl+Shift+A is ignored.
        If e.Modifiers = Keys.Control And e.KeyCode = Keys.A Then
            tbScript.SelectAll()
            e.Handled = True
        End If
    End Sub

    Private Sub APIReferenceToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles APIReferenceToolStripMenuItem.Click
        System.Windows.Forms.Help.ShowHelp(Me, Application.StartupPath & "\documentation\javascript api\javascript api.chm", HelpNavigator.TableOfContents)
    End Sub

    Private Sub APIReferenceWebToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles APIReferenceWebToolStripMenuItem.Click
        System.Diagnostics.Process.Start(Application.StartupPath & "\documentation\javascript api\index.html")
    End Sub
End Class
