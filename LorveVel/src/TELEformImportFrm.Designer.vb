Partial Class TELEformImportFrm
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnImport As System.Windows.Forms.Button
    Friend WithEvents CBDeleteBoxes As System.Windows.Forms.CheckBox
    Friend WithEvents CBAdjustInsets As System.Windows.Forms.CheckBox
    Friend WithEvents CBDeleteInvisible As System.Windows.Forms.CheckBox
    Friend WithEvents CBFloatRich As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnImport = New System.Windows.Forms.Button()
        Me.CBDeleteBoxes = New System.Windows.Forms.CheckBox()
        Me.CBAdjustInsets = New System.Windows.Forms.CheckBox()
        Me.CBDeleteInvisible = New System.Windows.Forms.CheckBox()
        Me.CBFloatRich = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BtnCancel.Location = New System.Drawing.Point(216, 144)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(72, 24)
        Me.BtnCancel.TabIndex = 5
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnImport
        '
        Me.BtnImport.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BtnImport.Location = New System.Drawing.Point(136, 144)
        Me.BtnImport.Name = "BtnImport"
        Me.BtnImport.Size = New System.Drawing.Size(72, 24)
        Me.BtnImport.TabIndex = 4
        Me.BtnImport.Text = "Import"
        '
        'CBDeleteBoxes
        '
        Me.CBDeleteBoxes.Location = New System.Drawing.Point(16, 16)
        Me.CBDeleteBoxes.Name = "CBDeleteBoxes"
        Me.CBDeleteBoxes.Size = New System.Drawing.Size(264, 24)
        Me.CBDeleteBoxes.TabIndex = 0
        Me.CBDeleteBoxes.Text = "Delete ""inset boxes"" and text ""coverups"""
        '
        'CBAdjustInsets
        '
        Me.CBAdjustInsets.Enabled = False
        Me.CBAdjustInsets.Location = New System.Drawing.Point(16, 48)
        Me.CBAdjustInsets.Name = "CBAdjustInsets"
        Me.CBAdjustInsets.Size = New System.Drawing.Size(264, 24)
        Me.CBAdjustInsets.TabIndex = 1
        Me.CBAdjustInsets.Text = "Adjust insets"
        '
        'CBDeleteInvisible
        '
        Me.CBDeleteInvisible.Location = New System.Drawing.Point(16, 80)
        Me.CBDeleteInvisible.Name = "CBDeleteInvisible"
        Me.CBDeleteInvisible.Size = New System.Drawing.Size(264, 24)
        Me.CBDeleteInvisible.TabIndex = 2
        Me.CBDeleteInvisible.Text = "Delete ""invisible"" boxes"
        '
        'CBFloatRich
        '
        Me.CBFloatRich.Location = New System.Drawing.Point(16, 112)
        Me.CBFloatRich.Name = "CBFloatRich"
        Me.CBFloatRich.Size = New System.Drawing.Size(264, 24)
        Me.CBFloatRich.TabIndex = 3
        Me.CBFloatRich.Text = "All floating text is rich text"
        '
        'TELEformImportFrm
        '
        Me.AcceptButton = Me.BtnImport
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(296, 176)
        Me.ControlBox = False
        Me.Controls.Add(Me.CBFloatRich)
        Me.Controls.Add(Me.CBDeleteInvisible)
        Me.Controls.Add(Me.CBAdjustInsets)
        Me.Controls.Add(Me.CBDeleteBoxes)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnImport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TELEformImportFrm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TELEForm Import Options"
        Me.ResumeLayout(False)

    End Sub

End Class
