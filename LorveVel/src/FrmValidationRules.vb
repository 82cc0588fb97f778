' Edits the validation rules of an MFForm in a dialog. Setting Form builds four expression
' builders from the form's fields and fills the list box with the form's own rule objects. Each
' selection change first writes the editors back into the previously loaded rule and then loads
' the new one. If that rule's expressions are invalid, the old selection is restored instead.
' _xCurrentRule is the state shared by save, load and delete. OK rebuilds the form's rule
' collection in list order after a missing-reference check, while copy and paste move rules
' through the clipboard.
Imports System.Text
Imports ExpBuilder
Imports TalroVel.MiForms.Validation


Public Class FrmValidationRules

    ''' <summary>
    ''' Form being edited, set through the Form property; every builder and the rule list are built
    ''' from it.
    ''' </summary>
    Dim _xform As MFForm
    ''' <summary>
    ''' Rule currently shown in the editors; SaveCurrentRule writes into it, and Nothing means there
    ''' is nothing to save.
    ''' </summary>
    Dim _xCurrentRule As MFValidationRule
    ''' <summary>
    ''' All four builders share one sorted field list. The Simple builder serves single-expression
    ''' rules; the other three sit on the If, Then and Else tab pages.
    ''' </summary>
    Private _xBuilderSimple, _xBuilderIf, _xBuilderThen, _xBuilderElse As ExpBuilder.ExpBuilder
    ''' <summary>
    ''' A single dialog instance is reused for every highlight colour pick.
    ''' </summary>
    Dim _xcdlg As New ColorDialog()

    'Sorting class
    Public Class SortFCByName
        Implements IComparer

        ''' <summary>
        ''' Orders Field objects by Name with a case-insensitive comparer, so "age" and "Age"
        ''' compare equal; items that are not Field make the cast throw.
        ''' </summary>
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim xComp As New CaseInsensitiveComparer()
            Return xComp.Compare(CType(x, Field).Name, CType(y, Field).Name)
        End Function

    End Class
    ''' <summary>
    ''' Assigning a form immediately builds the builders and fills the list, so it must happen
    ''' before the rule handlers can run.
    ''' </summary>
    Public Property Form() As MFForm
        Get
            Return _xform
        End Get
        Set(ByVal Value As MFForm)

            _xform = Value
            LoadFormValues()

        End Set
    End Property

    ''' <summary>
    ''' The Load handler is attached here rather than with Handles.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        AddHandler Me.Load, AddressOf FrmValidationRules_Load
    End Sub

    ''' <summary>
    ''' Builders are created before the list is filled, because the selection handler attached at
    ''' the end of LoadListBox loads rules into them.
    ''' </summary>
    Private Sub LoadFormValues()
        InitExpBuilder()
        LoadListBox()
    End Sub

    Private Sub LoadListBox()
        Dim xVR As MFValidationRule

        _lbRules.BeginUpdate()
        _lbRules.Items.Clear()  'Clear current rules from the list box
        ' The list box items are the same rule objects the form holds, so saving a rule writes
        ' straight into them.
        For Each xVR In _xform.ValidationRules
            _lbRules.Items.Add(xVR)
        Next
        _lbRules.EndUpdate()

        ' The handler is attached only after filling, so clearing and adding items does not run
        ' the save/load cycle.
        AddHandler _lbRules.SelectedIndexChanged, AddressOf _lbRules_SelectedIndexChanged
    End Sub

    'Create a list of fields and controls for the expression builder
    Private Sub InitExpBuilder()
        Dim _xFields As New ArrayList

        ' Without a form no builders are created.
        If _xform Is Nothing Then
            Exit Sub
        End If

        For Each page As MFFormPage In _xform.Pages
            For Each fc As MFFormControl In page.ControlList
                ' Grid controls contribute no field.
                If TypeOf fc Is MFGrid Then
                Else
                    _xFields.Add(ValidationHelper.GenerateValidationField(fc))
                    ' A non-mutex checkbox group adds its group field plus one field per checkbox,
                    ' so each box can be referenced on its own; a mutex group adds only the group
                    ' field.
                    If TypeOf fc Is MFCheckboxGroup AndAlso Not CType(fc, MFCheckboxGroup).Mutex Then
                        For Each chkbx As MFCheckbox In CType(fc, MFCheckboxGroup).Checkboxes
                            _xFields.Add(ValidationHelper.GenerateValidationField(chkbx))
                        Next
                    End If
                End If
            Next
        Next

        Dim c As SortFCByName = New SortFCByName()
        _xFields.Sort(c)

        ' The Simple builder sits on the dialog itself, offset by the tab control and If page
        ' positions plus 8, so it covers the same area; the Simple radio button hides the tab
        ' control to reveal it.
        _xBuilderSimple = New ExpBuilder.ExpBuilder(_xFields)
        _xBuilderSimple.ThenMode = True
        _xBuilderSimple.Location = New Point(_tcComplex.Left + _tpIf.Left + 8, _tcComplex.Top + _tpIf.Top + 8)
        _xBuilderSimple.Size = New Size(_tpIf.Width - 16, _tpIf.Height - 16)
        _xBuilderSimple.AutoScroll = True
        _xBuilderSimple.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Controls.Add(_xBuilderSimple)

        ' Unlike the other three builders, the If builder disallows assignment and does not set
        ' ThenMode.
        _xBuilderIf = New ExpBuilder.ExpBuilder(_xFields)
        _xBuilderIf.AllowAssignment = False
        _xBuilderIf.Location = New Point(8, 8)
        _xBuilderIf.Size = New Size(_tpIf.Width - 16, _tpIf.Height - 16)
        _xBuilderIf.AutoScroll = True
        _xBuilderIf.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        _tpIf.Controls.Add(_xBuilderIf)

        _xBuilderThen = New ExpBuilder.ExpBuilder(_xFields)
        _xBuilderThen.ThenMode = True
        _xBuilderThen.Location = New Point(8, 8)
        _xBuilderThen.Size = New Size(_tpThen.Width - 16, _tpThen.Height - 16)
        _xBuilderThen.AutoScroll = True
        _xBuilderThen.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        _tpThen.Controls.Add(_xBuilderThen)

        _xBuilderElse = New ExpBuilder.ExpBuilder(_xFields)
        _xBuilderElse.ThenMode = True
        _xBuilderElse.Location = New Point(8, 8)
        _xBuilderElse.Size = New Size(_tpElse.Width - 16, _tpElse.Height - 16)
        _xBuilderElse.AutoScroll = True
        _xBuilderElse.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right
        _tpElse.Controls.Add(_xBuilderElse)

    End Sub

    ''' <summary>
    ''' With no selection, the editors are reset and the rule panel disabled. Otherwise every
    ''' property of the selected rule is copied into the controls and builders.
    ''' </summary>
    Private Sub LoadSelectedRule()
        Dim nIndx As Integer
        'Load form values from current rule.  
        nIndx = _lbRules.SelectedIndex

        ' Only the Simple builder is cleared here, and _xCurrentRule is left untouched; the delete
        ' paths set it to Nothing themselves before calling this.
        If nIndx < 0 Then
            _rbSimple.Checked = True
            _tbShortDesc.Text = ""
            _tbLongDesc.Text = ""
            _cbCritical.Checked = False
            cbEnabled.Checked = False
            cbEnabled.Enabled = False
            _xBuilderSimple.ClearExpression()
            _pnRuleControls.Enabled = False
            Exit Sub
        End If

        _xCurrentRule = CType(_lbRules.Items(nIndx), MFValidationRule)
        If _xCurrentRule Is Nothing Then Exit Sub
        cbEnabled.Enabled = True
        cbEnabled.Checked = _xCurrentRule.Enabled

        ' Checking a radio button fires its CheckedChanged handler, which shows or hides the tab
        ' control and the Else page.
        Select Case _xCurrentRule.RuleType
            Case ValidationRule.RuleTypeEnum.Simple
                _rbSimple.Checked = True
            Case ValidationRule.RuleTypeEnum.IfThen
                _rbIfThen.Checked = True
            Case ValidationRule.RuleTypeEnum.IfThenElse
                _rbIfThenElse.Checked = True
        End Select

        _tbShortDesc.Text = _xCurrentRule.ShortDescription
        _tbLongDesc.Text = _xCurrentRule.LongDescription
        _cbCritical.Checked = _xCurrentRule.Critical

        ' The colour is stored as an ARGB integer; SaveCurrentRule writes it back with ToArgb, so
        ' the value round-trips.
        _lbHighlightColor.BackColor = Color.FromArgb(_xCurrentRule.HighlightColorInt)
        _cbHighlight.Checked = _xCurrentRule.HighlightFields

        ' All four builders are cleared and reloaded whatever the rule type, so switching the type
        ' in the editor still shows expressions the rule already had.
        _xBuilderSimple.ClearExpression()
        _xBuilderIf.ClearExpression()
        _xBuilderThen.ClearExpression()
        _xBuilderElse.ClearExpression()

        ' A rule with no expression gets one empty sub-expression panel to start editing from.
        If _xCurrentRule.Exp Is Nothing Then
            _xBuilderSimple.AddSubExpPanel(Nothing)
        Else
            _xBuilderSimple.LoadExpression(_xCurrentRule.Exp)
        End If

        If _xCurrentRule.IfExp Is Nothing Then
            _xBuilderIf.AddSubExpPanel(Nothing)
        Else
            _xBuilderIf.LoadExpression(_xCurrentRule.IfExp)
        End If

        If _xCurrentRule.ThenExp Is Nothing Then
            _xBuilderThen.AddSubExpPanel(Nothing)
        Else
            _xBuilderThen.LoadExpression(_xCurrentRule.ThenExp)
        End If

        If _xCurrentRule.ElseExp Is Nothing Then
            _xBuilderElse.AddSubExpPanel(Nothing)
        Else
            _xBuilderElse.LoadExpression(_xCurrentRule.ElseExp)
        End If

        _pnRuleControls.Enabled = True

    End Sub

    ''' <summary>
    ''' Checks only the builders the chosen rule type uses. It stops at the first invalid one,
    ''' switches to its tab, shows the message and returns False.
    ''' </summary>
    Private Function ValidateExpressions() As Boolean
        Dim xStr As String

        If _rbSimple.Checked Then
            If Not _xBuilderSimple.IsValid Then
                xStr = Globals.rm.GetString("Err_InvalidExpression")
                Globals.MFDMsgBox(xStr, MsgBoxStyle.Exclamation)
                Return False
            End If
        ElseIf _rbIfThen.Checked Or _rbIfThenElse.Checked Then
            If Not _xBuilderIf.IsValid Then
                _tcComplex.SelectedTab = _tpIf
                xStr = Globals.rm.GetString("Err_InvalidExpression")
                Globals.MFDMsgBox(xStr, MsgBoxStyle.Exclamation)
                Return False
            End If

            If Not _xBuilderThen.IsValid Then
                _tcComplex.SelectedTab = _tpThen
                xStr = Globals.rm.GetString("Err_InvalidExpression")
                Globals.MFDMsgBox(xStr, MsgBoxStyle.Exclamation)
                Return False
            End If

            If _rbIfThenElse.Checked Then
                If Not _xBuilderElse.IsValid Then
                    _tcComplex.SelectedTab = _tpElse
                    xStr = Globals.rm.GetString("Err_InvalidExpression")
                    Globals.MFDMsgBox(xStr, MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False, leaving the rule unchanged, when an expression is invalid. nNewSel is the
    ''' index to select afterwards; -1 keeps the current rule selected.
    ''' </summary>
    Public Function SaveCurrentRule(Optional ByVal nNewSel As Integer = -1) As Boolean
        ' Nothing is loaded, for example after a delete, so there is nothing to save.
        If _xCurrentRule Is Nothing Then
            Return True
        End If

        If Not ValidateExpressions() Then Return False

        'Save values from current rule to the rule object
        If _rbSimple.Checked Then
            ' Only the expressions of the chosen type are overwritten; for example, switching to
            ' Simple leaves IfExp and ThenExp as they were.
            _xCurrentRule.RuleType = ValidationRule.RuleTypeEnum.Simple
            _xCurrentRule.Exp = _xBuilderSimple.GetExpression
        ElseIf _rbIfThen.Checked Then
            _xCurrentRule.RuleType = ValidationRule.RuleTypeEnum.IfThen
            _xCurrentRule.IfExp = _xBuilderIf.GetExpression
            _xCurrentRule.ThenExp = _xBuilderThen.GetExpression
        ElseIf _rbIfThenElse.Checked Then
            _xCurrentRule.RuleType = ValidationRule.RuleTypeEnum.IfThenElse
            _xCurrentRule.IfExp = _xBuilderIf.GetExpression
            _xCurrentRule.ThenExp = _xBuilderThen.GetExpression
            _xCurrentRule.ElseExp = _xBuilderElse.GetExpression
        End If

        _xCurrentRule.Enabled = cbEnabled.Checked
        _xCurrentRule.ShortDescription = _tbShortDesc.Text
        _xCurrentRule.LongDescription = _tbLongDesc.Text
        _xCurrentRule.Critical = _cbCritical.Checked
        _xCurrentRule.HighlightFields = _cbHighlight.Checked
        _xCurrentRule.HighlightColorInt = _lbHighlightColor.BackColor.ToArgb()

        'Save values into the list box
        RemoveHandler _lbRules.SelectedIndexChanged, AddressOf _lbRules_SelectedIndexChanged
        ' With the selection handler detached just above, the item is reassigned into its own slot
        ' so the list box redraws its text and an edited short description shows.
        _lbRules.Items(_lbRules.Items.IndexOf(_xCurrentRule)) = _xCurrentRule
        ' When called from the selection handler, nNewSel is the index the user just picked, so
        ' the selection stays there rather than jumping back.
        If nNewSel > -1 Then
            _lbRules.SelectedIndex = nNewSel
        Else
            _lbRules.SelectedItem = _xCurrentRule
        End If
        AddHandler _lbRules.SelectedIndexChanged, AddressOf _lbRules_SelectedIndexChanged

        Return True
    End Function

    ''' <summary>
    ''' Saves the open rule, checks the rule references and only then replaces the form's rules; any
    ''' failure keeps the dialog open.
    ''' </summary>
    Private Sub _btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _btnOK.Click
        If Not SaveCurrentRule() Then
            Exit Sub
        End If

        'If the form was modified, must copy the rules to the form
        Dim xRules As New ArrayList
        For Each xmvr As MFValidationRule In _lbRules.Items
            xRules.Add(xmvr)
        Next

        'First check that there are no missing references in the rules.
        Dim xMissingRef As String = ""
        Dim xRuleName As String = ""
        ' If a rule refers to something missing from the form, the message is shown and the form's
        ' rule collection is left as it was.
        If _xform.CheckValidationRuleFields(xRules, xRuleName, xMissingRef) = False Then
            Dim xStr As String
            xStr = String.Format(rm.GetString("Err_ValidationRuleReference"), xMissingRef, xRuleName) 'Err_ValidationRuleReference
            Globals.MFDMsgBox(xStr, MsgBoxStyle.Exclamation)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        ' Clearing and re-adding in list order makes reordering with Up/Down take effect on the
        ' form.
        _xform.ValidationRules.Clear()

        'Add the rules to the form in order
        Dim n As Integer = 1
        For Each xmvr As MFValidationRule In _lbRules.Items
            _xform.ValidationRules.Add(xmvr)
            n += 1
        Next

        Me.DialogResult = DialogResult.OK

    End Sub

    Private Sub _btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _btnCancel.Click
        ' Cancel sets Abort, not Cancel, as the dialog result.
        Me.DialogResult = DialogResult.Abort
    End Sub

    ''' <summary>
    ''' Saves first, so an invalid open rule blocks adding a new one.
    ''' </summary>
    Private Sub _btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _btnAdd.Click
        'Need to first save the current rule so the rules are built correctly
        If Not SaveCurrentRule() Then
            Exit Sub
        End If

        Dim xNewRule As New MFValidationRule
        ' Numbered by list size plus one, so with three rules the new one ends in 4; after
        ' deletions the number can repeat an existing name.
        xNewRule.ShortDescription = rm.GetString("New_ValidationRule") & " " & (_lbRules.Items.Count + 1).ToString
        _lbRules.BeginUpdate()
        _lbRules.Items.Add(xNewRule)
        _lbRules.SelectedItem = xNewRule
        _lbRules.EndUpdate()
    End Sub

    ''' <summary>
    ''' Enables buttons from the selection position. With three rules and index 0 selected, Up is
    ''' disabled and Down enabled; at index 2 it is the reverse.
    ''' </summary>
    Private Sub UpdateVRControls()
        'Set control states appropriately
        If _lbRules.SelectedIndex < 0 Then
            _btnUp.Enabled = False
            _btnDown.Enabled = False
            _btnDelete.Enabled = False
            _btnCopy.Enabled = False
        Else
            If _lbRules.SelectedIndex > 0 Then
                _btnUp.Enabled = True
            Else
                _btnUp.Enabled = False
            End If

            If _lbRules.SelectedIndex < _lbRules.Items.Count - 1 Then
                _btnDown.Enabled = True
            Else
                _btnDown.Enabled = False
            End If
            _btnDelete.Enabled = True

            Dim xRule As MFValidationRule
            xRule = CType(_lbRules.Items(_lbRules.SelectedIndex), MFValidationRule)
            _btnCopy.Enabled = True
            ' Copy is offered only when the rule has a simple expression; a rule whose Exp is
            ' Nothing cannot be copied.
            If xRule Is Nothing Then
                _btnCopy.Enabled = False
            ElseIf xRule.Exp Is Nothing Then
                _btnCopy.Enabled = False
            End If

        End If

        EnablePasteButton()

    End Sub

    ''' <summary>
    ''' Runs after the selection has already moved, so the save targets the previously loaded rule.
    ''' If that fails, the old item is reselected with the handler detached so the reselection does
    ''' not recurse.
    ''' </summary>
    Private Sub _lbRules_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If Not SaveCurrentRule(_lbRules.SelectedIndex) Then
                RemoveHandler _lbRules.SelectedIndexChanged, AddressOf _lbRules_SelectedIndexChanged
                _lbRules.SelectedItem = _xCurrentRule  'Set to prior selected item
                AddHandler _lbRules.SelectedIndexChanged, AddressOf _lbRules_SelectedIndexChanged
                Exit Sub
            End If
            ' Button states are refreshed before the newly selected rule is loaded into the
            ' editors.
            UpdateVRControls()
            LoadSelectedRule()
        Catch ex As System.Exception
            ' Any exception is passed to DumpException and otherwise swallowed, leaving the dialog
            ' open.
            DumpException(ex)
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation before checking whether anything is selected.
    ''' </summary>
    Private Sub _btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _btnDelete.Click
        Dim xRes As MsgBoxResult = Globals.MFDMsgBox(rm.GetString("Confirm_del_valrule"), MsgBoxStyle.YesNo)
        If xRes = MsgBoxResult.No Then Exit Sub

        Dim nIndx As Integer
        nIndx = _lbRules.SelectedIndex
        If nIndx < 0 Then Exit Sub

        ' Cleared before removal so that any selection-change save finds nothing to write back.
        ' Otherwise IndexOf on the removed rule would give -1.
        _xCurrentRule = Nothing
        _lbRules.Items.RemoveAt(nIndx)

        ' Loads whatever is now selected; if nothing is, the editors are reset and disabled.
        LoadSelectedRule()
    End Sub

    ''' <summary>
    ''' Swaps the selected rule with the one above it. The handler is detached during the swap so
    ''' the move is not treated as a user selection needing save and load.
    ''' </summary>
    Private Sub _btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _btnUp.Click
        Dim nIndx As Integer, xvr1, xvr2 As MFValidationRule
        nIndx = _lbRules.SelectedIndex
        If nIndx < 1 Then Exit Sub  '<1 so we won't have to recheck for < 0 when _lbRules.SelectedIndex - 1 or index +1

        xvr1 = CType(_lbRules.Items(nIndx - 1), MFValidationRule)
        xvr2 = CType(_lbRules.Items(nIndx), MFValidationRule)

        RemoveHandler _lbRules.SelectedIndexChanged, AddressOf _lbRules_SelectedIndexChanged
        _lbRules.BeginUpdate()
        _lbRules.Items(nIndx - 1) = xvr2
        _lbRules.Items(nIndx) = xvr1
        _lbRules.EndUpdate()
        _lbRules.SelectedIndex = nIndx - 1

        UpdateVRControls()
        AddHandler _lbRules.SelectedIndexChanged, AddressOf _lbRules_SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Swaps the selected rule with the one below it, in the same way as Up.
    ''' </summary>
    Private Sub _btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _btnDown.Click
        Dim nIndx As Integer, xvr1, xvr2 As MFValidationRule
        nIndx = _lbRules.SelectedIndex
        ' With three rules, index 1 may move down (1 > 1 is false) but index 2 exits.
        If nIndx > _lbRules.Items.Count - 2 Then Exit Sub

        xvr1 = CType(_lbRules.Items(nIndx + 1), MFValidationRule)
        xvr2 = CType(_lbRules.Items(nIndx), MFValidationRule)

        RemoveHandler _lbRules.SelectedIndexChanged, AddressOf _lbRules_SelectedIndexChanged
        _lbRules.BeginUpdate()
        _lbRules.Items(nIndx + 1) = xvr2
        _lbRules.Items(nIndx) = xvr1
        _lbRules.EndUpdate()
        _lbRules.SelectedIndex = nIndx + 1

        UpdateVRControls()
        AddHandler _lbRules.SelectedIndexChanged, AddressOf _lbRules_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Hiding the tab control exposes the Simple builder placed in the same area.
    ''' </summary>
    Private Sub _rbSimple_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _rbSimple.CheckedChanged
        If Not _rbSimple.Checked Then Exit Sub

        _tcComplex.Visible = False

    End Sub

    Private Sub _rbIfThen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _rbIfThen.CheckedChanged
        If Not _rbIfThen.Checked Then Exit Sub

        ' If-Then has no Else branch, so the Else page is removed; If-Then-Else adds it back at
        ' the end.
        If _tcComplex.TabPages.Contains(_tpElse) Then
            _tcComplex.TabPages.Remove(_tpElse)
        End If
        _tcComplex.SelectedTab = _tpIf
        _tcComplex.Visible = True

    End Sub

    Private Sub _rbIfThenElse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _rbIfThenElse.CheckedChanged
        If Not _rbIfThenElse.Checked Then Exit Sub

        If Not _tcComplex.TabPages.Contains(_tpElse) Then
            _tcComplex.TabPages.Add(_tpElse)
        End If

        _tcComplex.SelectedTab = _tpIf
        _tcComplex.Visible = True

    End Sub

    ''' <summary>
    ''' The colour can be changed only while highlighting is on; the label is hidden otherwise.
    ''' </summary>
    Private Sub _lbHighlightColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _lbHighlightColor.Click
        If Not _cbHighlight.Checked Then
            Exit Sub
        End If
        If _xcdlg.ShowDialog() = DialogResult.OK Then
            _lbHighlightColor.BackColor = _xcdlg.Color
        End If
    End Sub

    Private Sub _cbHighlight_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cbHighlight.CheckedChanged
        _lbHighlightColor.Visible = _cbHighlight.Checked
    End Sub

    ''' <summary>
    ''' Puts the rule object on the clipboard under a custom format, plus its generated VB script as
    ''' Unicode text, so it can be pasted into this dialog or into a text editor.
    ''' </summary>
    Private Sub _btnCopy_Click(sender As System.Object, e As System.EventArgs) Handles _btnCopy.Click
        Dim nIndx As Integer, xvr1 As MFValidationRule
        nIndx = _lbRules.SelectedIndex
        If nIndx < 0 Then Exit Sub

        xvr1 = CType(_lbRules.Items(nIndx), MFValidationRule)
        If xvr1 Is Nothing Then Exit Sub

        Dim xData As DataObject = New DataObject()

        Dim xScript As MFScript = New MFScript()
        Dim b As New StringBuilder()
        Dim vb As New VBBuilder()

        ' The script text placed on the clipboard is whatever this call appends to b.
        xScript.BuildRuleScriptVB(vb, xvr1, "", b, Form.ValidationRules)

        xData.SetData("LorveVel.MFValidationRule", xvr1)
        xData.SetData(DataFormats.UnicodeText, b.ToString)

        SafeSetClipboardObject(xData, False, 5)

        ' Refreshes Paste immediately, since the clipboard now holds a rule.
        EnablePasteButton()

    End Sub

    ''' <summary>
    ''' Pastes only the custom rule format. The rule from ValidationRule.Clone is appended and
    ''' selected, which triggers the usual save of the open rule and load of the pasted one.
    ''' </summary>
    Private Sub _btnPaste_Click(sender As System.Object, e As System.EventArgs) Handles _btnPaste.Click
        Dim dat As IDataObject = SafeGetClipboardObject(5)
        If dat Is Nothing Then Exit Sub

        If dat.GetDataPresent("LorveVel.MFValidationRule") Then
            Dim xvr1, xvr2 As MFValidationRule
            xvr1 = CType(dat.GetData("LorveVel.MFValidationRule"), MFValidationRule)
            If xvr1 Is Nothing Then Exit Sub

            xvr2 = CType(ValidationRule.Clone(xvr1), MFValidationRule)

            For Each vr As MFValidationRule In _lbRules.Items
                ' The prefix is added once for each rule whose name matches the name as it stands
                ' at that moment, so one paste can pick up the prefix more than once.
                If vr.ShortDescription = xvr2.ShortDescription Then xvr2.ShortDescription = rm.GetString("Copy of") & xvr2.ShortDescription
            Next

            _lbRules.BeginUpdate()
            _lbRules.Items.Add(xvr2)
            _lbRules.SelectedItem = xvr2
            _lbRules.EndUpdate()
        End If

    End Sub

    ''' <summary>
    ''' Paste is enabled only while the clipboard holds the custom rule format.
    ''' </summary>
    Private Sub EnablePasteButton()
        Dim dat As IDataObject = SafeGetClipboardObject(5)

        If dat IsNot Nothing Then

            If dat.GetDataPresent("LorveVel.MFValidationRule") Then
                _btnPaste.Enabled = True
            Else
                _btnPaste.Enabled = False
            End If
        Else
            _btnPaste.Enabled = False
        End If

    End Sub

    Private Sub FrmValidationRules_Load(sender As Object, e As EventArgs)
        ' Restores the bounds saved on close; nothing is stored before the first close.
        If RegMgr.ReadDwordValue("ValidationForm_Width") > 0 Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Bounds = New Rectangle(RegMgr.ReadDwordValue("ValidationForm_X"), RegMgr.ReadDwordValue("ValidationForm_Y"), _
                                      RegMgr.ReadDwordValue("ValidationForm_Width"), RegMgr.ReadDwordValue("ValidationForm_Height"))
        End If
        ' The maximized flag is stored as the string form of True or False.
        If RegMgr.ReadStrValue("ValidationForm_Maximized") = CStr(True) Then Me.WindowState = FormWindowState.Maximized
    End Sub

    Private Sub FrmValidationRules_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' When maximized, only the flag is written, so the last normal bounds stay stored for the
        ' next restore.
        If Me.WindowState = FormWindowState.Maximized Then
            RegMgr.WriteStrValue("ValidationForm_Maximized", True, "")
        Else
            RegMgr.WriteStrValue("ValidationForm_Maximized", False, "")
            RegMgr.WriteDwordValue("ValidationForm_X", Me.Location.X, "")
            RegMgr.WriteDwordValue("ValidationForm_Y", Me.Location.Y, "")
            RegMgr.WriteDwordValue("ValidationForm_Height", Me.Height, "")
            RegMgr.WriteDwordValue("ValidationForm_Width", Me.Width, "")
        End If
    End Sub

    ''' <summary>
    ''' The Delete key repeats the Delete button's confirmation and removal.
    ''' </summary>
    Private Sub lbRules_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles _lbRules.KeyDown
        If e.KeyCode = Keys.Delete Then
            Dim xRes As MsgBoxResult = Globals.MFDMsgBox(rm.GetString("Confirm_del_valrule"), MsgBoxStyle.YesNo)
            If xRes = MsgBoxResult.No Then Exit Sub

            Dim nIndx As Integer
            nIndx = _lbRules.SelectedIndex
            If nIndx < 0 Then Exit Sub

            _xCurrentRule = Nothing
            _lbRules.Items.RemoveAt(nIndx)

            LoadSelectedRule()
        End If

    End Sub

End Class
