Partial Class ServerUpload
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Advanced As System.Windows.Forms.Button
    Friend WithEvents Remember As System.Windows.Forms.CheckBox
    Friend WithEvents MFPassword As System.Windows.Forms.TextBox
    Friend WithEvents MFUsername As System.Windows.Forms.TextBox
    Friend WithEvents UploadButton As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CIDLabel As System.Windows.Forms.Label
    Friend WithEvents CIDEntry As System.Windows.Forms.TextBox
    Friend WithEvents ServerEntry As System.Windows.Forms.TextBox
    Friend WithEvents ServerLabel As System.Windows.Forms.Label
    Friend WithEvents URLEntry As System.Windows.Forms.TextBox
    Friend WithEvents URLLabel As System.Windows.Forms.Label
    Friend WithEvents PortLabel As System.Windows.Forms.Label
    Friend WithEvents PortEntry As System.Windows.Forms.TextBox
    Friend WithEvents HTTPSEntry As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents nudTimeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Remember = New System.Windows.Forms.CheckBox()
        Me.UploadButton = New System.Windows.Forms.Button()
        Me.MFPassword = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MFUsername = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Advanced = New System.Windows.Forms.Button()
        Me.CIDLabel = New System.Windows.Forms.Label()
        Me.CIDEntry = New System.Windows.Forms.TextBox()
        Me.ServerEntry = New System.Windows.Forms.TextBox()
        Me.ServerLabel = New System.Windows.Forms.Label()
        Me.URLEntry = New System.Windows.Forms.TextBox()
        Me.URLLabel = New System.Windows.Forms.Label()
        Me.PortEntry = New System.Windows.Forms.TextBox()
        Me.PortLabel = New System.Windows.Forms.Label()
        Me.HTTPSEntry = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.nudTimeout = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        CType(Me.nudTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Remember
        '
        Me.Remember.AccessibleDescription = "Check this box to remember your username and password"
        Me.Remember.AccessibleName = "Remember Password Checkbox"
        Me.Remember.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Remember.Location = New System.Drawing.Point(16, 88)
        Me.Remember.Name = "Remember"
        Me.Remember.Size = New System.Drawing.Size(202, 24)
        Me.Remember.TabIndex = 2
        Me.Remember.Text = "&Remember my credentials"
        '
        'UploadButton
        '
        Me.UploadButton.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.UploadButton.Location = New System.Drawing.Point(224, 88)
        Me.UploadButton.Name = "UploadButton"
        Me.UploadButton.Size = New System.Drawing.Size(72, 24)
        Me.UploadButton.TabIndex = 3
        Me.UploadButton.Text = "&Upload"
        '
        'MFPassword
        '
        Me.MFPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.MFPassword.Location = New System.Drawing.Point(112, 48)
        Me.MFPassword.Name = "MFPassword"
        Me.MFPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.MFPassword.Size = New System.Drawing.Size(184, 20)
        Me.MFPassword.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(184, 24)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "&Password:"
        '
        'MFUsername
        '
        Me.MFUsername.Location = New System.Drawing.Point(112, 16)
        Me.MFUsername.Name = "MFUsername"
        Me.MFUsername.Size = New System.Drawing.Size(184, 20)
        Me.MFUsername.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "&Username:"
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(304, 88)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 24)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "C&ancel"
        '
        'Advanced
        '
        Me.Advanced.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Advanced.Location = New System.Drawing.Point(280, 120)
        Me.Advanced.Name = "Advanced"
        Me.Advanced.Size = New System.Drawing.Size(96, 24)
        Me.Advanced.TabIndex = 5
        Me.Advanced.Text = "Advanced &>>>"
        '
        'CIDLabel
        '
        Me.CIDLabel.Location = New System.Drawing.Point(8, 152)
        Me.CIDLabel.Name = "CIDLabel"
        Me.CIDLabel.Size = New System.Drawing.Size(90, 24)
        Me.CIDLabel.TabIndex = 5
        Me.CIDLabel.Text = "&Customer Name"
        '
        'CIDEntry
        '
        Me.CIDEntry.Location = New System.Drawing.Point(112, 152)
        Me.CIDEntry.Name = "CIDEntry"
        Me.CIDEntry.Size = New System.Drawing.Size(264, 20)
        Me.CIDEntry.TabIndex = 6
        '
        'ServerEntry
        '
        Me.ServerEntry.Location = New System.Drawing.Point(112, 184)
        Me.ServerEntry.Name = "ServerEntry"
        Me.ServerEntry.Size = New System.Drawing.Size(264, 20)
        Me.ServerEntry.TabIndex = 7
        '
        'ServerLabel
        '
        Me.ServerLabel.Location = New System.Drawing.Point(8, 184)
        Me.ServerLabel.Name = "ServerLabel"
        Me.ServerLabel.Size = New System.Drawing.Size(72, 16)
        Me.ServerLabel.TabIndex = 10
        Me.ServerLabel.Text = "&Server"
        '
        'URLEntry
        '
        Me.URLEntry.Location = New System.Drawing.Point(112, 238)
        Me.URLEntry.Name = "URLEntry"
        Me.URLEntry.Size = New System.Drawing.Size(247, 20)
        Me.URLEntry.TabIndex = 10
        Me.URLEntry.Text = "MFS"
        '
        'URLLabel
        '
        Me.URLLabel.Location = New System.Drawing.Point(8, 238)
        Me.URLLabel.Name = "URLLabel"
        Me.URLLabel.Size = New System.Drawing.Size(72, 16)
        Me.URLLabel.TabIndex = 12
        Me.URLLabel.Text = "URL Prefix"
        '
        'PortEntry
        '
        Me.PortEntry.Location = New System.Drawing.Point(112, 212)
        Me.PortEntry.Name = "PortEntry"
        Me.PortEntry.Size = New System.Drawing.Size(64, 20)
        Me.PortEntry.TabIndex = 8
        Me.PortEntry.Text = "80"
        '
        'PortLabel
        '
        Me.PortLabel.Location = New System.Drawing.Point(8, 212)
        Me.PortLabel.Name = "PortLabel"
        Me.PortLabel.Size = New System.Drawing.Size(72, 16)
        Me.PortLabel.TabIndex = 7
        Me.PortLabel.Text = "Port"
        '
        'HTTPSEntry
        '
        Me.HTTPSEntry.Location = New System.Drawing.Point(183, 208)
        Me.HTTPSEntry.Name = "HTTPSEntry"
        Me.HTTPSEntry.Size = New System.Drawing.Size(64, 24)
        Me.HTTPSEntry.TabIndex = 9
        Me.HTTPSEntry.Text = "&HTTPS"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 264)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Timeout"
        '
        'nudTimeout
        '
        Me.nudTimeout.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudTimeout.Location = New System.Drawing.Point(112, 264)
        Me.nudTimeout.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudTimeout.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudTimeout.Name = "nudTimeout"
        Me.nudTimeout.Size = New System.Drawing.Size(64, 20)
        Me.nudTimeout.TabIndex = 11
        Me.nudTimeout.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(182, 268)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 16)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "seconds"
        '
        'ServerUpload
        '
        Me.AcceptButton = Me.UploadButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.Button1
        Me.ClientSize = New System.Drawing.Size(414, 321)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.nudTimeout)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.HTTPSEntry)
        Me.Controls.Add(Me.PortEntry)
        Me.Controls.Add(Me.PortLabel)
        Me.Controls.Add(Me.URLEntry)
        Me.Controls.Add(Me.URLLabel)
        Me.Controls.Add(Me.ServerEntry)
        Me.Controls.Add(Me.ServerLabel)
        Me.Controls.Add(Me.CIDEntry)
        Me.Controls.Add(Me.CIDLabel)
        Me.Controls.Add(Me.Advanced)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Remember)
        Me.Controls.Add(Me.UploadButton)
        Me.Controls.Add(Me.MFPassword)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.MFUsername)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ServerUpload"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Upload to Mi-Forms Server"
        CType(Me.nudTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
