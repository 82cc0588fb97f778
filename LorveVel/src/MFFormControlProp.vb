' A modal property dialog for a single form control. LoadFormValues copies the control's name,
' caption, web settings, prefill, lock flags, grid position, feedback and business rules into the
' dialog's widgets, and SaveFormValues writes them back onto the control and the owning form.
' LoadFormValues must run before the dialog is used, because it stores the original name, the form
' and the form view that name validation, saving and the password check rely on. The OK button
' only sets DialogResult once ValidateForm passes; the dialog never calls SaveFormValues itself.
' Whether a field is required is not stored on the control but as a rule in the form's
' ValidationRules list.
#Region " Imports "

Imports System.Resources
Imports System.Windows.Forms
Imports System.ComponentModel

Imports Microsoft.Win32

Imports PolarSpellChecker

Imports TalroVel.MiForms
Imports TalroVel.MiForms.CDISC.ODM_2_0

#End Region

#Region " Class Implementation "

Partial Public Class MFFormControlProp
    Inherits System.Windows.Forms.Form

#Region " Member Vars/Objects "
    Private m_validationError As String

    Private m_bShowDatapathTab As Boolean = False
    ''' <summary>
    ''' Topic passed to Help.ShowHelp when the user asks for help; nothing in this class assigns it.
    ''' </summary>
    Protected m_strHelpTopic As String
    ''' <summary>
    ''' Name captured by LoadFormValues, so the uniqueness check in MEFieldName_Validating is
    ''' skipped while the user keeps the loaded name.
    ''' </summary>
    Protected m_strOrigName As String = ""
    Protected m_formview As FormView
    ''' <summary>
    ''' Form being edited, set in LoadFormValues; SaveFormValues changes its ValidationRules, and
    ''' the lock checks read its FormLock.
    ''' </summary>
    Protected _xform As MFForm
#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region "Form Load"
    Private Sub MFFormControlProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' No menu for v3 tabs
        Me.TabControl1.TabPages.Remove(Me.TPNotifications)
        Me.TabControl1.TabPages.Remove(Me.TPLock)
        Me.TabControl1.SelectedTab = Me.TabControl1.TabPages.Item(0)

        ' Configure field name mask input control
        Me.MEFieldName.SetMask(FieldNameMask)

        ' Associate caption control with spell checker
        If (Not g_spell Is Nothing) Then
            g_spell.LinkedTextControl = Me.TBCaption
        End If

        ' Is this debug mode
        Dim strVal As String = RegMgr.ReadStrValue("Debug", "")
        ' The XPath label and box stay visible only when the registry Debug value is exactly "1";
        ' any other value, including a missing one read as "", hides them.
        If strVal <> "1" Then
            Me.lblXPath.Visible = False
            Me.TBXPath.Visible = False
        End If

        Dim level As LicenseLevel = FeatureLevel
        ' Admin-level licenses lose the web layout tab.
        If level = LicenseLevel.Admin Then
            TabControl1.TabPages.Remove(Me.TPWebLayout)
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Checks run in order and stop at the first failure, so at most one name or caption message is
    ''' shown; the business rules control handles its own reporting.
    ''' </summary>
    Protected Overridable Function ValidateForm() As Boolean
        If Me.MEFieldName.Text = "" Then
            MFDMsgBox(rm.GetString("ValErr_NameRequired"), MsgBoxStyle.OkOnly)
            Return False
        ElseIf Me.TBCaption.Text = "" Then
            MFDMsgBox(rm.GetString("ValErr_CaptionRequired"), MsgBoxStyle.OkOnly)
            Return False
        ElseIf Not UcBusinessRules1.ValidateBusinessRule Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' On a failed validation DialogResult is left unchanged, so the dialog stays open for
    ''' correction.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        If ValidateForm() Then Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub AdjustForSystemVersion(ByVal xform As MFForm)
        ' Forms not on system version 4.x lose the business rules and feedback tabs, and the
        ' carryover box is hidden.
        If xform.SystemVersion <> MFForm.SystemVersions.Version4_x Then
            If Me.TabControl1.TabPages.Contains(Me.TPBizrules) Then
                Me.TabControl1.TabPages.Remove(Me.TPBizrules)
            End If

            If Me.TabControl1.TabPages.Contains(Me.TPFeedback) Then
                Me.TabControl1.TabPages.Remove(Me.TPFeedback)
            End If

            Me.CBCarryover.Visible = False
        End If
    End Sub

    Public Overridable Sub LoadFormValues(ByRef xctl As MFFormControl, ByRef xform As MFForm, ByRef xformview As FormView)

        Me.m_strOrigName = xctl.Name
        Me._xform = xform

        'Name 
        Me.MEFieldName.Text = xctl.Name

        'Caption 
        Me.TBCaption.Text = xctl.Caption

        'Web Group
        Dim webGroups As New List(Of String)
        ' Builds the distinct, non-empty web groups used on the form's current page, sorted for
        ' the combo. For example, "B", "A", "B" and "" give the list A, B.
        For Each fcontrol As MFFormControl In xform.Pages(xform.PageNum).ControlList
            If Not String.IsNullOrEmpty(fcontrol.WebGroup) Then
                If Not webGroups.Contains(fcontrol.WebGroup) Then
                    webGroups.Add(fcontrol.WebGroup)
                End If
            End If
        Next
        webGroups.Sort()
        Me.CBWebGroup.Items.Clear()
        For Each wg As String In webGroups
            Me.CBWebGroup.Items.Add(wg)
        Next
        ' Text is set after the list is filled, so a group that is not in the list still shows.
        Me.CBWebGroup.Text = xctl.WebGroup

        'Description 
        Me.TBDescription.Text = xctl.Description
        'Carryover
        Me.CBCarryover.Checked = xctl.Carryover

        'Prefill 
        Dim strPrefill As String
        strPrefill = xctl.Prefill
        ' The prefill delimiter is removed for display; saving writes the text back without it.
        strPrefill = strPrefill.Replace(PrefillDelimiter, "")
        Me.TBPrefill.Text = strPrefill

        'Required  
        Me.cbRequired.Checked = MFValidationRule.ContainsRequiredRule(xctl, xform.ValidationRules)

        'Feedback
        Me.UcFeedback1.LoadFeedbacks(xctl.Feedback, xform)

        'Business rule
        ' Rule may have Statement field values that reference form control properties
        'So LoadBusinessRules needs to load form collection to resolve references
        Me.UcBusinessRules1.LoadBusinessRules(xctl.BusinessRules, xform)

        'XPath 
        Me.TBXPath.Text = xctl.XPath
        Me.cbLockMoveThisField.Checked = xctl.FormLock_LockMove
        Me.cbLockResizeThisField.Checked = xctl.FormLock_LockResize
        Me.cbLockEditThisField.Checked = xctl.FormLock_LockEdit
        Me.cbLockDeleteThisField.Checked = xctl.FormLock_LockDelete
        ' Move, edit and delete locks are disabled only when the form is locked with a non-empty
        ' password; btnConfirmPassword_Click enables them again.
        If _xform.FormLock.IsLocked AndAlso (_xform.FormLock.Password <> String.Empty) Then
            Me.cbLockMoveThisField.Enabled = False
            Me.cbLockEditThisField.Enabled = False
            Me.cbLockDeleteThisField.Enabled = False
        End If

        Me.m_formview = xformview
        Me.TBWebDescription.Text = xctl.WebDescription
        ' The stored numbers are used directly as list positions, so they must fall within the
        ' combo's item count.
        Me.CBWebDescriptionDisplay.SelectedIndex = xctl.WebDescriptionDisplay
        Me.CBWebCaptionDisplay.SelectedIndex = xctl.WebCaptionDisplay

        ' For each yes/no web combo, index 0 means True and index 1 means False. SaveFormValues
        ' uses the same mapping, so the item order must stay the same.
        If xctl.WebAutoCorrect Then
            Me.CBWebAutoCorrect.SelectedIndex = 0
        Else
            Me.CBWebAutoCorrect.SelectedIndex = 1
        End If

        If xctl.WebAutoCaps Then
            Me.CBWebAutoCaps.SelectedIndex = 0
        Else
            Me.CBWebAutoCaps.SelectedIndex = 1
        End If

        If xctl.WebAutoExpand Then
            Me.CBWebAutoExpand.SelectedIndex = 0
        Else
            Me.CBWebAutoExpand.SelectedIndex = 1
        End If

        If xctl.WebTextBox Then
            Me.CBWebDisplayTextBox.SelectedIndex = 0
        Else
            Me.CBWebDisplayTextBox.SelectedIndex = 1
        End If

        ' NumericUpDown rejects values outside its Minimum and Maximum, so the stored grid values
        ' must fit the designer limits.
        Me.rowNumber.Value = xctl.Row
        Me.rowHeight.Value = xctl.RowHeight
        Me.columnNumber.Value = xctl.Column
        Me.columnWidth.Value = xctl.ColumnWidth

        AdjustForSystemVersion(xform)
    End Sub

    Public Overridable Sub SaveFormValues(ByRef xctl As MFFormControl)

        Dim i As Integer

        Dim oldReqRule As MFValidationRule = Nothing
        i = -1
        ' Any existing required rule is taken out first, and its index is remembered so a
        ' replacement keeps its place. If the box is unchecked, the rule simply stays removed. For
        ' example, a rule at index 3 is removed and its successor is inserted back at 3.
        oldReqRule = MFValidationRule.FindRequiredRule(xctl, Me._xform.ValidationRules)
        If oldReqRule IsNot Nothing Then
            i = _xform.ValidationRules.IndexOf(oldReqRule)
            _xform.ValidationRules.Remove(oldReqRule)
        End If

        Dim bNameChanged As Boolean = False
        ' Name and caption changes must be detected before the control is overwritten at the lines
        ' below.
        If xctl.Name <> Me.MEFieldName.Text Then
            bNameChanged = True
        End If

        Dim bCaptionChanged As Boolean = False
        If xctl.Caption <> Me.TBCaption.Text Then
            bCaptionChanged = True
        End If

        xctl.Name = Me.MEFieldName.Text
        xctl.Caption = Me.TBCaption.Text
        xctl.WebGroup = Me.CBWebGroup.Text
        xctl.Description = Me.TBDescription.Text
        xctl.Carryover = Me.CBCarryover.Checked
        ' Strips every character outside the range 0 to 127, so "café" is saved as "caf".
        xctl.Prefill = System.Text.RegularExpressions.Regex.Replace(Me.TBPrefill.Text, "[^\u0000-\u007F]", String.Empty)

        ' 'Required'-ness is represented with validation rules
        If Me.cbRequired.Checked = True Then
            Dim newReqRule As MFValidationRule
            If oldReqRule Is Nothing Then
                newReqRule = MFValidationRule.NewRequiredRule(xctl)
            Else
                ' The rule is rebuilt when the name or caption changed, with the third argument
                ' True when only the name changed; otherwise the old rule object is reused.
                If bNameChanged Or bCaptionChanged Then
                    newReqRule = MFValidationRule.NewRequiredRule(xctl, oldReqRule, bCaptionChanged = False)
                Else
                    newReqRule = oldReqRule
                End If
            End If

            ' i stays -1 when no earlier rule existed, so the new rule is appended.
            If i > -1 Then
                _xform.ValidationRules.Insert(i, newReqRule)
            Else
                _xform.ValidationRules.Add(newReqRule)
            End If
        End If

        'Feedback
        Me.UcFeedback1.SaveFeedbacks(xctl.Feedback)

        'Business rule
        Me.UcBusinessRules1.SaveBusinessRules(xctl.BusinessRules)

        'XPath 
        xctl.XPath = Me.TBXPath.Text
        xctl.FormLock_LockMove = Me.cbLockMoveThisField.Checked
        xctl.FormLock_LockResize = Me.cbLockResizeThisField.Checked
        xctl.FormLock_LockEdit = Me.cbLockEditThisField.Checked
        xctl.FormLock_LockDelete = Me.cbLockDeleteThisField.Checked

        xctl.WebDescription = Me.TBWebDescription.Text
        ' SelectedIndex is saved as the value, and is -1 if nothing is selected.
        xctl.WebDescriptionDisplay = Me.CBWebDescriptionDisplay.SelectedIndex
        xctl.WebCaptionDisplay = Me.CBWebCaptionDisplay.SelectedIndex

        'Web Keys
        If Me.CBWebAutoCorrect.SelectedIndex = 0 Then
            xctl.WebAutoCorrect = True
        Else
            xctl.WebAutoCorrect = False
        End If

        If Me.CBWebAutoCaps.SelectedIndex = 0 Then
            xctl.WebAutoCaps = True
        Else
            xctl.WebAutoCaps = False
        End If

        If Me.CBWebAutoExpand.SelectedIndex = 0 Then
            xctl.WebAutoExpand = True
        Else
            xctl.WebAutoExpand = False
        End If

        If Me.CBWebDisplayTextBox.SelectedIndex = 0 Then
            xctl.WebTextBox = True
        Else
            xctl.WebTextBox = False
        End If

        ' The Decimal values from the spinners are converted to the control's numeric properties.
        xctl.Row = Me.rowNumber.Value
        xctl.RowHeight = Me.rowHeight.Value
        xctl.Column = Me.columnNumber.Value
        xctl.ColumnWidth = Me.columnWidth.Value
    End Sub

    Protected Overridable Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Returning to the first tab selects the whole name so it can be retyped at once.
        If Me.TabControl1.SelectedIndex = 0 Then
            Me.MEFieldName.TextBox.SelectAll()
            Me.MEFieldName.Focus()
        End If
    End Sub

    Private Sub BtnCaptionEqual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCaptionEqual.Click
        Me.TBCaption.Text = Me.MEFieldName.Text
    End Sub

    ''' <summary>
    ''' Runs when the name box loses focus. A name that differs from the loaded one is replaced with
    ''' the form view's unique version when FindUniqueName returns something different.
    ''' </summary>
    Protected Overridable Sub MEFieldName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MEFieldName.Validating
        ' did name change?
        If Me.MEFieldName.Text = Me.m_strOrigName Then
            Exit Sub
        End If

        ' yes, update unique name
        Dim s As String = m_formview.FindUniqueName(Me.MEFieldName.Text)
        If s <> Me.MEFieldName.Text Then
            ' Reassign field name to form unique name version if necessary
            Me.MEFieldName.Text = m_formview.FindUniqueName(Me.MEFieldName.Text)
        End If
    End Sub

    Private Sub MFFormControlProp_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Help.ShowHelp(Me, GetHelpFile(), HelpNavigator.Topic, Me.m_strHelpTopic)
    End Sub

    Private Sub btnConfirmPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConfirmPassword.Click
        ' A matching password enables the move, edit and delete boxes and the OK button. The
        ' password box is cleared whether or not it matched.
        If Me.tbPassword.Text = Me._xform.FormLock.Password Then
            Me.cbLockMoveThisField.Enabled = True
            Me.cbLockEditThisField.Enabled = True
            Me.cbLockDeleteThisField.Enabled = True
            Me.BtnOK.Enabled = True
        End If
        Me.tbPassword.Text = String.Empty
    End Sub

    Private Sub columnNumber_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles columnNumber.ValueChanged
        ' Width is capped at the columns left from the chosen column onward. With Maximum 12 and
        ' column 10, the width can be at most 3.
        Me.columnWidth.Maximum = Me.columnNumber.Maximum - Me.columnNumber.Value + 1
    End Sub
End Class

#End Region
