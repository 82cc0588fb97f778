<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MFGridProp
    Inherits LorveVel.MFFormControlProp

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cbAllowSort As System.Windows.Forms.CheckBox
    Friend WithEvents cbAllowEdit As System.Windows.Forms.CheckBox
    Friend WithEvents cbAllowDelete As System.Windows.Forms.CheckBox
    Friend WithEvents cbAllowAdd As System.Windows.Forms.CheckBox
    Friend WithEvents tbDescriptiveColumn As System.Windows.Forms.TextBox
    Friend WithEvents lblColumn As System.Windows.Forms.Label
    Friend WithEvents lblDescriptive As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cbAllowAdd = New System.Windows.Forms.CheckBox()
        Me.cbAllowDelete = New System.Windows.Forms.CheckBox()
        Me.cbAllowEdit = New System.Windows.Forms.CheckBox()
        Me.cbAllowSort = New System.Windows.Forms.CheckBox()
        Me.lblDescriptive = New System.Windows.Forms.Label()
        Me.lblColumn = New System.Windows.Forms.Label()
        Me.tbDescriptiveColumn = New System.Windows.Forms.TextBox()
        Me.Field.SuspendLayout()
        Me.SuspendLayout()
        '
        'Field
        '
        Me.Field.Controls.Add(Me.tbDescriptiveColumn)
        Me.Field.Controls.Add(Me.lblColumn)
        Me.Field.Controls.Add(Me.lblDescriptive)
        Me.Field.Controls.Add(Me.cbAllowSort)
        Me.Field.Controls.Add(Me.cbAllowEdit)
        Me.Field.Controls.Add(Me.cbAllowDelete)
        Me.Field.Controls.Add(Me.cbAllowAdd)
        Me.Field.Controls.SetChildIndex(Me.cbAllowAdd, 0)
        Me.Field.Controls.SetChildIndex(Me.cbAllowDelete, 0)
        Me.Field.Controls.SetChildIndex(Me.cbAllowEdit, 0)
        Me.Field.Controls.SetChildIndex(Me.cbAllowSort, 0)
        Me.Field.Controls.SetChildIndex(Me.lblDescriptive, 0)
        Me.Field.Controls.SetChildIndex(Me.lblColumn, 0)
        Me.Field.Controls.SetChildIndex(Me.tbDescriptiveColumn, 0)
        '
        'cbAllowAdd
        '
        Me.cbAllowAdd.Location = New System.Drawing.Point(80, 137)
        Me.cbAllowAdd.Name = "cbAllowAdd"
        Me.cbAllowAdd.Size = New System.Drawing.Size(200, 24)
        Me.cbAllowAdd.TabIndex = 48
        Me.cbAllowAdd.Text = "Allow Added Rows"
        '
        'cbAllowDelete
        '
        Me.cbAllowDelete.Location = New System.Drawing.Point(80, 167)
        Me.cbAllowDelete.Name = "cbAllowDelete"
        Me.cbAllowDelete.Size = New System.Drawing.Size(200, 24)
        Me.cbAllowDelete.TabIndex = 49
        Me.cbAllowDelete.Text = "Allow Row Deletion"
        '
        'cbAllowEdit
        '
        Me.cbAllowEdit.Location = New System.Drawing.Point(80, 197)
        Me.cbAllowEdit.Name = "cbAllowEdit"
        Me.cbAllowEdit.Size = New System.Drawing.Size(200, 24)
        Me.cbAllowEdit.TabIndex = 50
        Me.cbAllowEdit.Text = "Allow Edit of Items"
        '
        'cbAllowSort
        '
        Me.cbAllowSort.Location = New System.Drawing.Point(80, 227)
        Me.cbAllowSort.Name = "cbAllowSort"
        Me.cbAllowSort.Size = New System.Drawing.Size(200, 24)
        Me.cbAllowSort.TabIndex = 51
        Me.cbAllowSort.Text = "Allow Sorting"
        '
        'lblDescriptive
        '
        Me.lblDescriptive.AutoSize = True
        Me.lblDescriptive.Location = New System.Drawing.Point(8, 257)
        Me.lblDescriptive.Name = "lblDescriptive"
        Me.lblDescriptive.Size = New System.Drawing.Size(60, 13)
        Me.lblDescriptive.TabIndex = 52
        Me.lblDescriptive.Text = "Descriptive"
        Me.lblDescriptive.Visible = False
        '
        'lblColumn
        '
        Me.lblColumn.AutoSize = True
        Me.lblColumn.Location = New System.Drawing.Point(8, 272)
        Me.lblColumn.Name = "lblColumn"
        Me.lblColumn.Size = New System.Drawing.Size(42, 13)
        Me.lblColumn.TabIndex = 53
        Me.lblColumn.Text = "Column"
        Me.lblColumn.Visible = False
        '
        'tbDescriptiveColumn
        '
        Me.tbDescriptiveColumn.Location = New System.Drawing.Point(80, 257)
        Me.tbDescriptiveColumn.Name = "tbDescriptiveColumn"
        Me.tbDescriptiveColumn.Size = New System.Drawing.Size(200, 20)
        Me.tbDescriptiveColumn.TabIndex = 54
        Me.tbDescriptiveColumn.Visible = False
        '
        'MFGridProp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 509)
        Me.Name = "MFGridProp"
        Me.Field.ResumeLayout(False)
        Me.Field.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
