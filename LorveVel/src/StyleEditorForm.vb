Imports ActiproSoftware.SyntaxEditor

''' <summary>
''' Lets the user choose the editor's font, text colour and background colour, shown on a sample
''' first and applied on OK.
''' </summary>
Public Class StyleEditorForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The editor whose font and colours are overwritten when the form closes with OK; nothing is
    ''' written to it before then.
    ''' </summary>
    Private ReadOnly m_editor As SyntaxEditor
    ''' <summary>
    ''' Holds the pending style: every picker reads its starting value from this label and writes
    ''' its choice back here, and OnFormClosed copies from it.
    ''' </summary>
    Private ReadOnly LblSample As New Label With {.Text = "Public Sub Sample()" & vbCrLf & "    ' Comment" & vbCrLf & "End Sub",
        .BorderStyle = BorderStyle.Fixed3D, .Location = New Point(10, 10), .Size = New Size(260, 110)}

    Public Sub New(editor As SyntaxEditor)
        m_editor = editor
        Text = "Highlighting Style Editor"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(400, 165)
        ' The sample starts from the editor's current style, so untouched settings are written
        ' back unchanged on OK.
        LblSample.Font = editor.Font
        LblSample.ForeColor = editor.ForeColor
        LblSample.BackColor = editor.BackColor
        Dim BtnFont As New Button With {.Text = "&Font...", .Location = New Point(280, 10), .Width = 110}
        Dim BtnFore As New Button With {.Text = "&Text Color...", .Location = New Point(280, 40), .Width = 110}
        Dim BtnBack As New Button With {.Text = "&Background Color...", .Location = New Point(280, 70), .Width = 110}
        ' Setting DialogResult on these buttons closes the form and gives it the result that
        ' OnFormClosed tests.
        Dim BtnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(234, 132)}
        Dim BtnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(315, 132)}
        AddHandler BtnFont.Click, AddressOf BtnFont_Click
        ' PickColor returns the current colour when the dialog is cancelled, so this assignment
        ' then leaves the sample as it was.
        AddHandler BtnFore.Click, Sub() LblSample.ForeColor = PickColor(LblSample.ForeColor)
        AddHandler BtnBack.Click, Sub() LblSample.BackColor = PickColor(LblSample.BackColor)
        Controls.AddRange(New Control() {LblSample, BtnFont, BtnFore, BtnBack, BtnOK, BtnCancel})
        AcceptButton = BtnOK
        CancelButton = BtnCancel
    End Sub

    Private Sub BtnFont_Click(sender As Object, e As EventArgs)
        ' The dialog opens on the sample's font, and only OK replaces it.
        Using dlg As New FontDialog With {.Font = LblSample.Font}
            If dlg.ShowDialog(Me) = DialogResult.OK Then LblSample.Font = dlg.Font
        End Using
    End Sub

    Private Function PickColor(current As Color) As Color
        Using dlg As New ColorDialog With {.Color = current}
            Return If(dlg.ShowDialog(Me) = DialogResult.OK, dlg.Color, current)
        End Using
    End Function

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        ' Any result other than OK leaves the editor untouched.
        If DialogResult = DialogResult.OK Then
            m_editor.Font = LblSample.Font
            m_editor.ForeColor = LblSample.ForeColor
            m_editor.BackColor = LblSample.BackColor
        End If
        ' The base call comes last, so FormClosed handlers already see the editor's new style.
        MyBase.OnFormClosed(e)
    End Sub
End Class
