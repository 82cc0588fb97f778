Option Strict On
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TabOrder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents UcTabOrder1 As LorveVel.UCTabOrder
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents STPage As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbPages As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UcTabOrder1 = New LorveVel.UCTabOrder()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.STPage = New System.Windows.Forms.Label()
        Me.cbPages = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'UcTabOrder1
        '
        Me.UcTabOrder1.Location = New System.Drawing.Point(8, 48)
        Me.UcTabOrder1.Name = "UcTabOrder1"
        Me.UcTabOrder1.Size = New System.Drawing.Size(360, 352)
        Me.UcTabOrder1.TabIndex = 0
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(280, 416)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(88, 32)
        Me.BtnCancel.TabIndex = 4
        Me.BtnCancel.Text = "&Cancel"
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(184, 416)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(88, 32)
        Me.BtnOK.TabIndex = 3
        Me.BtnOK.Text = "OK"
        '
        'STPage
        '
        Me.STPage.Location = New System.Drawing.Point(88, 16)
        Me.STPage.Name = "STPage"
        Me.STPage.Size = New System.Drawing.Size(160, 16)
        Me.STPage.TabIndex = 48
        Me.STPage.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.STPage.Visible = False
        '
        'cbPages
        '
        Me.cbPages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPages.Location = New System.Drawing.Point(48, 16)
        Me.cbPages.Name = "cbPages"
        Me.cbPages.Size = New System.Drawing.Size(280, 21)
        Me.cbPages.TabIndex = 50
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 16)
        Me.Label1.TabIndex = 51
        Me.Label1.Text = "Page"
        '
        'TabOrder
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(378, 456)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbPages)
        Me.Controls.Add(Me.STPage)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.UcTabOrder1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "TabOrder"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Tab Order"
        Me.ResumeLayout(False)

    End Sub

End Class
