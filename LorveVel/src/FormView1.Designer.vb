<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormView1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormView1))
        Me.PDCtl = New AxPOLARDRAW20Lib.AxPOLARDraw
        CType(Me.PDCtl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PDCtl
        '
        Me.PDCtl.AllowDrop = True
        Me.PDCtl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PDCtl.Location = New System.Drawing.Point(0, 0)
        Me.PDCtl.Name = "PDCtl"
        Me.PDCtl.OcxState = CType(resources.GetObject("PDCtl.OcxState"), System.Windows.Forms.AxHost.State)
        Me.PDCtl.Size = New System.Drawing.Size(292, 266)
        Me.PDCtl.TabIndex = 10
        '
        'FormView1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.PDCtl)
        Me.Name = "FormView1"
        Me.Text = "FormView1"
        CType(Me.PDCtl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PDCtl As AxPOLARDRAW20Lib.AxPOLARDraw
End Class
