Partial Class GridForm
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

	Friend WithEvents CBUnits As System.Windows.Forms.ComboBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents CBSpacing As System.Windows.Forms.ComboBox
	Friend WithEvents BtnOK As System.Windows.Forms.Button
	Friend WithEvents BtnCancel As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.BtnOK = New System.Windows.Forms.Button()
		Me.BtnCancel = New System.Windows.Forms.Button()
		Me.CBUnits = New System.Windows.Forms.ComboBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.CBSpacing = New System.Windows.Forms.ComboBox()
		Me.SuspendLayout()
		'
		'BtnOK
		'
		Me.BtnOK.Location = New System.Drawing.Point(152, 96)
		Me.BtnOK.Name = "BtnOK"
		Me.BtnOK.Size = New System.Drawing.Size(64, 32)
		Me.BtnOK.TabIndex = 2
		Me.BtnOK.Text = "OK"
		'
		'BtnCancel
		'
		Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.BtnCancel.Location = New System.Drawing.Point(224, 96)
		Me.BtnCancel.Name = "BtnCancel"
		Me.BtnCancel.Size = New System.Drawing.Size(64, 32)
		Me.BtnCancel.TabIndex = 3
		Me.BtnCancel.Text = "Cancel"
		'
		'CBUnits
		'
		Me.CBUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBUnits.Items.AddRange(New Object() {"mm", "cm", "Inches", "Picas", "Points"})
		Me.CBUnits.Location = New System.Drawing.Point(96, 24)
		Me.CBUnits.Name = "CBUnits"
		Me.CBUnits.Size = New System.Drawing.Size(184, 21)
		Me.CBUnits.TabIndex = 0
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 24)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(80, 16)
		Me.Label1.TabIndex = 3
		Me.Label1.Text = "Units"
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(8, 56)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(80, 16)
		Me.Label2.TabIndex = 5
		Me.Label2.Text = "Grid Spacing"
		'
		'CBSpacing
		'
		Me.CBSpacing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBSpacing.Items.AddRange(New Object() {"mm", "cm", "Inches", "Picas", "Points"})
		Me.CBSpacing.Location = New System.Drawing.Point(96, 56)
		Me.CBSpacing.MaxDropDownItems = 10
		Me.CBSpacing.Name = "CBSpacing"
		Me.CBSpacing.Size = New System.Drawing.Size(64, 21)
		Me.CBSpacing.TabIndex = 1
		'
		'GridForm
		'
		Me.AcceptButton = Me.BtnOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.BtnCancel
		Me.ClientSize = New System.Drawing.Size(292, 134)
		Me.ControlBox = False
		Me.Controls.Add(Me.CBSpacing)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.CBUnits)
		Me.Controls.Add(Me.BtnCancel)
		Me.Controls.Add(Me.BtnOK)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "GridForm"
		Me.ShowInTaskbar = False
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Rulers and Grids"
		Me.ResumeLayout(False)

	End Sub

End Class
