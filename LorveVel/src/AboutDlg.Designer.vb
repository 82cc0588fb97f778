<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutDlg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbCLR As System.Windows.Forms.Label
    Friend WithEvents label7 As System.Windows.Forms.Label
    Friend WithEvents lbOS As System.Windows.Forms.Label
    Friend WithEvents label6 As System.Windows.Forms.Label
    Friend WithEvents lbLicense As System.Windows.Forms.Label
    Friend WithEvents label5 As System.Windows.Forms.Label
    Friend WithEvents lbCopyright As System.Windows.Forms.Label
    Friend WithEvents lblExpires As System.Windows.Forms.Label
    Friend WithEvents lbNumSeats As System.Windows.Forms.Label
    Friend WithEvents lbLicensee As System.Windows.Forms.Label
    Friend WithEvents lbVersion As System.Windows.Forms.Label
    Friend WithEvents label3 As System.Windows.Forms.Label
    Friend WithEvents label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblPOD As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnUpdateLicense As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnCopy As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.panel1 = New System.Windows.Forms.Panel()
        Me.lbCLR = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.lbOS = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.lbLicense = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.lbCopyright = New System.Windows.Forms.Label()
        Me.lblExpires = New System.Windows.Forms.Label()
        Me.lbNumSeats = New System.Windows.Forms.Label()
        Me.lbLicensee = New System.Windows.Forms.Label()
        Me.lbVersion = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.lblPOD = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnUpdateLicense = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(8, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(500, 150)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'BtnOK
        '
        Me.BtnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnOK.Location = New System.Drawing.Point(414, 439)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(88, 32)
        Me.BtnOK.TabIndex = 1
        Me.BtnOK.Text = "OK"
        '
        'panel1
        '
        Me.panel1.BackColor = System.Drawing.Color.White
        Me.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panel1.Controls.Add(Me.btnUpdateLicense)
        Me.panel1.Controls.Add(Me.Label1)
        Me.panel1.Controls.Add(Me.lblPOD)
        Me.panel1.Controls.Add(Me.Label8)
        Me.panel1.Controls.Add(Me.lbCLR)
        Me.panel1.Controls.Add(Me.label7)
        Me.panel1.Controls.Add(Me.lbOS)
        Me.panel1.Controls.Add(Me.label6)
        Me.panel1.Controls.Add(Me.lbLicense)
        Me.panel1.Controls.Add(Me.label5)
        Me.panel1.Controls.Add(Me.lbCopyright)
        Me.panel1.Controls.Add(Me.lblExpires)
        Me.panel1.Controls.Add(Me.lbNumSeats)
        Me.panel1.Controls.Add(Me.lbLicensee)
        Me.panel1.Controls.Add(Me.lbVersion)
        Me.panel1.Controls.Add(Me.label3)
        Me.panel1.Controls.Add(Me.label2)
        Me.panel1.Controls.Add(Me.Label4)
        Me.panel1.ForeColor = System.Drawing.Color.Transparent
        Me.panel1.Location = New System.Drawing.Point(16, 160)
        Me.panel1.Name = "panel1"
        Me.panel1.Size = New System.Drawing.Size(488, 273)
        Me.panel1.TabIndex = 4
        '
        'lbCLR
        '
        Me.lbCLR.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbCLR.Location = New System.Drawing.Point(88, 68)
        Me.lbCLR.Name = "lbCLR"
        Me.lbCLR.Size = New System.Drawing.Size(392, 16)
        Me.lbCLR.TabIndex = 14
        '
        'label7
        '
        Me.label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.label7.Location = New System.Drawing.Point(8, 68)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(72, 16)
        Me.label7.TabIndex = 13
        Me.label7.Text = "CLR Version:"
        '
        'lbOS
        '
        Me.lbOS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbOS.Location = New System.Drawing.Point(88, 48)
        Me.lbOS.Name = "lbOS"
        Me.lbOS.Size = New System.Drawing.Size(392, 16)
        Me.lbOS.TabIndex = 12
        '
        'label6
        '
        Me.label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.label6.Location = New System.Drawing.Point(8, 48)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(72, 16)
        Me.label6.TabIndex = 11
        Me.label6.Text = "OS Version:"
        '
        'lbLicense
        '
        Me.lbLicense.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbLicense.Location = New System.Drawing.Point(88, 165)
        Me.lbLicense.Name = "lbLicense"
        Me.lbLicense.Size = New System.Drawing.Size(392, 16)
        Me.lbLicense.TabIndex = 10
        '
        'label5
        '
        Me.label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.label5.Location = New System.Drawing.Point(8, 166)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(72, 16)
        Me.label5.TabIndex = 9
        Me.label5.Text = "License:"
        '
        'lbCopyright
        '
        Me.lbCopyright.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbCopyright.Location = New System.Drawing.Point(88, 28)
        Me.lbCopyright.Name = "lbCopyright"
        Me.lbCopyright.Size = New System.Drawing.Size(392, 16)
        Me.lbCopyright.TabIndex = 8
        '
        'lblExpires
        '
        Me.lblExpires.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExpires.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblExpires.Location = New System.Drawing.Point(88, 188)
        Me.lblExpires.Name = "lblExpires"
        Me.lblExpires.Size = New System.Drawing.Size(389, 16)
        Me.lblExpires.TabIndex = 6
        '
        'lbNumSeats
        '
        Me.lbNumSeats.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbNumSeats.Location = New System.Drawing.Point(88, 116)
        Me.lbNumSeats.Name = "lbNumSeats"
        Me.lbNumSeats.Size = New System.Drawing.Size(56, 16)
        Me.lbNumSeats.TabIndex = 5
        '
        'lbLicensee
        '
        Me.lbLicensee.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbLicensee.Location = New System.Drawing.Point(88, 96)
        Me.lbLicensee.Name = "lbLicensee"
        Me.lbLicensee.Size = New System.Drawing.Size(392, 16)
        Me.lbLicensee.TabIndex = 4
        '
        'lbVersion
        '
        Me.lbVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbVersion.Location = New System.Drawing.Point(88, 8)
        Me.lbVersion.Name = "lbVersion"
        Me.lbVersion.Size = New System.Drawing.Size(136, 16)
        Me.lbVersion.TabIndex = 3
        '
        'label3
        '
        Me.label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.label3.Location = New System.Drawing.Point(8, 8)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(48, 16)
        Me.label3.TabIndex = 2
        Me.label3.Text = "Version:"
        '
        'label2
        '
        Me.label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.label2.Location = New System.Drawing.Point(8, 116)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(72, 16)
        Me.label2.TabIndex = 1
        Me.label2.Text = "No. of Seats:"
        '
        'Label4
        '
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Licensed to:"
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCopy.Location = New System.Drawing.Point(16, 438)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(120, 32)
        Me.btnCopy.TabIndex = 6
        Me.btnCopy.Text = "Copy to Clipboard"
        '
        'lblPOD
        '
        Me.lblPOD.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPOD.Location = New System.Drawing.Point(88, 142)
        Me.lblPOD.Name = "lblPOD"
        Me.lblPOD.Size = New System.Drawing.Size(392, 16)
        Me.lblPOD.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(8, 138)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 28)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "Print on Demand:"
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 188)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Expires:"
        '
        'btnUpdateLicense
        '
        Me.btnUpdateLicense.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateLicense.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUpdateLicense.ForeColor = System.Drawing.Color.Black
        Me.btnUpdateLicense.Location = New System.Drawing.Point(3, 236)
        Me.btnUpdateLicense.Name = "btnUpdateLicense"
        Me.btnUpdateLicense.Size = New System.Drawing.Size(120, 32)
        Me.btnUpdateLicense.TabIndex = 7
        Me.btnUpdateLicense.Text = "Update License"
        '
        'AboutDlg
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(514, 475)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.panel1)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutDlg"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About LorveVel"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
