' Dialog that collects a checkbox type name. OK is refused with a message while the text box is
' empty, and SaveFormValues then copies the entered name out through its ByRef argument.
Partial Public Class CheckboxAddTypeDialog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub SaveFormValues(ByRef strName As String)
        strName = TBTypeName.Text
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click

        If TBTypeName.Text = "" Then
            MFDMsgBox(rm.GetString("ValErr_CheckboxTypeNeedsName"), MsgBoxStyle.OkOnly)
            Return
        End If

        DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub
End Class
