Option Strict On
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MFRegionProp
    Inherits LorveVel.MFFormControlProp

    'Form overrides Dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LBHideColor As System.Windows.Forms.Label
    Friend WithEvents cbVisible As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbarAlphaColor As System.Windows.Forms.TrackBar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbLockControls As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LBHideColor = New System.Windows.Forms.Label()
        Me.cbLockControls = New System.Windows.Forms.CheckBox()
        Me.cbVisible = New System.Windows.Forms.CheckBox()
        Me.tbarAlphaColor = New System.Windows.Forms.TrackBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Field.SuspendLayout()
        CType(Me.tbarAlphaColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Field
        '
        Me.Field.Controls.Add(Me.Label2)
        Me.Field.Controls.Add(Me.Label1)
        Me.Field.Controls.Add(Me.tbarAlphaColor)
        Me.Field.Controls.Add(Me.cbVisible)
        Me.Field.Controls.Add(Me.cbLockControls)
        Me.Field.Controls.Add(Me.Label4)
        Me.Field.Controls.Add(Me.LBHideColor)
        Me.Field.Controls.SetChildIndex(Me.LBHideColor, 0)
        Me.Field.Controls.SetChildIndex(Me.Label4, 0)
        Me.Field.Controls.SetChildIndex(Me.cbLockControls, 0)
        Me.Field.Controls.SetChildIndex(Me.cbVisible, 0)
        Me.Field.Controls.SetChildIndex(Me.tbarAlphaColor, 0)
        Me.Field.Controls.SetChildIndex(Me.Label1, 0)
        Me.Field.Controls.SetChildIndex(Me.Label2, 0)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 24)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = "Hide Color"
        '
        'LBHideColor
        '
        Me.LBHideColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBHideColor.Location = New System.Drawing.Point(80, 76)
        Me.LBHideColor.Name = "LBHideColor"
        Me.LBHideColor.Size = New System.Drawing.Size(24, 24)
        Me.LBHideColor.TabIndex = 4
        '
        'cbLockControls
        '
        Me.cbLockControls.AutoSize = True
        Me.cbLockControls.Location = New System.Drawing.Point(80, 43)
        Me.cbLockControls.Name = "cbLockControls"
        Me.cbLockControls.Size = New System.Drawing.Size(91, 17)
        Me.cbLockControls.TabIndex = 3
        Me.cbLockControls.Text = "Lock Controls"
        Me.cbLockControls.UseVisualStyleBackColor = True
        '
        'cbVisible
        '
        Me.cbVisible.AutoSize = True
        Me.cbVisible.Location = New System.Drawing.Point(186, 43)
        Me.cbVisible.Name = "cbVisible"
        Me.cbVisible.Size = New System.Drawing.Size(56, 17)
        Me.cbVisible.TabIndex = 4
        Me.cbVisible.Text = "Visible"
        Me.cbVisible.UseVisualStyleBackColor = True
        '
        'tbarAlphaColor
        '
        Me.tbarAlphaColor.Location = New System.Drawing.Point(197, 76)
        Me.tbarAlphaColor.Maximum = 255
        Me.tbarAlphaColor.Name = "tbarAlphaColor"
        Me.tbarAlphaColor.Size = New System.Drawing.Size(140, 45)
        Me.tbarAlphaColor.TabIndex = 6
        Me.tbarAlphaColor.TickStyle = System.Windows.Forms.TickStyle.None
        Me.tbarAlphaColor.Value = 150
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(126, 77)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 24)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Transparent"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(339, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 24)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Opaque"
        '
        'MFRegionProp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 511)
        Me.Name = "MFRegionProp"
        Me.Field.ResumeLayout(False)
        Me.Field.PerformLayout()
        CType(Me.tbarAlphaColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
