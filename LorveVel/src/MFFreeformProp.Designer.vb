<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MFFreeformProp
    Inherits MFFormControlProp

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents CBAutoRecognize As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents CBCustomLexicon As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents gbReco As System.Windows.Forms.GroupBox
    Friend WithEvents cbType As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CBLexicon As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CBAutoRecognize = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.CBCustomLexicon = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CBLexicon = New System.Windows.Forms.ComboBox()
        Me.gbReco = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbType = New System.Windows.Forms.ComboBox()
        Me.Field.SuspendLayout()
        Me.gbReco.SuspendLayout()
        Me.SuspendLayout()
        '
        'Field
        '
        Me.Field.Controls.Add(Me.cbType)
        Me.Field.Controls.Add(Me.Label6)
        Me.Field.Controls.Add(Me.gbReco)
        Me.Field.Controls.SetChildIndex(Me.gbReco, 0)
        Me.Field.Controls.SetChildIndex(Me.Label6, 0)
        Me.Field.Controls.SetChildIndex(Me.cbType, 0)
        '
        'CBAutoRecognize
        '
        Me.CBAutoRecognize.Location = New System.Drawing.Point(72, 19)
        Me.CBAutoRecognize.Name = "CBAutoRecognize"
        Me.CBAutoRecognize.Size = New System.Drawing.Size(104, 24)
        Me.CBAutoRecognize.TabIndex = 0
        Me.CBAutoRecognize.Text = "Auto-Recognize"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 78)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(42, 13)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "Custom"
        '
        'CBCustomLexicon
        '
        Me.CBCustomLexicon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBCustomLexicon.Enabled = False
        Me.CBCustomLexicon.Location = New System.Drawing.Point(72, 78)
        Me.CBCustomLexicon.Name = "CBCustomLexicon"
        Me.CBCustomLexicon.Size = New System.Drawing.Size(200, 21)
        Me.CBCustomLexicon.TabIndex = 4
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 49)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(44, 13)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Lexicon"
        '
        'CBLexicon
        '
        Me.CBLexicon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBLexicon.Items.AddRange(New Object() {"None", "City", "Country", "Date", "Email", "First Name", "Free", "Last Name", "Nationality", "Number", "Phone Number", "Price", "Text", "Time", "URL", "US State", "US State Abbreviation", "Zipcode", "Custom"})
        Me.CBLexicon.Location = New System.Drawing.Point(72, 49)
        Me.CBLexicon.MaxDropDownItems = 19
        Me.CBLexicon.Name = "CBLexicon"
        Me.CBLexicon.Size = New System.Drawing.Size(200, 21)
        Me.CBLexicon.TabIndex = 2
        '
        'gbReco
        '
        Me.gbReco.Controls.Add(Me.Label13)
        Me.gbReco.Controls.Add(Me.CBAutoRecognize)
        Me.gbReco.Controls.Add(Me.CBCustomLexicon)
        Me.gbReco.Controls.Add(Me.Label12)
        Me.gbReco.Controls.Add(Me.CBLexicon)
        Me.gbReco.Location = New System.Drawing.Point(8, 227)
        Me.gbReco.Name = "gbReco"
        Me.gbReco.Size = New System.Drawing.Size(360, 113)
        Me.gbReco.TabIndex = 10
        Me.gbReco.TabStop = False
        Me.gbReco.Text = "Recognition Settings"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 200)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Type"
        '
        'cbType
        '
        Me.cbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbType.Items.AddRange(New Object() {"Drawing / Diagram", "Signature", "Text Entry"})
        Me.cbType.Location = New System.Drawing.Point(80, 200)
        Me.cbType.MaxDropDownItems = 19
        Me.cbType.Name = "cbType"
        Me.cbType.Size = New System.Drawing.Size(200, 21)
        Me.cbType.TabIndex = 9
        '
        'MFFreeformProp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 509)
        Me.Name = "MFFreeformProp"
        Me.Field.ResumeLayout(False)
        Me.Field.PerformLayout()
        Me.gbReco.ResumeLayout(False)
        Me.gbReco.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
