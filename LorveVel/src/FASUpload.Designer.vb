Partial Class FASUpload
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ServerLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnUpload As System.Windows.Forms.Button
    Friend WithEvents TBServiceController As System.Windows.Forms.TextBox
    Friend WithEvents TBFASServer As System.Windows.Forms.TextBox
    Friend WithEvents TBPassword As System.Windows.Forms.TextBox
    Friend WithEvents TBUsername As System.Windows.Forms.TextBox
    Friend WithEvents CBRemember As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TBServiceControllerPort As LorveVel.TextBoxNumeric
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cbVerification As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.TBServiceControllerPort = New LorveVel.TextBoxNumeric
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TBServiceController = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TBFASServer = New System.Windows.Forms.TextBox
        Me.ServerLabel = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.CBRemember = New System.Windows.Forms.CheckBox
        Me.TBPassword = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TBUsername = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnUpload = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cbVerification = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.TBServiceControllerPort)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TBServiceController)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TBFASServer)
        Me.GroupBox1.Controls.Add(Me.ServerLabel)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 216)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 128)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Hosts"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(168, 80)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 16)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "Server Name / IP"
        '
        'TBServiceControllerPort
        '
        Me.TBServiceControllerPort.Location = New System.Drawing.Point(368, 40)
        Me.TBServiceControllerPort.Name = "TBServiceControllerPort"
        Me.TBServiceControllerPort.PositiveOnly = True
        Me.TBServiceControllerPort.Size = New System.Drawing.Size(52, 20)
        Me.TBServiceControllerPort.TabIndex = 1
        Me.TBServiceControllerPort.Text = ""
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(368, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Port"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(168, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 16)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Server Name / IP"
        '
        'TBServiceController
        '
        Me.TBServiceController.Location = New System.Drawing.Point(168, 40)
        Me.TBServiceController.Name = "TBServiceController"
        Me.TBServiceController.Size = New System.Drawing.Size(184, 20)
        Me.TBServiceController.TabIndex = 0
        Me.TBServiceController.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 16)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "FAS Service Controller"
        '
        'TBFASServer
        '
        Me.TBFASServer.Location = New System.Drawing.Point(168, 96)
        Me.TBFASServer.Name = "TBFASServer"
        Me.TBFASServer.Size = New System.Drawing.Size(184, 20)
        Me.TBFASServer.TabIndex = 2
        Me.TBFASServer.Text = ""
        '
        'ServerLabel
        '
        Me.ServerLabel.Location = New System.Drawing.Point(16, 80)
        Me.ServerLabel.Name = "ServerLabel"
        Me.ServerLabel.Size = New System.Drawing.Size(152, 24)
        Me.ServerLabel.TabIndex = 16
        Me.ServerLabel.Text = rm.GetBrandedString("ProductFamily") & " On Demand Server"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CBRemember)
        Me.GroupBox2.Controls.Add(Me.TBPassword)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.TBUsername)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 80)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(440, 120)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Credentials"
        '
        'CBRemember
        '
        Me.CBRemember.Location = New System.Drawing.Point(168, 88)
        Me.CBRemember.Name = "CBRemember"
        Me.CBRemember.Size = New System.Drawing.Size(184, 24)
        Me.CBRemember.TabIndex = 2
        Me.CBRemember.Text = "Remember my credentials"
        '
        'TBPassword
        '
        Me.TBPassword.Location = New System.Drawing.Point(168, 56)
        Me.TBPassword.Name = "TBPassword"
        Me.TBPassword.PasswordChar = "*"c
        Me.TBPassword.Size = New System.Drawing.Size(184, 20)
        Me.TBPassword.TabIndex = 1
        Me.TBPassword.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 16)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Password"
        '
        'TBUsername
        '
        Me.TBUsername.Location = New System.Drawing.Point(168, 24)
        Me.TBUsername.Name = "TBUsername"
        Me.TBUsername.Size = New System.Drawing.Size(184, 20)
        Me.TBUsername.TabIndex = 0
        Me.TBUsername.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 16)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Username"
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BtnCancel.Location = New System.Drawing.Point(360, 360)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(72, 24)
        Me.BtnCancel.TabIndex = 4
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnUpload
        '
        Me.BtnUpload.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BtnUpload.Location = New System.Drawing.Point(280, 360)
        Me.BtnUpload.Name = "BtnUpload"
        Me.BtnUpload.Size = New System.Drawing.Size(72, 24)
        Me.BtnUpload.TabIndex = 3
        Me.BtnUpload.Text = "Upload"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cbVerification)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(440, 56)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Form"
        '
        'cbVerification
        '
        Me.cbVerification.Location = New System.Drawing.Point(24, 24)
        Me.cbVerification.Name = "cbVerification"
        Me.cbVerification.Size = New System.Drawing.Size(360, 16)
        Me.cbVerification.TabIndex = 0
        Me.cbVerification.Text = "This form requires local verification"
        '
        'FASUpload
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(458, 391)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnUpload)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FASUpload"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FAS Upload"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
