<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRichText
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	Private components As System.ComponentModel.IContainer
	Friend WithEvents BtnCancel As System.Windows.Forms.Button
	Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents SpellCheckRichText1 As PolarSpellChecker.SpellCheckRichText
	Friend WithEvents SandBarManager1 As TD.SandBar.SandBarManager
	Friend WithEvents leftSandBarDock As TD.SandBar.ToolBarContainer
	Friend WithEvents rightSandBarDock As TD.SandBar.ToolBarContainer
	Friend WithEvents bottomSandBarDock As TD.SandBar.ToolBarContainer
	Friend WithEvents topSandBarDock As TD.SandBar.ToolBarContainer
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents ButtonItem4 As TD.SandBar.ButtonItem
	Friend WithEvents ButtonItem5 As TD.SandBar.ButtonItem
	Friend WithEvents ButtonItem6 As TD.SandBar.ButtonItem
	Friend WithEvents FormatToolbar As TD.SandBar.ToolBar
	Friend WithEvents CBITypeface As TD.SandBar.ComboBoxItem
	Friend WithEvents CBIFontSize As TD.SandBar.ComboBoxItem
	Friend WithEvents BIBold As TD.SandBar.ButtonItem
	Friend WithEvents BIItalic As TD.SandBar.ButtonItem
	Friend WithEvents BIUnderline As TD.SandBar.ButtonItem
	Friend WithEvents BIStrikeout As TD.SandBar.ButtonItem
	Friend WithEvents CPIColor As ColorPickerItem
	Friend WithEvents CPIFontColor As ColorPickerItem = New ColorPickerItem()
	Friend WithEvents MenuBar1 As TD.SandBar.MenuBar
	Friend WithEvents CMBISpellSuggestions As TD.SandBar.ContextMenuBarItem
	Friend WithEvents MBICut As TD.SandBar.MenuButtonItem
	Friend WithEvents MBICopy As TD.SandBar.MenuButtonItem
	Friend WithEvents MBIPaste As TD.SandBar.MenuButtonItem

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FrmRichText))
		Me.BtnCancel = New System.Windows.Forms.Button()
		Me.BtnOK = New System.Windows.Forms.Button()
        Me.SpellCheckRichText1 = New PolarSpellChecker.SpellCheckRichText()
		Me.SandBarManager1 = New TD.SandBar.SandBarManager()
		Me.bottomSandBarDock = New TD.SandBar.ToolBarContainer()
		Me.leftSandBarDock = New TD.SandBar.ToolBarContainer()
		Me.rightSandBarDock = New TD.SandBar.ToolBarContainer()
		Me.topSandBarDock = New TD.SandBar.ToolBarContainer()
		Me.MenuBar1 = New TD.SandBar.MenuBar()
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.CMBISpellSuggestions = New TD.SandBar.ContextMenuBarItem()
		Me.MBICut = New TD.SandBar.MenuButtonItem()
		Me.MBICopy = New TD.SandBar.MenuButtonItem()
		Me.MBIPaste = New TD.SandBar.MenuButtonItem()
		Me.FormatToolbar = New TD.SandBar.ToolBar()
		Me.CBITypeface = New TD.SandBar.ComboBoxItem()
		Me.CBIFontSize = New TD.SandBar.ComboBoxItem()
		Me.CPIColor = New ColorPickerItem()
		Me.BIBold = New TD.SandBar.ButtonItem()
		Me.BIItalic = New TD.SandBar.ButtonItem()
		Me.BIUnderline = New TD.SandBar.ButtonItem()
		Me.BIStrikeout = New TD.SandBar.ButtonItem()
		Me.ButtonItem4 = New TD.SandBar.ButtonItem()
		Me.ButtonItem5 = New TD.SandBar.ButtonItem()
		Me.ButtonItem6 = New TD.SandBar.ButtonItem()
		Me.topSandBarDock.SuspendLayout()
		Me.SuspendLayout()
		'
		'BtnCancel
		'
		Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.BtnCancel.Location = New System.Drawing.Point(664, 462)
		Me.BtnCancel.Name = "BtnCancel"
		Me.BtnCancel.Size = New System.Drawing.Size(80, 32)
		Me.BtnCancel.TabIndex = 2
		Me.BtnCancel.Text = "Cancel"
		'
		'BtnOK
		'
		Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.BtnOK.BackColor = System.Drawing.SystemColors.Control
		Me.BtnOK.Location = New System.Drawing.Point(576, 462)
		Me.BtnOK.Name = "BtnOK"
		Me.BtnOK.Size = New System.Drawing.Size(80, 32)
		Me.BtnOK.TabIndex = 1
		Me.BtnOK.Text = "OK"
		'
		'SpellCheckRichText1
		'
		Me.SpellCheckRichText1.AcceptsTab = True
        Me.SpellCheckRichText1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SpellCheckRichText1.DetectUrls = False
        Me.SpellCheckRichText1.HideSelection = False
        Me.SpellCheckRichText1.Location = New System.Drawing.Point(8, 32)
        Me.SpellCheckRichText1.Name = "SpellCheckRichText1"
        Me.SpellCheckRichText1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.SpellCheckRichText1.Size = New System.Drawing.Size(736, 422)
        Me.SpellCheckRichText1.TabIndex = 0
        Me.SpellCheckRichText1.Text = ""
		'
		'SandBarManager1
		'
		Me.SandBarManager1.OwnerForm = Me
		'
		'bottomSandBarDock
		'
		Me.bottomSandBarDock.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.bottomSandBarDock.Guid = New System.Guid("e1e632bb-f193-4542-8bea-20dfecd92a68")
		Me.bottomSandBarDock.Location = New System.Drawing.Point(0, 502)
		Me.bottomSandBarDock.Manager = Me.SandBarManager1
		Me.bottomSandBarDock.Name = "bottomSandBarDock"
		Me.bottomSandBarDock.Size = New System.Drawing.Size(752, 0)
		Me.bottomSandBarDock.TabIndex = 6
		'
		'leftSandBarDock
		'
		Me.leftSandBarDock.Dock = System.Windows.Forms.DockStyle.Left
		Me.leftSandBarDock.Guid = New System.Guid("19b6b143-a1b9-41cf-874c-71a1cd72e3b4")
		Me.leftSandBarDock.Location = New System.Drawing.Point(0, 26)
		Me.leftSandBarDock.Manager = Me.SandBarManager1
		Me.leftSandBarDock.Name = "leftSandBarDock"
		Me.leftSandBarDock.Size = New System.Drawing.Size(0, 476)
		Me.leftSandBarDock.TabIndex = 4
		'
		'rightSandBarDock
		'
		Me.rightSandBarDock.Dock = System.Windows.Forms.DockStyle.Right
		Me.rightSandBarDock.Guid = New System.Guid("8857c819-8090-49fb-8883-c39645606594")
		Me.rightSandBarDock.Location = New System.Drawing.Point(752, 26)
		Me.rightSandBarDock.Manager = Me.SandBarManager1
		Me.rightSandBarDock.Name = "rightSandBarDock"
		Me.rightSandBarDock.Size = New System.Drawing.Size(0, 476)
		Me.rightSandBarDock.TabIndex = 5
		'
		'topSandBarDock
		'
		Me.topSandBarDock.Controls.Add(Me.MenuBar1)
		Me.topSandBarDock.Controls.Add(Me.FormatToolbar)
		Me.topSandBarDock.Dock = System.Windows.Forms.DockStyle.Top
		Me.topSandBarDock.Guid = New System.Guid("67383382-ed8d-4805-929c-3a30a4b182e7")
		Me.topSandBarDock.Location = New System.Drawing.Point(0, 0)
		Me.topSandBarDock.Manager = Me.SandBarManager1
		Me.topSandBarDock.Name = "topSandBarDock"
		Me.topSandBarDock.Size = New System.Drawing.Size(752, 26)
		Me.topSandBarDock.TabIndex = 7
		'
		'MenuBar1
		'
		Me.MenuBar1.Guid = New System.Guid("704065e9-fece-4d68-bdcb-60ce04439c71")
		Me.MenuBar1.ImageList = Me.ImageList1
		Me.MenuBar1.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.CMBISpellSuggestions})
		Me.MenuBar1.Location = New System.Drawing.Point(547, 0)
		Me.MenuBar1.Name = "MenuBar1"
		Me.MenuBar1.OwnerForm = Me
		Me.MenuBar1.Size = New System.Drawing.Size(205, 26)
		Me.MenuBar1.TabIndex = 1
		Me.MenuBar1.Visible = False
		'
		'ImageList1
		'
		Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		'
		'CMBISpellSuggestions
		'
		Me.CMBISpellSuggestions.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.MBICut, Me.MBICopy, Me.MBIPaste})
		'
		'MBICut
		'
		Me.MBICut.BeginGroup = True
		Me.MBICut.ImageIndex = 7
		Me.MBICut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
		Me.MBICut.Text = "Cu&t"
		'
		'MBICopy
		'
		Me.MBICopy.ImageIndex = 8
		Me.MBICopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
		Me.MBICopy.Text = "&Copy"
		'
		'MBIPaste
		'
		Me.MBIPaste.ImageIndex = 9
		Me.MBIPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
		Me.MBIPaste.Text = "&Paste"
		'
		'FormatToolbar
		'
		Me.FormatToolbar.AddRemoveButtonsVisible = False
		Me.FormatToolbar.DrawActionsButton = False
		Me.FormatToolbar.Guid = New System.Guid("936a08c2-674e-49c4-b6cc-5f98e11d5010")
		Me.FormatToolbar.ImageList = Me.ImageList1
		Me.FormatToolbar.Items.AddRange(New TD.SandBar.ToolbarItemBase() {Me.CBITypeface, Me.CBIFontSize, Me.CPIColor, Me.BIBold, Me.BIItalic, Me.BIUnderline, Me.BIStrikeout, Me.ButtonItem4, Me.ButtonItem5, Me.ButtonItem6})
		Me.FormatToolbar.Location = New System.Drawing.Point(2, 0)
		Me.FormatToolbar.Movable = False
		Me.FormatToolbar.Name = "FormatToolbar"
		Me.FormatToolbar.Size = New System.Drawing.Size(543, 26)
		Me.FormatToolbar.TabIndex = 0
		Me.FormatToolbar.Tearable = False
		Me.FormatToolbar.Text = ""
		'
		'CBITypeface
		'
		Me.CBITypeface.ControlHeight = 21
		Me.CBITypeface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.CBITypeface.MinimumControlWidth = 250
		'
		'CBIFontSize
		'
		Me.CBIFontSize.ControlHeight = 21
		Me.CBIFontSize.Items.AddRange(New Object() {"8", "9", "10", "11", "12", "13", "14", "16", "18", "20", "22", "24", "26", "28", "36", "48", "72", "96", "120"})
		Me.CBIFontSize.MinimumControlWidth = 60
		'
		'CPIColor
		'
		Me.CPIColor.ControlHeight = 19
		Me.CPIColor.ControlText = "P"
		Me.CPIColor.MinimumControlWidth = 50
		'
		'BIBold
		'
		Me.BIBold.ImageIndex = 0
		Me.BIBold.Tag = "btnBold"
		Me.BIBold.ToolTipText = "Bold (Ctrl-B)"
		'
		'BIItalic
		'
		Me.BIItalic.ImageIndex = 1
		Me.BIItalic.Tag = "btnItalic"
		Me.BIItalic.ToolTipText = "Italic (Ctrl-I)"
		'
		'BIUnderline
		'
		Me.BIUnderline.ImageIndex = 2
		Me.BIUnderline.Tag = "btnUnderline"
		Me.BIUnderline.ToolTipText = "Underline (Ctrl-U)"
		'
		'BIStrikeout
		'
		Me.BIStrikeout.ImageIndex = 6
		Me.BIStrikeout.Tag = "btnStrikeout"
		Me.BIStrikeout.ToolTipText = "Strikethrough (Ctrl-S)s"
		'
		'ButtonItem4
		'
		Me.ButtonItem4.BeginGroup = True
		Me.ButtonItem4.ImageIndex = 3
		Me.ButtonItem4.Tag = "btnParaLeft"
		Me.ButtonItem4.ToolTipText = "Left Justify"
		'
		'ButtonItem5
		'
		Me.ButtonItem5.ImageIndex = 4
		Me.ButtonItem5.Tag = "btnParaCenter"
		Me.ButtonItem5.ToolTipText = "Center"
		'
		'ButtonItem6
		'
		Me.ButtonItem6.ImageIndex = 5
		Me.ButtonItem6.Tag = "btnParaRight"
        Me.ButtonItem6.ToolTipText = "Right Justify"
        '
        'FrmRichText
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(752, 502)
        Me.ControlBox = False
        Me.Controls.Add(Me.SpellCheckRichText1)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.leftSandBarDock)
        Me.Controls.Add(Me.rightSandBarDock)
        Me.Controls.Add(Me.bottomSandBarDock)
        Me.Controls.Add(Me.topSandBarDock)
        Me.Name = "FrmRichText"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Rich Text"
        Me.topSandBarDock.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
