''' <summary>
''' Collects upload credentials and server settings, storing them through RegMgr under "FAS". OnLoad
''' fills the fields from stored values, decrypting the password with MFCrypto. Upload checks the
''' required fields, saves the settings, and sets DialogResult to OK to close the dialog.
''' </summary>
Public Class FASUpload
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()
    End Sub

    Private Sub BtnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUpload.Click
        ' The fields are checked in order, so only the first missing field is reported. The dialog
        ' stays open until all of them are filled.
        If (TBUsername.Text = "" Or TBPassword.Text = "") Then
            MFDMsgBox(rm.GetString("FASErr_CredentialsRequired"), MsgBoxStyle.OkOnly)
        ElseIf (TBServiceController.Text = "") Then
            MFDMsgBox(rm.GetString("FASErr_SCRequired"), MsgBoxStyle.OkOnly)
        ElseIf (TBServiceControllerPort.Text = "") Then
            MFDMsgBox(rm.GetString("FASErr_SCPortRequired"), MsgBoxStyle.OkOnly)
        ElseIf (TBFASServer.Text = "") Then
            MFDMsgBox(String.Format(rm.GetString("FASErr_FASServerRequired"), rm.GetBrandedString("ProductFamily")), MsgBoxStyle.OkOnly)
        Else
            ' When Remember is unchecked, any username and password stored earlier are not cleared
            ' here.
            If (CBRemember.Checked) Then
                Dim FAScrypter As MFCrypto
                FAScrypter = New MFCrypto

                RegMgr.WriteStrValue("Username", TBUsername.Text, "FAS")
                ' The password is stored encrypted. OnLoad reverses this with Decrypt, so both
                ' steps depend on MFCrypto's matching behaviour.
                RegMgr.WriteStrValue("Password", FAScrypter.Encrypt(TBPassword.Text), "FAS")
            End If

            ' Server and port settings are saved whether or not Remember is checked.
            RegMgr.WriteStrValue("FASServer", TBFASServer.Text, "FAS")
            RegMgr.WriteStrValue("ServiceController", TBServiceController.Text, "FAS")
            RegMgr.WriteStrValue("ServiceControllerPort", TBServiceControllerPort.Text, "FAS")

            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub


    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Dim m_strRegUser As String = RegMgr.ReadStrValue("Username", "FAS")
        ' Credentials are restored only when both username and password were stored. Remember is
        ' then checked, so a later upload keeps saving them.
        If (m_strRegUser <> Nothing) Then
            Dim m_strRegPW As String = RegMgr.ReadStrValue("Password", "FAS")
            If (m_strRegPW <> Nothing) Then
                TBUsername.Text = m_strRegUser
                Dim FAScrypter As MFCrypto
                FAScrypter = New MFCrypto
                m_strRegPW = FAScrypter.Decrypt(m_strRegPW)
                TBPassword.Text = m_strRegPW
                CBRemember.Checked = True
            End If
        End If

        TBFASServer.Text = RegMgr.ReadStrValue("FASServer", "FAS")
        TBServiceController.Text = RegMgr.ReadStrValue("ServiceController", "FAS")
        TBServiceControllerPort.Text = RegMgr.ReadStrValue("ServiceControllerPort", "FAS")

        ' An empty stored port falls back to 8080.
        If TBServiceControllerPort.Text = "" Then
            TBServiceControllerPort.Text = "8080"
        End If
        ' The base OnLoad runs last, so Load handlers see the fields already filled.
        MyBase.OnLoad(e)
    End Sub
End Class
