''' <summary>
''' Dialog that collects upload credentials and server settings, saves them through RegMgr and
''' restores them on the next load. Load reads each stored setting back into the controls. The
''' upload click checks the credentials, writes the same registry names and closes with OK. The
''' advanced server fields are shown or hidden by resizing the client area, with bExpanded tracking
''' the current state. Username and Password are public fields that hold the last entered or
''' decrypted values.
''' </summary>
Public Class ServerUpload

    ''' <summary>
    ''' True while the advanced fields are visible; it must change together with every ShowAdvanced
    ''' or HideAdvanced call so that the Advanced toggle flips the right way.
    ''' </summary>
    Private bExpanded As Boolean
    Public Username As String
    Public Password As String

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Sub HideAdvanced()
        Dim Y As Integer
        ' The client height ends 5 pixels below the Advanced button, which clips the fields
        ' beneath it; for example, a button at Y=120 with height 23 gives a client height of 148.
        Y = Me.Advanced.Bounds.Y + Me.Advanced.Height + 5
        Me.ClientSize = New Size(Me.ClientSize.Width, Y)
        Me.CIDLabel.Visible = False
        Me.CIDEntry.Visible = False
        Me.ServerLabel.Visible = False
        Me.ServerEntry.Visible = False
        Me.URLEntry.Visible = False
        Me.URLLabel.Visible = False
        Me.PortLabel.Visible = False
        Me.PortEntry.Visible = False
        Me.HTTPSEntry.Visible = False
        Me.nudTimeout.Visible = False
        Me.Label4.Visible = False
        Me.Label5.Visible = False
        Me.Advanced.Text = rm.GetString("Advanced_Expand")
    End Sub
    Private Sub ShowAdvanced()
        Dim Y As Integer
        ' The client height extends to 5 pixels below the timeout control, so the advanced fields
        ' laid out above it come into view.
        Y = Me.nudTimeout.Bounds.Y + Me.nudTimeout.Height + 5
        Me.ClientSize = New Size(Me.ClientSize.Width, Y)
        Me.CIDLabel.Visible = True
        Me.CIDEntry.Visible = True
        Me.ServerLabel.Visible = True
        Me.ServerEntry.Visible = True
        Me.URLEntry.Visible = True
        Me.URLLabel.Visible = True
        Me.PortLabel.Visible = True
        Me.PortEntry.Visible = True
        Me.HTTPSEntry.Visible = True
        Me.nudTimeout.Visible = True
        Me.Label4.Visible = True
        Me.Label5.Visible = True
        Me.Advanced.Text = rm.GetString("Advanced_Expanded")
    End Sub

    Private Sub UploadButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadButton.Click

        Me.Username = Me.MFUsername.Text
        Me.Password = Me.MFPassword.Text
        ' Both fields are required; if either is empty, a message is shown and the dialog stays
        ' open without saving anything.
        If Me.Username = "" Or Me.Password = "" Then
            MFDMsgBox(rm.GetString("Err_UploadCredentials"), MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        ' Credentials are kept only when Remember is checked, with the password stored encrypted;
        ' otherwise both stored values are blanked so that Load will not refill them.
        If Me.Remember.Checked Then
            RegMgr.WriteStrValue("Username", Me.Username, "")
            Dim MyCrypto As New MFCrypto
            RegMgr.WriteStrValue("Password", MyCrypto.Encrypt(Me.Password), "")
        Else
            RegMgr.WriteStrValue("Username", "", "")
            RegMgr.WriteStrValue("Password", "", "")
        End If
        ' Server settings are saved whether or not Remember is checked.
        RegMgr.WriteStrValue("CID", Me.CIDEntry.Text, "")
        RegMgr.WriteStrValue("Server", Me.ServerEntry.Text, "")
        RegMgr.WriteStrValue("UploadPath", Me.URLEntry.Text, "")
        RegMgr.WriteStrValue("ServerPort", Me.PortEntry.Text, "")
        RegMgr.WriteStrValue("UseHTTPS", CStr(IIf(Me.HTTPSEntry.Checked, "Yes", "No")), "")
        RegMgr.WriteStrValue("UploadTimeout", Me.nudTimeout.Value.ToString, "")
        ' Setting DialogResult closes a dialog shown modally and reports OK to its caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Advanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Advanced.Click
        If Me.bExpanded = True Then
            HideAdvanced()
            Me.bExpanded = False
        Else
            ShowAdvanced()
            Me.bExpanded = True
        End If
    End Sub

    Private Sub ServerUpload_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Upload to " & rm.GetBrandedString("ProductFamily") & " Server"
        Me.bExpanded = False
        HideAdvanced()
        Me.Username = (RegMgr.ReadStrValue("Username", ""))
        ' In VB an empty string compares equal to Nothing, so a blank stored value counts as
        ' absent; credentials are restored and Remember checked only when both name and password
        ' are present.
        If Me.Username <> Nothing Then
            Dim EncPassword As String
            EncPassword = RegMgr.ReadStrValue("Password", "")
            If EncPassword <> Nothing Then
                Me.MFUsername.Text = Me.Username
                Dim MyCrypto As New MFCrypto
                Me.Password = MyCrypto.Decrypt(EncPassword)
                Me.MFPassword.Text = Me.Password
                Me.Remember.Checked = True
            End If
        End If
        Me.CIDEntry.Text = RegMgr.ReadStrValue("CID", "")
        Dim strTemp As String
        strTemp = RegMgr.ReadStrValue("Server", "")
        ' With no saved server, the advanced section opens so that the server can be entered.
        If strTemp = Nothing Then
            Me.bExpanded = True
            Me.ShowAdvanced()
        Else
            Me.ServerEntry.Text = strTemp
        End If
        strTemp = RegMgr.ReadStrValue("UploadPath", "")
        If strTemp <> Nothing Then
            Me.URLEntry.Text = strTemp
        End If
        strTemp = RegMgr.ReadStrValue("ServerPort", "")
        If strTemp <> Nothing Then
            Me.PortEntry.Text = strTemp
        End If
        strTemp = RegMgr.ReadStrValue("UseHTTPS", "")
        If strTemp <> Nothing Then
            ' The match ignores case: "YES" checks the box, and any other non-empty text unchecks
            ' it.
            Me.HTTPSEntry.Checked = CBool(IIf(String.Compare(strTemp, "yes", True) = 0, True, False))
        End If
        strTemp = RegMgr.ReadStrValue("UploadTimeout", "")
        If strTemp <> Nothing Then
            ' The stored text must be an integer within the control's Minimum to Maximum range, or
            ' Convert.ToInt32 or the Value setter throws.
            Me.nudTimeout.Value = CDec(Convert.ToInt32(strTemp))
        End If
    End Sub
    ''' <summary>
    ''' All key events on the timeout box are marked handled, so keystrokes are not applied as
    ''' input.
    ''' </summary>
    Private Sub nudTimeout_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudTimeout.KeyDown
        e.Handled = True
    End Sub
    Private Sub nudTimeout_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudTimeout.KeyPress
        e.Handled = True
    End Sub
    Private Sub nudTimeout_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudTimeout.KeyUp
        e.Handled = True
    End Sub
End Class
