Partial Class UCBusinessRules
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
    Friend WithEvents LBBusinessRules As System.Windows.Forms.ListBox
    Friend WithEvents CBNonCritical As System.Windows.Forms.ComboBox
    Friend WithEvents CBScope As System.Windows.Forms.ComboBox
    Friend WithEvents CBType As System.Windows.Forms.ComboBox
    Friend WithEvents TBName As System.Windows.Forms.TextBox
    Friend WithEvents CBSourceField As System.Windows.Forms.ComboBox
    Friend WithEvents LBSourceField As System.Windows.Forms.Label
    Friend WithEvents CBResultField As System.Windows.Forms.ComboBox
    Friend WithEvents CBExtension As System.Windows.Forms.ComboBox
    Friend WithEvents LBExtension As System.Windows.Forms.Label
    Friend WithEvents TBExpression As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TBDescription As System.Windows.Forms.TextBox
    Friend WithEvents BtnBRDelete As System.Windows.Forms.Button
    Friend WithEvents BtnBRAddNew As System.Windows.Forms.Button
    Friend WithEvents LBResultField As System.Windows.Forms.Label
    Friend WithEvents PNHider As System.Windows.Forms.Panel
    Friend WithEvents BNAddExtension As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents BtnFeedback As System.Windows.Forms.Button
    Friend WithEvents LBNonCritical As System.Windows.Forms.Label
    Friend WithEvents LBScope As System.Windows.Forms.Label
    Friend WithEvents LBType As System.Windows.Forms.Label
    Friend WithEvents LBName As System.Windows.Forms.Label
    Friend WithEvents LBDescription As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UCBusinessRules))
        Me.BtnDown = New System.Windows.Forms.Button
        Me.BtnUp = New System.Windows.Forms.Button
        Me.LBBusinessRules = New System.Windows.Forms.ListBox
        Me.LBNonCritical = New System.Windows.Forms.Label
        Me.CBNonCritical = New System.Windows.Forms.ComboBox
        Me.LBScope = New System.Windows.Forms.Label
        Me.CBScope = New System.Windows.Forms.ComboBox
        Me.CBType = New System.Windows.Forms.ComboBox
        Me.LBType = New System.Windows.Forms.Label
        Me.LBName = New System.Windows.Forms.Label
        Me.TBName = New System.Windows.Forms.TextBox
        Me.CBSourceField = New System.Windows.Forms.ComboBox
        Me.LBSourceField = New System.Windows.Forms.Label
        Me.CBResultField = New System.Windows.Forms.ComboBox
        Me.LBResultField = New System.Windows.Forms.Label
        Me.CBExtension = New System.Windows.Forms.ComboBox
        Me.LBExtension = New System.Windows.Forms.Label
        Me.TBExpression = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.LBDescription = New System.Windows.Forms.Label
        Me.TBDescription = New System.Windows.Forms.TextBox
        Me.BtnBRDelete = New System.Windows.Forms.Button
        Me.BtnBRAddNew = New System.Windows.Forms.Button
        Me.BtnFeedback = New System.Windows.Forms.Button
        Me.PNHider = New System.Windows.Forms.Panel
        Me.BNAddExtension = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'BtnDown
        '
        Me.BtnDown.Enabled = False
        Me.BtnDown.Image = CType(resources.GetObject("BtnDown.Image"), System.Drawing.Image)
        Me.BtnDown.Location = New System.Drawing.Point(248, 37)
        Me.BtnDown.Name = "BtnDown"
        Me.BtnDown.Size = New System.Drawing.Size(32, 32)
        Me.BtnDown.TabIndex = 2
        '
        'BtnUp
        '
        Me.BtnUp.Enabled = False
        Me.BtnUp.Image = CType(resources.GetObject("BtnUp.Image"), System.Drawing.Image)
        Me.BtnUp.Location = New System.Drawing.Point(248, 0)
        Me.BtnUp.Name = "BtnUp"
        Me.BtnUp.Size = New System.Drawing.Size(32, 32)
        Me.BtnUp.TabIndex = 1
        '
        'LBBusinessRules
        '
        Me.LBBusinessRules.Location = New System.Drawing.Point(0, 0)
        Me.LBBusinessRules.Name = "LBBusinessRules"
        Me.LBBusinessRules.Size = New System.Drawing.Size(240, 69)
        Me.LBBusinessRules.TabIndex = 0
        '
        'LBNonCritical
        '
        Me.LBNonCritical.Location = New System.Drawing.Point(240, 112)
        Me.LBNonCritical.Name = "LBNonCritical"
        Me.LBNonCritical.Size = New System.Drawing.Size(64, 16)
        Me.LBNonCritical.TabIndex = 152
        Me.LBNonCritical.Text = "Non-critical"
        '
        'CBNonCritical
        '
        Me.CBNonCritical.Items.AddRange(New Object() {"Yes", "No"})
        Me.CBNonCritical.Location = New System.Drawing.Point(248, 128)
        Me.CBNonCritical.Name = "CBNonCritical"
        Me.CBNonCritical.Size = New System.Drawing.Size(56, 21)
        Me.CBNonCritical.TabIndex = 9
        '
        'LBScope
        '
        Me.LBScope.Location = New System.Drawing.Point(152, 112)
        Me.LBScope.Name = "LBScope"
        Me.LBScope.Size = New System.Drawing.Size(40, 16)
        Me.LBScope.TabIndex = 150
        Me.LBScope.Text = "Scope"
        '
        'CBScope
        '
        Me.CBScope.Items.AddRange(New Object() {"Client", "Server"})
        Me.CBScope.Location = New System.Drawing.Point(152, 128)
        Me.CBScope.Name = "CBScope"
        Me.CBScope.Size = New System.Drawing.Size(72, 21)
        Me.CBScope.TabIndex = 8
        '
        'CBType
        '
        Me.CBType.Items.AddRange(New Object() {"Validation", "Assignment", "Text Assignment", "Extension", "Action"})
        Me.CBType.Location = New System.Drawing.Point(8, 128)
        Me.CBType.Name = "CBType"
        Me.CBType.Size = New System.Drawing.Size(128, 21)
        Me.CBType.TabIndex = 7
        '
        'LBType
        '
        Me.LBType.Location = New System.Drawing.Point(8, 112)
        Me.LBType.Name = "LBType"
        Me.LBType.Size = New System.Drawing.Size(40, 16)
        Me.LBType.TabIndex = 147
        Me.LBType.Text = "Type"
        '
        'LBName
        '
        Me.LBName.Location = New System.Drawing.Point(8, 72)
        Me.LBName.Name = "LBName"
        Me.LBName.Size = New System.Drawing.Size(72, 16)
        Me.LBName.TabIndex = 146
        Me.LBName.Text = "Name"
        '
        'TBName
        '
        Me.TBName.Location = New System.Drawing.Point(8, 88)
        Me.TBName.Name = "TBName"
        Me.TBName.Size = New System.Drawing.Size(144, 20)
        Me.TBName.TabIndex = 5
        Me.TBName.Text = ""
        '
        'CBSourceField
        '
        Me.CBSourceField.Location = New System.Drawing.Point(8, 208)
        Me.CBSourceField.Name = "CBSourceField"
        Me.CBSourceField.Size = New System.Drawing.Size(240, 21)
        Me.CBSourceField.TabIndex = 13
        '
        'LBSourceField
        '
        Me.LBSourceField.Location = New System.Drawing.Point(8, 192)
        Me.LBSourceField.Name = "LBSourceField"
        Me.LBSourceField.Size = New System.Drawing.Size(112, 16)
        Me.LBSourceField.TabIndex = 153
        Me.LBSourceField.Text = "Source Field"
        '
        'CBResultField
        '
        Me.CBResultField.Location = New System.Drawing.Point(8, 248)
        Me.CBResultField.Name = "CBResultField"
        Me.CBResultField.Size = New System.Drawing.Size(240, 21)
        Me.CBResultField.TabIndex = 14
        '
        'LBResultField
        '
        Me.LBResultField.Location = New System.Drawing.Point(8, 232)
        Me.LBResultField.Name = "LBResultField"
        Me.LBResultField.Size = New System.Drawing.Size(112, 16)
        Me.LBResultField.TabIndex = 155
        Me.LBResultField.Text = "Destination Field"
        '
        'CBExtension
        '
        Me.CBExtension.Location = New System.Drawing.Point(8, 168)
        Me.CBExtension.Name = "CBExtension"
        Me.CBExtension.Size = New System.Drawing.Size(144, 21)
        Me.CBExtension.TabIndex = 10
        '
        'LBExtension
        '
        Me.LBExtension.Location = New System.Drawing.Point(8, 152)
        Me.LBExtension.Name = "LBExtension"
        Me.LBExtension.Size = New System.Drawing.Size(112, 16)
        Me.LBExtension.TabIndex = 157
        Me.LBExtension.Text = "Extension"
        '
        'TBExpression
        '
        Me.TBExpression.Location = New System.Drawing.Point(8, 296)
        Me.TBExpression.Multiline = True
        Me.TBExpression.Name = "TBExpression"
        Me.TBExpression.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TBExpression.Size = New System.Drawing.Size(336, 80)
        Me.TBExpression.TabIndex = 15
        Me.TBExpression.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 280)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 16)
        Me.Label2.TabIndex = 160
        Me.Label2.Text = "Expression"
        '
        'LBDescription
        '
        Me.LBDescription.Location = New System.Drawing.Point(168, 72)
        Me.LBDescription.Name = "LBDescription"
        Me.LBDescription.Size = New System.Drawing.Size(72, 16)
        Me.LBDescription.TabIndex = 163
        Me.LBDescription.Text = "Description"
        '
        'TBDescription
        '
        Me.TBDescription.Location = New System.Drawing.Point(168, 88)
        Me.TBDescription.Name = "TBDescription"
        Me.TBDescription.Size = New System.Drawing.Size(136, 20)
        Me.TBDescription.TabIndex = 6
        Me.TBDescription.Text = ""
        '
        'BtnBRDelete
        '
        Me.BtnBRDelete.Enabled = False
        Me.BtnBRDelete.Location = New System.Drawing.Point(288, 37)
        Me.BtnBRDelete.Name = "BtnBRDelete"
        Me.BtnBRDelete.Size = New System.Drawing.Size(56, 32)
        Me.BtnBRDelete.TabIndex = 4
        Me.BtnBRDelete.Text = "Delete"
        '
        'BtnBRAddNew
        '
        Me.BtnBRAddNew.Location = New System.Drawing.Point(288, 0)
        Me.BtnBRAddNew.Name = "BtnBRAddNew"
        Me.BtnBRAddNew.Size = New System.Drawing.Size(56, 32)
        Me.BtnBRAddNew.TabIndex = 3
        Me.BtnBRAddNew.Text = "Add"
        '
        'BtnFeedback
        '
        Me.BtnFeedback.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnFeedback.Location = New System.Drawing.Point(240, 168)
        Me.BtnFeedback.Name = "BtnFeedback"
        Me.BtnFeedback.Size = New System.Drawing.Size(64, 24)
        Me.BtnFeedback.TabIndex = 12
        Me.BtnFeedback.Text = "Feedback"
        '
        'PNHider
        '
        Me.PNHider.Location = New System.Drawing.Point(0, 72)
        Me.PNHider.Name = "PNHider"
        Me.PNHider.Size = New System.Drawing.Size(352, 304)
        Me.PNHider.TabIndex = 164
        '
        'BNAddExtension
        '
        Me.BNAddExtension.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BNAddExtension.Location = New System.Drawing.Point(168, 168)
        Me.BNAddExtension.Name = "BNAddExtension"
        Me.BNAddExtension.Size = New System.Drawing.Size(24, 24)
        Me.BNAddExtension.TabIndex = 11
        Me.BNAddExtension.Text = "..."
        '
        'UCBusinessRules
        '
        Me.Controls.Add(Me.PNHider)
        Me.Controls.Add(Me.BNAddExtension)
        Me.Controls.Add(Me.BtnFeedback)
        Me.Controls.Add(Me.BtnBRDelete)
        Me.Controls.Add(Me.BtnBRAddNew)
        Me.Controls.Add(Me.LBDescription)
        Me.Controls.Add(Me.TBDescription)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TBExpression)
        Me.Controls.Add(Me.CBExtension)
        Me.Controls.Add(Me.LBExtension)
        Me.Controls.Add(Me.CBResultField)
        Me.Controls.Add(Me.LBResultField)
        Me.Controls.Add(Me.CBSourceField)
        Me.Controls.Add(Me.LBSourceField)
        Me.Controls.Add(Me.LBNonCritical)
        Me.Controls.Add(Me.CBNonCritical)
        Me.Controls.Add(Me.LBScope)
        Me.Controls.Add(Me.CBScope)
        Me.Controls.Add(Me.CBType)
        Me.Controls.Add(Me.LBType)
        Me.Controls.Add(Me.LBName)
        Me.Controls.Add(Me.TBName)
        Me.Controls.Add(Me.BtnDown)
        Me.Controls.Add(Me.BtnUp)
        Me.Controls.Add(Me.LBBusinessRules)
        Me.Name = "UCBusinessRules"
        Me.Size = New System.Drawing.Size(352, 384)
        Me.ResumeLayout(False)

    End Sub

End Class
