<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCTabOrder
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnDown As System.Windows.Forms.Button
    Friend WithEvents BtnUp As System.Windows.Forms.Button
    Friend WithEvents LBControls As System.Windows.Forms.ListBox
    Friend WithEvents BtnSortByPosition As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UCTabOrder))
        Me.LBControls = New System.Windows.Forms.ListBox
        Me.BtnDown = New System.Windows.Forms.Button
        Me.BtnUp = New System.Windows.Forms.Button
        Me.BtnSortByPosition = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LBControls
        '
        Me.LBControls.Location = New System.Drawing.Point(0, 0)
        Me.LBControls.Name = "LBControls"
        Me.LBControls.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.LBControls.Size = New System.Drawing.Size(320, 316)
        Me.LBControls.TabIndex = 0
        '
        'BtnDown
        '
        Me.BtnDown.Enabled = False
        Me.BtnDown.Image = CType(resources.GetObject("BtnDown.Image"), System.Drawing.Image)
        Me.BtnDown.Location = New System.Drawing.Point(328, 64)
        Me.BtnDown.Name = "BtnDown"
        Me.BtnDown.Size = New System.Drawing.Size(32, 56)
        Me.BtnDown.TabIndex = 2
        '
        'BtnUp
        '
        Me.BtnUp.Enabled = False
        Me.BtnUp.Image = CType(resources.GetObject("BtnUp.Image"), System.Drawing.Image)
        Me.BtnUp.Location = New System.Drawing.Point(328, 0)
        Me.BtnUp.Name = "BtnUp"
        Me.BtnUp.Size = New System.Drawing.Size(32, 56)
        Me.BtnUp.TabIndex = 1
        '
        'BtnSortByPosition
        '
        Me.BtnSortByPosition.Location = New System.Drawing.Point(224, 320)
        Me.BtnSortByPosition.Name = "BtnSortByPosition"
        Me.BtnSortByPosition.Size = New System.Drawing.Size(96, 24)
        Me.BtnSortByPosition.TabIndex = 3
        Me.BtnSortByPosition.Text = "Sort By Position"
        '
        'UCTabOrder
        '
        Me.Controls.Add(Me.BtnSortByPosition)
        Me.Controls.Add(Me.BtnDown)
        Me.Controls.Add(Me.BtnUp)
        Me.Controls.Add(Me.LBControls)
        Me.Name = "UCTabOrder"
        Me.Size = New System.Drawing.Size(360, 344)
        Me.ResumeLayout(False)

    End Sub

End Class
