<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MFAudioAnnotationProp
    Inherits LorveVel.MFFormControlProp

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Me.CBStereo = New System.Windows.Forms.CheckBox()
        Me.CBBitRate = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CBSampleRate = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbShowButtons = New System.Windows.Forms.CheckBox()
        Me.Field.SuspendLayout()
        Me.SuspendLayout()
        '
        'Field
        '
        Me.Field.Controls.Add(Me.cbShowButtons)
        Me.Field.Controls.Add(Me.Label2)
        Me.Field.Controls.Add(Me.CBSampleRate)
        Me.Field.Controls.Add(Me.Label1)
        Me.Field.Controls.Add(Me.CBBitRate)
        Me.Field.Controls.Add(Me.CBStereo)
        Me.Field.Controls.SetChildIndex(Me.CBStereo, 0)
        Me.Field.Controls.SetChildIndex(Me.CBBitRate, 0)
        Me.Field.Controls.SetChildIndex(Me.Label1, 0)
        Me.Field.Controls.SetChildIndex(Me.CBSampleRate, 0)
        Me.Field.Controls.SetChildIndex(Me.Label2, 0)
        Me.Field.Controls.SetChildIndex(Me.cbShowButtons, 0)
        '
        'CBStereo
        '
        Me.CBStereo.Location = New System.Drawing.Point(176, 176)
        Me.CBStereo.Name = "CBStereo"
        Me.CBStereo.Size = New System.Drawing.Size(64, 16)
        Me.CBStereo.TabIndex = 8
        Me.CBStereo.Text = "Stereo"
        '
        'CBBitRate
        '
        Me.CBBitRate.Items.AddRange(New Object() {"8 bit", "16 bit"})
        Me.CBBitRate.Location = New System.Drawing.Point(88, 168)
        Me.CBBitRate.Name = "CBBitRate"
        Me.CBBitRate.Size = New System.Drawing.Size(72, 21)
        Me.CBBitRate.TabIndex = 43
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 168)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Bit Depth"
        '
        'CBSampleRate
        '
        Me.CBSampleRate.Items.AddRange(New Object() {"5000 Hz", "8000 Hz", "11025 Hz", "22050 Hz", "44100 Hz"})
        Me.CBSampleRate.Location = New System.Drawing.Point(88, 136)
        Me.CBSampleRate.Name = "CBSampleRate"
        Me.CBSampleRate.Size = New System.Drawing.Size(96, 21)
        Me.CBSampleRate.TabIndex = 45
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "Sample Rate"
        '
        'cbShowButtons
        '
        Me.cbShowButtons.Location = New System.Drawing.Point(80, 256)
        Me.cbShowButtons.Name = "cbShowButtons"
        Me.cbShowButtons.Size = New System.Drawing.Size(104, 24)
        Me.cbShowButtons.TabIndex = 9
        Me.cbShowButtons.Text = "Show Buttons"
        '
        'MFAudioAnnotationProp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 509)
        Me.Name = "MFAudioAnnotationProp"
        Me.Field.ResumeLayout(False)
        Me.Field.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CBStereo As System.Windows.Forms.CheckBox
    Friend WithEvents CBBitRate As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CBSampleRate As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbShowButtons As System.Windows.Forms.CheckBox
End Class
