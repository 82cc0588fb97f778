<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NOSUpload
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnUpload As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TBFASServer As System.Windows.Forms.TextBox
    Friend WithEvents ServerLabel As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnUpload = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TBFASServer = New System.Windows.Forms.TextBox()
        Me.ServerLabel = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout
        Me.SuspendLayout
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BtnCancel.Location = New System.Drawing.Point(376, 88)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(72, 24)
        Me.BtnCancel.TabIndex = 7
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnUpload
        '
        Me.BtnUpload.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BtnUpload.Location = New System.Drawing.Point(296, 88)
        Me.BtnUpload.Name = "BtnUpload"
        Me.BtnUpload.Size = New System.Drawing.Size(72, 24)
        Me.BtnUpload.TabIndex = 6
        Me.BtnUpload.Text = "Upload"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.TBFASServer)
        Me.GroupBox1.Controls.Add(Me.ServerLabel)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 72)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Hosts"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(168, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 16)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "Server Name / IP"
        '
        'TBFASServer
        '
        Me.TBFASServer.Location = New System.Drawing.Point(168, 40)
        Me.TBFASServer.Name = "TBFASServer"
        Me.TBFASServer.Size = New System.Drawing.Size(264, 20)
        Me.TBFASServer.TabIndex = 2
        Me.TBFASServer.Text = ""
        '
        'ServerLabel
        '
        Me.ServerLabel.Location = New System.Drawing.Point(16, 24)
        Me.ServerLabel.Name = "ServerLabel"
        Me.ServerLabel.Size = New System.Drawing.Size(152, 24)
        Me.ServerLabel.TabIndex = 16
        me.ServerLabel.Text = Globals.rm.GetBrandedString("ProductFamily") & " On Demand Server"
        '
        'NOSUpload
        '
        Me.AcceptButton = Me.BtnUpload
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(458, 119)
        Me.ControlBox = false
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnUpload)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "NOSUpload"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Upload to Network Open Services"
        Me.GroupBox1.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
End Class
