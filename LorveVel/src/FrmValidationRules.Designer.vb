Partial Class FrmValidationRules
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents cbEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents _lbRules As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents _cbCritical As System.Windows.Forms.CheckBox
    Friend WithEvents _btnOK As System.Windows.Forms.Button
    Friend WithEvents _btnCancel As System.Windows.Forms.Button
    Friend WithEvents _btnDelete As System.Windows.Forms.Button
    Friend WithEvents _btnAdd As System.Windows.Forms.Button
    Friend WithEvents _btnDown As System.Windows.Forms.Button
    Friend WithEvents _btnUp As System.Windows.Forms.Button
    Friend WithEvents _tbShortDesc As System.Windows.Forms.TextBox
    Friend WithEvents _tbLongDesc As System.Windows.Forms.TextBox
    Friend WithEvents _tpIf As System.Windows.Forms.TabPage
    Friend WithEvents _tpThen As System.Windows.Forms.TabPage
    Friend WithEvents _tpElse As System.Windows.Forms.TabPage
    Friend WithEvents _tcComplex As System.Windows.Forms.TabControl
    Friend WithEvents _gbRuleType As System.Windows.Forms.GroupBox
    Friend WithEvents _rbSimple As System.Windows.Forms.RadioButton
    Friend WithEvents _rbIfThen As System.Windows.Forms.RadioButton
    Friend WithEvents _rbIfThenElse As System.Windows.Forms.RadioButton
    Friend WithEvents _pnRuleControls As System.Windows.Forms.Panel
    Friend WithEvents _cbHighlight As System.Windows.Forms.CheckBox
    Friend WithEvents _lbHighlightColor As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents _btnCopy As System.Windows.Forms.Button
    Friend WithEvents _btnPaste As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmValidationRules))
        Me._lbRules = New System.Windows.Forms.ListBox()
        Me._tbShortDesc = New System.Windows.Forms.TextBox()
        Me._tbLongDesc = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me._cbCritical = New System.Windows.Forms.CheckBox()
        Me._btnOK = New System.Windows.Forms.Button()
        Me._btnCancel = New System.Windows.Forms.Button()
        Me._btnDelete = New System.Windows.Forms.Button()
        Me._btnAdd = New System.Windows.Forms.Button()
        Me._btnDown = New System.Windows.Forms.Button()
        Me._btnUp = New System.Windows.Forms.Button()
        Me._tcComplex = New System.Windows.Forms.TabControl()
        Me._tpIf = New System.Windows.Forms.TabPage()
        Me._tpThen = New System.Windows.Forms.TabPage()
        Me._tpElse = New System.Windows.Forms.TabPage()
        Me._gbRuleType = New System.Windows.Forms.GroupBox()
        Me._rbIfThenElse = New System.Windows.Forms.RadioButton()
        Me._rbIfThen = New System.Windows.Forms.RadioButton()
        Me._rbSimple = New System.Windows.Forms.RadioButton()
        Me._pnRuleControls = New System.Windows.Forms.Panel()
        Me.cbEnabled = New System.Windows.Forms.CheckBox()
        Me._lbHighlightColor = New System.Windows.Forms.Label()
        Me._cbHighlight = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._btnCopy = New System.Windows.Forms.Button()
        Me._btnPaste = New System.Windows.Forms.Button()
        Me._tcComplex.SuspendLayout()
        Me._gbRuleType.SuspendLayout()
        Me._pnRuleControls.SuspendLayout()
        Me.SuspendLayout()
        '
        '_lbRules
        '
        Me._lbRules.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._lbRules.Location = New System.Drawing.Point(8, 8)
        Me._lbRules.Name = "_lbRules"
        Me._lbRules.Size = New System.Drawing.Size(224, 160)
        Me._lbRules.TabIndex = 1
        '
        '_tbShortDesc
        '
        Me._tbShortDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._tbShortDesc.Location = New System.Drawing.Point(8, 80)
        Me._tbShortDesc.Name = "_tbShortDesc"
        Me._tbShortDesc.Size = New System.Drawing.Size(238, 20)
        Me._tbShortDesc.TabIndex = 1
        '
        '_tbLongDesc
        '
        Me._tbLongDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._tbLongDesc.Location = New System.Drawing.Point(8, 120)
        Me._tbLongDesc.Multiline = True
        Me._tbLongDesc.Name = "_tbLongDesc"
        Me._tbLongDesc.Size = New System.Drawing.Size(238, 72)
        Me._tbLongDesc.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(8, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 24)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Short Description"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(8, 104)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 24)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Long Description"
        '
        '_cbCritical
        '
        Me._cbCritical.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._cbCritical.Location = New System.Drawing.Point(8, 220)
        Me._cbCritical.Name = "_cbCritical"
        Me._cbCritical.Size = New System.Drawing.Size(64, 24)
        Me._cbCritical.TabIndex = 4
        Me._cbCritical.Text = "Critical"
        '
        '_btnOK
        '
        Me._btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._btnOK.Location = New System.Drawing.Point(816, 421)
        Me._btnOK.Name = "_btnOK"
        Me._btnOK.Size = New System.Drawing.Size(88, 32)
        Me._btnOK.TabIndex = 7
        Me._btnOK.Text = "OK"
        '
        '_btnCancel
        '
        Me._btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._btnCancel.Location = New System.Drawing.Point(912, 421)
        Me._btnCancel.Name = "_btnCancel"
        Me._btnCancel.Size = New System.Drawing.Size(88, 32)
        Me._btnCancel.TabIndex = 8
        Me._btnCancel.Text = "Cancel"
        '
        '_btnDelete
        '
        Me._btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._btnDelete.Enabled = False
        Me._btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnDelete.ForeColor = System.Drawing.SystemColors.Control
        Me._btnDelete.Image = CType(resources.GetObject("_btnDelete.Image"), System.Drawing.Image)
        Me._btnDelete.Location = New System.Drawing.Point(238, 80)
        Me._btnDelete.Name = "_btnDelete"
        Me._btnDelete.Size = New System.Drawing.Size(24, 24)
        Me._btnDelete.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me._btnDelete, "Delete selected rule")
        '
        '_btnAdd
        '
        Me._btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnAdd.ForeColor = System.Drawing.SystemColors.Control
        Me._btnAdd.Image = CType(resources.GetObject("_btnAdd.Image"), System.Drawing.Image)
        Me._btnAdd.Location = New System.Drawing.Point(238, 56)
        Me._btnAdd.Name = "_btnAdd"
        Me._btnAdd.Size = New System.Drawing.Size(24, 24)
        Me._btnAdd.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me._btnAdd, "Add new rule")
        '
        '_btnDown
        '
        Me._btnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._btnDown.Enabled = False
        Me._btnDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnDown.ForeColor = System.Drawing.SystemColors.Control
        Me._btnDown.Image = CType(resources.GetObject("_btnDown.Image"), System.Drawing.Image)
        Me._btnDown.Location = New System.Drawing.Point(238, 32)
        Me._btnDown.Name = "_btnDown"
        Me._btnDown.Size = New System.Drawing.Size(24, 24)
        Me._btnDown.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me._btnDown, "Move selected rule down")
        '
        '_btnUp
        '
        Me._btnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._btnUp.Enabled = False
        Me._btnUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnUp.ForeColor = System.Drawing.SystemColors.Control
        Me._btnUp.Image = CType(resources.GetObject("_btnUp.Image"), System.Drawing.Image)
        Me._btnUp.Location = New System.Drawing.Point(238, 8)
        Me._btnUp.Name = "_btnUp"
        Me._btnUp.Size = New System.Drawing.Size(24, 24)
        Me._btnUp.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me._btnUp, "Move selected rule up")
        '
        '_tcComplex
        '
        Me._tcComplex.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._tcComplex.Controls.Add(Me._tpIf)
        Me._tcComplex.Controls.Add(Me._tpThen)
        Me._tcComplex.Controls.Add(Me._tpElse)
        Me._tcComplex.Location = New System.Drawing.Point(268, 8)
        Me._tcComplex.Name = "_tcComplex"
        Me._tcComplex.SelectedIndex = 0
        Me._tcComplex.Size = New System.Drawing.Size(732, 405)
        Me._tcComplex.TabIndex = 13
        Me._tcComplex.Visible = False
        '
        '_tpIf
        '
        Me._tpIf.Cursor = System.Windows.Forms.Cursors.Arrow
        Me._tpIf.Location = New System.Drawing.Point(4, 22)
        Me._tpIf.Name = "_tpIf"
        Me._tpIf.Size = New System.Drawing.Size(724, 379)
        Me._tpIf.TabIndex = 0
        Me._tpIf.Text = "If"
        '
        '_tpThen
        '
        Me._tpThen.Location = New System.Drawing.Point(4, 22)
        Me._tpThen.Name = "_tpThen"
        Me._tpThen.Size = New System.Drawing.Size(724, 379)
        Me._tpThen.TabIndex = 1
        Me._tpThen.Text = "Then"
        '
        '_tpElse
        '
        Me._tpElse.Location = New System.Drawing.Point(4, 22)
        Me._tpElse.Name = "_tpElse"
        Me._tpElse.Size = New System.Drawing.Size(724, 379)
        Me._tpElse.TabIndex = 2
        Me._tpElse.Text = "Else"
        '
        '_gbRuleType
        '
        Me._gbRuleType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._gbRuleType.Controls.Add(Me._rbIfThenElse)
        Me._gbRuleType.Controls.Add(Me._rbIfThen)
        Me._gbRuleType.Controls.Add(Me._rbSimple)
        Me._gbRuleType.Location = New System.Drawing.Point(8, 8)
        Me._gbRuleType.Name = "_gbRuleType"
        Me._gbRuleType.Size = New System.Drawing.Size(238, 48)
        Me._gbRuleType.TabIndex = 0
        Me._gbRuleType.TabStop = False
        Me._gbRuleType.Text = "Rule Type"
        '
        '_rbIfThenElse
        '
        Me._rbIfThenElse.Location = New System.Drawing.Point(144, 16)
        Me._rbIfThenElse.Name = "_rbIfThenElse"
        Me._rbIfThenElse.Size = New System.Drawing.Size(88, 24)
        Me._rbIfThenElse.TabIndex = 2
        Me._rbIfThenElse.Text = "If-Then-Else"
        '
        '_rbIfThen
        '
        Me._rbIfThen.Location = New System.Drawing.Point(74, 16)
        Me._rbIfThen.Name = "_rbIfThen"
        Me._rbIfThen.Size = New System.Drawing.Size(64, 24)
        Me._rbIfThen.TabIndex = 1
        Me._rbIfThen.Text = "If-Then"
        '
        '_rbSimple
        '
        Me._rbSimple.Location = New System.Drawing.Point(8, 16)
        Me._rbSimple.Name = "_rbSimple"
        Me._rbSimple.Size = New System.Drawing.Size(64, 24)
        Me._rbSimple.TabIndex = 0
        Me._rbSimple.Text = "Simple"
        '
        '_pnRuleControls
        '
        Me._pnRuleControls.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._pnRuleControls.Controls.Add(Me.cbEnabled)
        Me._pnRuleControls.Controls.Add(Me._lbHighlightColor)
        Me._pnRuleControls.Controls.Add(Me._cbHighlight)
        Me._pnRuleControls.Controls.Add(Me._tbShortDesc)
        Me._pnRuleControls.Controls.Add(Me._tbLongDesc)
        Me._pnRuleControls.Controls.Add(Me.Label1)
        Me._pnRuleControls.Controls.Add(Me.Label2)
        Me._pnRuleControls.Controls.Add(Me._gbRuleType)
        Me._pnRuleControls.Controls.Add(Me._cbCritical)
        Me._pnRuleControls.Enabled = False
        Me._pnRuleControls.Location = New System.Drawing.Point(8, 185)
        Me._pnRuleControls.Name = "_pnRuleControls"
        Me._pnRuleControls.Size = New System.Drawing.Size(254, 268)
        Me._pnRuleControls.TabIndex = 16
        '
        'cbEnabled
        '
        Me.cbEnabled.AutoSize = True
        Me.cbEnabled.Location = New System.Drawing.Point(8, 198)
        Me.cbEnabled.Name = "cbEnabled"
        Me.cbEnabled.Size = New System.Drawing.Size(65, 17)
        Me.cbEnabled.TabIndex = 3
        Me.cbEnabled.Text = "Enabled"
        Me.cbEnabled.UseVisualStyleBackColor = True
        '
        '_lbHighlightColor
        '
        Me._lbHighlightColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me._lbHighlightColor.Location = New System.Drawing.Point(198, 220)
        Me._lbHighlightColor.Name = "_lbHighlightColor"
        Me._lbHighlightColor.Size = New System.Drawing.Size(24, 24)
        Me._lbHighlightColor.TabIndex = 6
        '
        '_cbHighlight
        '
        Me._cbHighlight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me._cbHighlight.Location = New System.Drawing.Point(120, 220)
        Me._cbHighlight.Name = "_cbHighlight"
        Me._cbHighlight.Size = New System.Drawing.Size(72, 24)
        Me._cbHighlight.TabIndex = 5
        Me._cbHighlight.Text = "Highlight"
        '
        '_btnCopy
        '
        Me._btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._btnCopy.Enabled = False
        Me._btnCopy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnCopy.ForeColor = System.Drawing.SystemColors.Control
        Me._btnCopy.Image = CType(resources.GetObject("_btnCopy.Image"), System.Drawing.Image)
        Me._btnCopy.Location = New System.Drawing.Point(238, 144)
        Me._btnCopy.Name = "_btnCopy"
        Me._btnCopy.Size = New System.Drawing.Size(24, 24)
        Me._btnCopy.TabIndex = 17
        Me.ToolTip1.SetToolTip(Me._btnCopy, "Copy rule")
        '
        '_btnPaste
        '
        Me._btnPaste.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._btnPaste.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me._btnPaste.ForeColor = System.Drawing.SystemColors.Control
        Me._btnPaste.Image = CType(resources.GetObject("_btnPaste.Image"), System.Drawing.Image)
        Me._btnPaste.Location = New System.Drawing.Point(238, 168)
        Me._btnPaste.Name = "_btnPaste"
        Me._btnPaste.Size = New System.Drawing.Size(24, 24)
        Me._btnPaste.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me._btnPaste, "Paste rule")
        '
        'FrmValidationRules
        '
        Me.AcceptButton = Me._btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me._btnCancel
        Me.ClientSize = New System.Drawing.Size(1008, 459)
        Me.ControlBox = False
        Me.Controls.Add(Me._btnPaste)
        Me.Controls.Add(Me._btnCopy)
        Me.Controls.Add(Me._pnRuleControls)
        Me.Controls.Add(Me._tcComplex)
        Me.Controls.Add(Me._btnDelete)
        Me.Controls.Add(Me._btnAdd)
        Me.Controls.Add(Me._btnDown)
        Me.Controls.Add(Me._btnUp)
        Me.Controls.Add(Me._btnCancel)
        Me.Controls.Add(Me._btnOK)
        Me.Controls.Add(Me._lbRules)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1016, 399)
        Me.Name = "FrmValidationRules"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Validation Rules"
        Me._tcComplex.ResumeLayout(False)
        Me._gbRuleType.ResumeLayout(False)
        Me._pnRuleControls.ResumeLayout(False)
        Me._pnRuleControls.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
