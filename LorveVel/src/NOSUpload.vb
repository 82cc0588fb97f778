' Dialog that fills its server text box from the "FAS" settings through RegMgr on load, then on
' upload writes the edited value back and closes with OK. An empty entry shows a branded error and
' keeps the dialog open.
Option Strict On
Option Explicit On

Imports TalroVel.ElroVel.Designer.Utilities

Public Class NOSUpload
    Inherits System.Windows.Forms.Form

#Region "Upload form implementation "

    '---------------------------------------------------------------------------- 
    'NOS Upload Window
    '---------------------------------------------------------------------------- 

    Private Sub BtnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpload.Click
        ' Only an exactly empty string is rejected; whitespace is accepted and saved.
        If TBFASServer.Text = "" Then
            MFDMsgBox(String.Format(rm.GetString("FASErr_FASServerRequired"), rm.GetBrandedString("ProductFamily")), MsgBoxStyle.OkOnly)
        Else
            'Save settings
            RegMgr.WriteStrValue("FASServer", TBFASServer.Text, "FAS")

            ' On a modal form, setting DialogResult closes it and returns OK from ShowDialog.
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        ' Cancel closes without writing, so the stored server is unchanged.
        Me.DialogResult = DialogResult.Cancel
    End Sub

#End Region

#Region "Initialization"

    '----------------------------------------------------------------------------
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        'Fill initial data
        TBFASServer.Text = RegMgr.ReadStrValue("FASServer", "FAS")
        ' The text box is filled before the base call, so Load handlers see the stored value.
        MyBase.OnLoad(e)
    End Sub
#End Region

End Class
