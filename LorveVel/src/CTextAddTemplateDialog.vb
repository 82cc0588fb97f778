Public Class CTextAddTemplateDialog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub SaveFormValues(ByRef strName As String)
        strName = Me.TBName.Text
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' An empty name shows a message and leaves the dialog open with no result. A name of only
        ' spaces still passes.
        If TBName.Text = "" Then
            MFDMsgBox(rm.GetString("ValErr_CTextTemplateNeedsName"), MsgBoxStyle.OkOnly)
            Exit Sub
        Else
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
