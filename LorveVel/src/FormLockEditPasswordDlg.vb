''' <summary>
''' Dialog for changing a form's lock password: the caller sets CurrentPassword, shows the dialog,
''' and reads CurrentPassword back after an OK result to get the new password. Any mismatch only
''' updates the error label and leaves the dialog open.
''' </summary>
Public Class FormLockEditPasswordDlg
    Private _CurrentPassword As String = String.Empty
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property CurrentPassword As String
        Get
            Return _CurrentPassword
        End Get
        Set(value As String)
            _CurrentPassword = value
        End Set
    End Property
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' The typed current password must equal the stored value before the new and confirmation
        ' fields are even compared.
        If _CurrentPassword <> tbPWCurrent.Text Then
            lblError.Text = "Current Password does not match the current password for this form."
        ElseIf tbPWNew.Text <> tbPWConfirmNew.Text Then
            lblError.Text = "New Password and Confirm New Password do not match."
        Else
            'Save the new password.
            _CurrentPassword = tbPWNew.Text
            ' Setting DialogResult makes ShowDialog return OK, which tells the caller to read the
            ' replaced password.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
