Partial Class UCAttachments
   Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
   Friend WithEvents btnUpdateAll As System.Windows.Forms.Button
   Friend WithEvents btnUpdate As System.Windows.Forms.Button
   Friend WithEvents lblDate As System.Windows.Forms.Label
   Friend WithEvents Label3 As System.Windows.Forms.Label
   Friend WithEvents lblLocation As System.Windows.Forms.Label
   Friend WithEvents Label2 As System.Windows.Forms.Label
   Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstAttachments As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbName As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents cbLocked As System.Windows.Forms.CheckBox
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Me.btnUpdateAll = New System.Windows.Forms.Button
      Me.btnUpdate = New System.Windows.Forms.Button
      Me.lblDate = New System.Windows.Forms.Label
      Me.Label3 = New System.Windows.Forms.Label
      Me.lblLocation = New System.Windows.Forms.Label
      Me.Label2 = New System.Windows.Forms.Label
      Me.Label1 = New System.Windows.Forms.Label
      Me.lstAttachments = New System.Windows.Forms.ListBox
      Me.GroupBox1 = New System.Windows.Forms.GroupBox
      Me.tbName = New System.Windows.Forms.TextBox
      Me.Label4 = New System.Windows.Forms.Label
      Me.btnAdd = New System.Windows.Forms.Button
      Me.btnRemove = New System.Windows.Forms.Button
      Me.cbLocked = New System.Windows.Forms.CheckBox
      Me.GroupBox1.SuspendLayout()
      Me.SuspendLayout()
      '
      'btnUpdateAll
      '
      Me.btnUpdateAll.Location = New System.Drawing.Point(16, 384)
      Me.btnUpdateAll.Name = "btnUpdateAll"
      Me.btnUpdateAll.Size = New System.Drawing.Size(120, 24)
      Me.btnUpdateAll.TabIndex = 16
      Me.btnUpdateAll.Text = "Update All"
      '
      'btnUpdate
      '
      Me.btnUpdate.Enabled = False
      Me.btnUpdate.Location = New System.Drawing.Point(24, 336)
      Me.btnUpdate.Name = "btnUpdate"
      Me.btnUpdate.Size = New System.Drawing.Size(80, 24)
      Me.btnUpdate.TabIndex = 15
      Me.btnUpdate.Text = "Update"
      '
      'lblDate
      '
      Me.lblDate.Location = New System.Drawing.Point(88, 304)
      Me.lblDate.Name = "lblDate"
      Me.lblDate.Size = New System.Drawing.Size(280, 16)
      Me.lblDate.TabIndex = 14
      '
      'Label3
      '
      Me.Label3.Location = New System.Drawing.Point(24, 304)
      Me.Label3.Name = "Label3"
      Me.Label3.Size = New System.Drawing.Size(56, 16)
      Me.Label3.TabIndex = 13
      Me.Label3.Text = "Modified:"
      '
      'lblLocation
      '
      Me.lblLocation.Location = New System.Drawing.Point(88, 240)
      Me.lblLocation.Name = "lblLocation"
      Me.lblLocation.Size = New System.Drawing.Size(280, 48)
      Me.lblLocation.TabIndex = 12
      '
      'Label2
      '
      Me.Label2.Location = New System.Drawing.Point(24, 240)
      Me.Label2.Name = "Label2"
      Me.Label2.Size = New System.Drawing.Size(56, 16)
      Me.Label2.TabIndex = 11
      Me.Label2.Text = "Location:"
      '
      'Label1
      '
      Me.Label1.Location = New System.Drawing.Point(8, 8)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(240, 16)
      Me.Label1.TabIndex = 10
      Me.Label1.Text = "Attachments Currently Attached To Form"
      '
      'lstAttachments
      '
      Me.lstAttachments.Location = New System.Drawing.Point(16, 32)
      Me.lstAttachments.Name = "lstAttachments"
      Me.lstAttachments.Size = New System.Drawing.Size(360, 82)
      Me.lstAttachments.TabIndex = 9
      '
      'GroupBox1
      '
      Me.GroupBox1.Controls.Add(Me.cbLocked)
      Me.GroupBox1.Controls.Add(Me.tbName)
      Me.GroupBox1.Controls.Add(Me.Label4)
      Me.GroupBox1.Location = New System.Drawing.Point(16, 160)
      Me.GroupBox1.Name = "GroupBox1"
      Me.GroupBox1.Size = New System.Drawing.Size(360, 208)
      Me.GroupBox1.TabIndex = 17
      Me.GroupBox1.TabStop = False
      '
      'tbName
      '
      Me.tbName.Enabled = False
      Me.tbName.Location = New System.Drawing.Point(72, 16)
      Me.tbName.Name = "tbName"
      Me.tbName.Size = New System.Drawing.Size(280, 20)
      Me.tbName.TabIndex = 19
      Me.tbName.Text = ""
      '
      'Label4
      '
      Me.Label4.Location = New System.Drawing.Point(8, 16)
      Me.Label4.Name = "Label4"
      Me.Label4.Size = New System.Drawing.Size(56, 16)
      Me.Label4.TabIndex = 18
      Me.Label4.Text = "Name:"
      '
      'btnAdd
      '
      Me.btnAdd.Location = New System.Drawing.Point(24, 120)
      Me.btnAdd.Name = "btnAdd"
      Me.btnAdd.Size = New System.Drawing.Size(80, 24)
      Me.btnAdd.TabIndex = 18
      Me.btnAdd.Text = "Add"
      '
      'btnRemove
      '
      Me.btnRemove.Location = New System.Drawing.Point(120, 120)
      Me.btnRemove.Name = "btnRemove"
      Me.btnRemove.Size = New System.Drawing.Size(80, 24)
      Me.btnRemove.TabIndex = 19
      Me.btnRemove.Text = "Remove"
      '
      'cbLocked
      '
      Me.cbLocked.Enabled = False
      Me.cbLocked.Location = New System.Drawing.Point(80, 48)
      Me.cbLocked.Name = "cbLocked"
      Me.cbLocked.Size = New System.Drawing.Size(120, 24)
      Me.cbLocked.TabIndex = 20
      Me.cbLocked.Text = "Locked Attachment"
      '
      'UCAttachments
      '
      Me.Controls.Add(Me.btnRemove)
      Me.Controls.Add(Me.btnAdd)
      Me.Controls.Add(Me.btnUpdateAll)
      Me.Controls.Add(Me.btnUpdate)
      Me.Controls.Add(Me.lblDate)
      Me.Controls.Add(Me.Label3)
      Me.Controls.Add(Me.lblLocation)
      Me.Controls.Add(Me.Label2)
      Me.Controls.Add(Me.Label1)
      Me.Controls.Add(Me.lstAttachments)
      Me.Controls.Add(Me.GroupBox1)
      Me.Name = "UCAttachments"
      Me.Size = New System.Drawing.Size(392, 416)
      Me.GroupBox1.ResumeLayout(False)
      Me.ResumeLayout(False)

   End Sub

End Class
