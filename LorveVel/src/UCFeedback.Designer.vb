<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCFeedback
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(UCFeedback))
        Me.BtnDelete = New System.Windows.Forms.Button
        Me.BtnAddNew = New System.Windows.Forms.Button
        Me.LBDescription = New System.Windows.Forms.Label
        Me.TBDescription = New System.Windows.Forms.TextBox
        Me.CBType = New System.Windows.Forms.ComboBox
        Me.LBType = New System.Windows.Forms.Label
        Me.LBName = New System.Windows.Forms.Label
        Me.TBName = New System.Windows.Forms.TextBox
        Me.BtnDown = New System.Windows.Forms.Button
        Me.BtnUp = New System.Windows.Forms.Button
        Me.LBFeedback = New System.Windows.Forms.ListBox
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.STColor = New System.Windows.Forms.Label
        Me.LBText = New System.Windows.Forms.Label
        Me.TBText = New System.Windows.Forms.TextBox
        Me.LBColor = New System.Windows.Forms.Label
        Me.CBTabletDismissable = New System.Windows.Forms.CheckBox
        Me.LBNum = New System.Windows.Forms.Label
        Me.TBNum = New System.Windows.Forms.TextBox
        Me.LBDuration = New System.Windows.Forms.Label
        Me.TBDuration = New System.Windows.Forms.TextBox
        Me.LBInterval = New System.Windows.Forms.Label
        Me.TBInterval = New System.Windows.Forms.TextBox
        Me.LBFrequency = New System.Windows.Forms.Label
        Me.TBFrequency = New System.Windows.Forms.TextBox
        Me.LBAutoDismiss = New System.Windows.Forms.Label
        Me.TBAutoDismiss = New System.Windows.Forms.TextBox
        Me.CBAudioDataName = New System.Windows.Forms.ComboBox
        Me.LBAudioDataName = New System.Windows.Forms.Label
        Me.BTAudioDataName = New System.Windows.Forms.Button
        Me.CBSpeakAs = New System.Windows.Forms.ComboBox
        Me.LBSpeakAs = New System.Windows.Forms.Label
        Me.PNHider = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'BtnDelete
        '
        Me.BtnDelete.Enabled = False
        Me.BtnDelete.Location = New System.Drawing.Point(264, 37)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(56, 32)
        Me.BtnDelete.TabIndex = 4
        Me.BtnDelete.Text = "Delete"
        '
        'BtnAddNew
        '
        Me.BtnAddNew.Location = New System.Drawing.Point(264, 0)
        Me.BtnAddNew.Name = "BtnAddNew"
        Me.BtnAddNew.Size = New System.Drawing.Size(56, 32)
        Me.BtnAddNew.TabIndex = 3
        Me.BtnAddNew.Text = "Add"
        '
        'LBDescription
        '
        Me.LBDescription.Location = New System.Drawing.Point(168, 72)
        Me.LBDescription.Name = "LBDescription"
        Me.LBDescription.Size = New System.Drawing.Size(72, 16)
        Me.LBDescription.TabIndex = 175
        Me.LBDescription.Text = "Description"
        '
        'TBDescription
        '
        Me.TBDescription.Location = New System.Drawing.Point(168, 88)
        Me.TBDescription.Name = "TBDescription"
        Me.TBDescription.Size = New System.Drawing.Size(152, 20)
        Me.TBDescription.TabIndex = 6
        Me.TBDescription.Text = ""
        '
        'CBType
        '
        Me.CBType.Items.AddRange(New Object() {"Dialog", "LED Flash", "Screen Flash", "System Beep", "Wave File", "Speech"})
        Me.CBType.Location = New System.Drawing.Point(0, 128)
        Me.CBType.Name = "CBType"
        Me.CBType.Size = New System.Drawing.Size(112, 21)
        Me.CBType.TabIndex = 7
        '
        'LBType
        '
        Me.LBType.Location = New System.Drawing.Point(0, 112)
        Me.LBType.Name = "LBType"
        Me.LBType.Size = New System.Drawing.Size(40, 16)
        Me.LBType.TabIndex = 174
        Me.LBType.Text = "Type"
        '
        'LBName
        '
        Me.LBName.Location = New System.Drawing.Point(0, 72)
        Me.LBName.Name = "LBName"
        Me.LBName.Size = New System.Drawing.Size(72, 16)
        Me.LBName.TabIndex = 173
        Me.LBName.Text = "Name"
        '
        'TBName
        '
        Me.TBName.Location = New System.Drawing.Point(0, 88)
        Me.TBName.Name = "TBName"
        Me.TBName.Size = New System.Drawing.Size(152, 20)
        Me.TBName.TabIndex = 5
        Me.TBName.Text = ""
        '
        'BtnDown
        '
        Me.BtnDown.Enabled = False
        Me.BtnDown.Image = CType(resources.GetObject("BtnDown.Image"), System.Drawing.Image)
        Me.BtnDown.Location = New System.Drawing.Point(224, 37)
        Me.BtnDown.Name = "BtnDown"
        Me.BtnDown.Size = New System.Drawing.Size(32, 32)
        Me.BtnDown.TabIndex = 2
        '
        'BtnUp
        '
        Me.BtnUp.Enabled = False
        Me.BtnUp.Image = CType(resources.GetObject("BtnUp.Image"), System.Drawing.Image)
        Me.BtnUp.Location = New System.Drawing.Point(224, 0)
        Me.BtnUp.Name = "BtnUp"
        Me.BtnUp.Size = New System.Drawing.Size(32, 32)
        Me.BtnUp.TabIndex = 1
        '
        'LBFeedback
        '
        Me.LBFeedback.Location = New System.Drawing.Point(0, 0)
        Me.LBFeedback.Name = "LBFeedback"
        Me.LBFeedback.Size = New System.Drawing.Size(216, 69)
        Me.LBFeedback.TabIndex = 0
        '
        'STColor
        '
        Me.STColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.STColor.Location = New System.Drawing.Point(152, 216)
        Me.STColor.Name = "STColor"
        Me.STColor.Size = New System.Drawing.Size(24, 24)
        Me.STColor.TabIndex = 10
        '
        'LBText
        '
        Me.LBText.Location = New System.Drawing.Point(0, 160)
        Me.LBText.Name = "LBText"
        Me.LBText.Size = New System.Drawing.Size(72, 16)
        Me.LBText.TabIndex = 178
        Me.LBText.Text = "Text"
        '
        'TBText
        '
        Me.TBText.Location = New System.Drawing.Point(0, 176)
        Me.TBText.Multiline = True
        Me.TBText.Name = "TBText"
        Me.TBText.Size = New System.Drawing.Size(312, 112)
        Me.TBText.TabIndex = 10
        Me.TBText.Text = ""
        '
        'LBColor
        '
        Me.LBColor.Location = New System.Drawing.Point(152, 200)
        Me.LBColor.Name = "LBColor"
        Me.LBColor.Size = New System.Drawing.Size(32, 16)
        Me.LBColor.TabIndex = 179
        Me.LBColor.Text = "Color"
        '
        'CBTabletDismissable
        '
        Me.CBTabletDismissable.Location = New System.Drawing.Point(176, 128)
        Me.CBTabletDismissable.Name = "CBTabletDismissable"
        Me.CBTabletDismissable.Size = New System.Drawing.Size(136, 16)
        Me.CBTabletDismissable.TabIndex = 9
        Me.CBTabletDismissable.Text = "Digitizer-Dismissable"
        '
        'LBNum
        '
        Me.LBNum.Location = New System.Drawing.Point(0, 248)
        Me.LBNum.Name = "LBNum"
        Me.LBNum.Size = New System.Drawing.Size(48, 16)
        Me.LBNum.TabIndex = 182
        Me.LBNum.Text = "Number"
        '
        'TBNum
        '
        Me.TBNum.Location = New System.Drawing.Point(0, 264)
        Me.TBNum.Name = "TBNum"
        Me.TBNum.Size = New System.Drawing.Size(40, 20)
        Me.TBNum.TabIndex = 12
        Me.TBNum.Text = ""
        '
        'LBDuration
        '
        Me.LBDuration.Location = New System.Drawing.Point(72, 248)
        Me.LBDuration.Name = "LBDuration"
        Me.LBDuration.Size = New System.Drawing.Size(80, 16)
        Me.LBDuration.TabIndex = 184
        Me.LBDuration.Text = "Duration (ms)"
        '
        'TBDuration
        '
        Me.TBDuration.Location = New System.Drawing.Point(72, 264)
        Me.TBDuration.Name = "TBDuration"
        Me.TBDuration.Size = New System.Drawing.Size(40, 20)
        Me.TBDuration.TabIndex = 13
        Me.TBDuration.Text = ""
        '
        'LBInterval
        '
        Me.LBInterval.Location = New System.Drawing.Point(152, 248)
        Me.LBInterval.Name = "LBInterval"
        Me.LBInterval.Size = New System.Drawing.Size(80, 16)
        Me.LBInterval.TabIndex = 186
        Me.LBInterval.Text = "Interval (ms)"
        '
        'TBInterval
        '
        Me.TBInterval.Location = New System.Drawing.Point(152, 264)
        Me.TBInterval.Name = "TBInterval"
        Me.TBInterval.Size = New System.Drawing.Size(40, 20)
        Me.TBInterval.TabIndex = 14
        Me.TBInterval.Text = ""
        '
        'LBFrequency
        '
        Me.LBFrequency.Location = New System.Drawing.Point(224, 248)
        Me.LBFrequency.Name = "LBFrequency"
        Me.LBFrequency.Size = New System.Drawing.Size(88, 16)
        Me.LBFrequency.TabIndex = 188
        Me.LBFrequency.Text = "Frequency (Hz)"
        '
        'TBFrequency
        '
        Me.TBFrequency.Location = New System.Drawing.Point(224, 264)
        Me.TBFrequency.Name = "TBFrequency"
        Me.TBFrequency.Size = New System.Drawing.Size(40, 20)
        Me.TBFrequency.TabIndex = 15
        Me.TBFrequency.Text = ""
        '
        'LBAutoDismiss
        '
        Me.LBAutoDismiss.Location = New System.Drawing.Point(120, 112)
        Me.LBAutoDismiss.Name = "LBAutoDismiss"
        Me.LBAutoDismiss.Size = New System.Drawing.Size(96, 16)
        Me.LBAutoDismiss.TabIndex = 190
        Me.LBAutoDismiss.Text = "Auto-dismiss (ms)"
        '
        'TBAutoDismiss
        '
        Me.TBAutoDismiss.Location = New System.Drawing.Point(120, 128)
        Me.TBAutoDismiss.Name = "TBAutoDismiss"
        Me.TBAutoDismiss.Size = New System.Drawing.Size(40, 20)
        Me.TBAutoDismiss.TabIndex = 8
        Me.TBAutoDismiss.Text = ""
        '
        'CBAudioDataName
        '
        Me.CBAudioDataName.Items.AddRange(New Object() {"Validation", "Assignment", "Text Assignment", "Extension", "Action"})
        Me.CBAudioDataName.Location = New System.Drawing.Point(128, 312)
        Me.CBAudioDataName.Name = "CBAudioDataName"
        Me.CBAudioDataName.Size = New System.Drawing.Size(152, 21)
        Me.CBAudioDataName.TabIndex = 16
        '
        'LBAudioDataName
        '
        Me.LBAudioDataName.Location = New System.Drawing.Point(128, 296)
        Me.LBAudioDataName.Name = "LBAudioDataName"
        Me.LBAudioDataName.Size = New System.Drawing.Size(120, 16)
        Me.LBAudioDataName.TabIndex = 192
        Me.LBAudioDataName.Text = "Audio File"
        '
        'BTAudioDataName
        '
        Me.BTAudioDataName.Location = New System.Drawing.Point(288, 312)
        Me.BTAudioDataName.Name = "BTAudioDataName"
        Me.BTAudioDataName.Size = New System.Drawing.Size(24, 24)
        Me.BTAudioDataName.TabIndex = 17
        Me.BTAudioDataName.Text = "..."
        '
        'CBSpeakAs
        '
        Me.CBSpeakAs.Items.AddRange(New Object() {"Characters", "Words"})
        Me.CBSpeakAs.Location = New System.Drawing.Point(0, 312)
        Me.CBSpeakAs.Name = "CBSpeakAs"
        Me.CBSpeakAs.Size = New System.Drawing.Size(104, 21)
        Me.CBSpeakAs.TabIndex = 18
        '
        'LBSpeakAs
        '
        Me.LBSpeakAs.Location = New System.Drawing.Point(0, 296)
        Me.LBSpeakAs.Name = "LBSpeakAs"
        Me.LBSpeakAs.Size = New System.Drawing.Size(120, 16)
        Me.LBSpeakAs.TabIndex = 195
        Me.LBSpeakAs.Text = "Speak As"
        '
        'PNHider
        '
        Me.PNHider.Location = New System.Drawing.Point(0, 72)
        Me.PNHider.Name = "PNHider"
        Me.PNHider.Size = New System.Drawing.Size(320, 280)
        Me.PNHider.TabIndex = 196
        '
        'UCFeedback
        '
        Me.Controls.Add(Me.PNHider)
        Me.Controls.Add(Me.CBSpeakAs)
        Me.Controls.Add(Me.LBSpeakAs)
        Me.Controls.Add(Me.BTAudioDataName)
        Me.Controls.Add(Me.CBAudioDataName)
        Me.Controls.Add(Me.LBAudioDataName)
        Me.Controls.Add(Me.LBAutoDismiss)
        Me.Controls.Add(Me.TBAutoDismiss)
        Me.Controls.Add(Me.LBFrequency)
        Me.Controls.Add(Me.TBFrequency)
        Me.Controls.Add(Me.LBInterval)
        Me.Controls.Add(Me.TBInterval)
        Me.Controls.Add(Me.LBDuration)
        Me.Controls.Add(Me.TBDuration)
        Me.Controls.Add(Me.LBNum)
        Me.Controls.Add(Me.TBNum)
        Me.Controls.Add(Me.CBTabletDismissable)
        Me.Controls.Add(Me.LBColor)
        Me.Controls.Add(Me.LBText)
        Me.Controls.Add(Me.TBText)
        Me.Controls.Add(Me.STColor)
        Me.Controls.Add(Me.BtnDelete)
        Me.Controls.Add(Me.BtnAddNew)
        Me.Controls.Add(Me.LBDescription)
        Me.Controls.Add(Me.TBDescription)
        Me.Controls.Add(Me.CBType)
        Me.Controls.Add(Me.LBType)
        Me.Controls.Add(Me.LBName)
        Me.Controls.Add(Me.TBName)
        Me.Controls.Add(Me.BtnDown)
        Me.Controls.Add(Me.BtnUp)
        Me.Controls.Add(Me.LBFeedback)
        Me.Name = "UCFeedback"
        Me.Size = New System.Drawing.Size(320, 360)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents BtnAddNew As System.Windows.Forms.Button
    Friend WithEvents LBDescription As System.Windows.Forms.Label
    Friend WithEvents TBDescription As System.Windows.Forms.TextBox
    Friend WithEvents CBType As System.Windows.Forms.ComboBox
    Friend WithEvents LBType As System.Windows.Forms.Label
    Friend WithEvents LBName As System.Windows.Forms.Label
    Friend WithEvents TBName As System.Windows.Forms.TextBox
    Friend WithEvents BtnDown As System.Windows.Forms.Button
    Friend WithEvents BtnUp As System.Windows.Forms.Button
    Friend WithEvents LBFeedback As System.Windows.Forms.ListBox
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents STColor As System.Windows.Forms.Label
    Friend WithEvents LBText As System.Windows.Forms.Label
    Friend WithEvents TBText As System.Windows.Forms.TextBox
    Friend WithEvents LBColor As System.Windows.Forms.Label
    Friend WithEvents CBTabletDismissable As System.Windows.Forms.CheckBox
    Friend WithEvents LBNum As System.Windows.Forms.Label
    Friend WithEvents TBNum As System.Windows.Forms.TextBox
    Friend WithEvents LBDuration As System.Windows.Forms.Label
    Friend WithEvents TBDuration As System.Windows.Forms.TextBox
    Friend WithEvents LBInterval As System.Windows.Forms.Label
    Friend WithEvents TBInterval As System.Windows.Forms.TextBox
    Friend WithEvents LBFrequency As System.Windows.Forms.Label
    Friend WithEvents TBFrequency As System.Windows.Forms.TextBox
    Friend WithEvents LBAutoDismiss As System.Windows.Forms.Label
    Friend WithEvents TBAutoDismiss As System.Windows.Forms.TextBox
    Friend WithEvents CBAudioDataName As System.Windows.Forms.ComboBox
    Friend WithEvents BTAudioDataName As System.Windows.Forms.Button
    Friend WithEvents CBSpeakAs As System.Windows.Forms.ComboBox
    Friend WithEvents LBSpeakAs As System.Windows.Forms.Label
    Friend WithEvents LBAudioDataName As System.Windows.Forms.Label
    Friend WithEvents PNHider As System.Windows.Forms.Panel
End Class
