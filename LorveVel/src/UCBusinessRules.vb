''' <summary>
''' Edits a form's list of business rules, with a list box of rule names and edit fields for the
''' selected rule. LoadBusinessRules copies the caller's rules into a private working list and fills
''' the list box and the field and extension combo boxes. SaveBusinessRules writes the edits back
''' into the caller's list. Before a change of selection, a reorder, an add or the feedback dialog,
''' the edit fields are written back into the selected rule, and a failed validation blocks that
''' action. m_bIgnoreChange tells the list box's selection handler to skip one event raised by this
''' control's own code.
''' </summary>
Public Class UCBusinessRules
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Working list of rules in list-box order; item n of the list box is rule n here because the
    ''' list box is always rebuilt from this list.
    ''' </summary>
    Private m_aryBusinessRules As New ArrayList
    ''' <summary>
    ''' Index of the rule whose values the edit fields hold, or -1 when none; saving and validation
    ''' do nothing while it is -1.
    ''' </summary>
    Private m_nSelectedBR As Integer = -1
    Private m_strValidationError As String
    ''' <summary>
    ''' Form the rules belong to, set by LoadBusinessRules and used by the feedback dialog and when
    ''' adding extensions.
    ''' </summary>
    Private m_form As MFForm
    ''' <summary>
    ''' When True, the next SelectedIndexChanged of the list box only clears this flag and returns,
    ''' so a selection made by code doesn't trigger a save and reload.
    ''' </summary>
    Private m_bIgnoreChange As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Checks the edit fields and shows a message at the first failure, returning False; with no
    ''' rule selected it passes. The type checks compare CBType's index with the rule type values,
    ''' so the combo's item order must follow them, as LoadBusinessRule and SaveBusinessRule also
    ''' assume.
    ''' </summary>
    Public Function ValidateBusinessRule() As Boolean
        If m_nSelectedBR = -1 Then
            Return True
        End If

        If TBName.Text = "" Then
            MFDMsgBox(rm.GetString("ValErr_NameRequired"), vbOKOnly)
            Return False
        End If

        If TBExpression.Text = "" Then
            MFDMsgbox(rm.GetString("ValErr_ExprRequired"), vbOKOnly)
            Return False
        End If

        ' For example, type Assignment with no result field chosen fails with the
        ' destination-required message.
        If (CBType.SelectedIndex = MFBusinessRule.BusinessRuleType.Assignment) And (CBResultField.SelectedItem = "") Then
            MFDMsgBox(rm.GetString("ValErr_DestRequired"), vbOKOnly)
            Return False
        End If

        If (CBType.SelectedIndex = MFBusinessRule.BusinessRuleType.TextAssignment) And (CBSourceField.SelectedItem = "") Then
            MFDMsgBox(rm.GetString("ValErr_SrcRequired"), vbOKOnly)
            Return False
        End If

        If (CBType.SelectedIndex = MFBusinessRule.BusinessRuleType.Extension) And (CBExtension.SelectedItem = "") Then
            MFDMsgBox(rm.GetString("ValErr_ExtRequired"), vbOKOnly)
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Fills both field combos with the name of every control on every page of the form, and the
    ''' extension combo with the form's extension names in stored order. It then makes all six
    ''' combos drop-down lists, so only listed items can be picked.
    ''' </summary>
    Private Sub LoadCombo(ByRef xform As MFForm)
        Dim i, c As Integer
        Dim ary As New ArrayList
        Dim pg As MFFormPage
        Dim x As MFFormControl
        Dim xex As MFExtensionData

        ' Get a list of control names
        For i = 0 To xform.Pages.Count - 1
            pg = xform.Pages(i)
            For c = 0 To pg.ControlList.Count - 1
                x = pg.ControlList.Item(c)
                ary.Add(x.Name)
            Next
        Next

        ' Sorting the merged list puts controls from all pages into one alphabetical order.
        ary.Sort()

        CBResultField.Items.Clear()
        CBSourceField.Items.Clear()

        For i = 0 To ary.Count - 1
            CBResultField.Items.Add(ary(i))
            CBSourceField.Items.Add(ary(i))
        Next

        ' Load the extensions combo box
        CBExtension.BeginUpdate()
        CBExtension.Items.Clear()

        For i = 0 To xform.ExtensionData.Count - 1
            xex = xform.ExtensionData.Item(i)
            CBExtension.Items.Add(xex.Name)
        Next

        CBExtension.EndUpdate()

        CBResultField.DropDownStyle = ComboBoxStyle.DropDownList
        CBSourceField.DropDownStyle = ComboBoxStyle.DropDownList
        CBType.DropDownStyle = ComboBoxStyle.DropDownList
        CBScope.DropDownStyle = ComboBoxStyle.DropDownList
        CBNonCritical.DropDownStyle = ComboBoxStyle.DropDownList
        CBExtension.DropDownStyle = ComboBoxStyle.DropDownList

    End Sub

    ''' <summary>
    ''' Rebuilds the list box from the working list. Clearing the items drops the list box's
    ''' selection, so callers set the selected index again afterward.
    ''' </summary>
    Private Sub LoadBusinessRuleList()
        Dim xbr As MFBusinessRule
        Dim i As Integer

        LBBusinessRules.BeginUpdate()
        LBBusinessRules.Items.Clear()

        For i = 0 To m_aryBusinessRules.Count - 1
            xbr = m_aryBusinessRules.Item(i)
            LBBusinessRules.Items.Add(xbr.Name)
        Next

        LBBusinessRules.EndUpdate()

    End Sub

    ''' <summary>
    ''' Appends to the working list rather than replacing it, so loading twice into one control
    ''' would repeat the rules.
    ''' </summary>
    Public Sub LoadBusinessRules(ByRef xlist As ArrayList, ByRef xform As MFForm)
        Dim i As Integer

        For i = 0 To xlist.Count - 1
            m_aryBusinessRules.Add(xlist.Item(i))
        Next

        LoadBusinessRuleList()
        LoadCombo(xform)
        m_form = xform

    End Sub

    ''' <summary>
    ''' Copies one rule into the edit fields. Type and Scope are used directly as combo indexes, and
    ''' NonCritical maps True to index 0 and False to 1. Changing CBType's index runs
    ''' CBType_SelectedIndexChanged, which shows the fields that type uses.
    ''' </summary>
    Private Sub LoadBusinessRule(ByRef xbr As MFBusinessRule)
        TBName.Text = xbr.Name
        TBDescription.Text = xbr.Description
        CBType.SelectedIndex = xbr.Type
        CBScope.SelectedIndex = xbr.Scope
        If xbr.NonCritical Then
            CBNonCritical.SelectedIndex = 0
        Else
            CBNonCritical.SelectedIndex = 1
        End If
        CBExtension.SelectedItem = xbr.ExtensionName
        CBSourceField.SelectedItem = xbr.SourceField
        CBResultField.SelectedItem = xbr.ResultField
        TBExpression.Text = xbr.Expression
    End Sub

    ''' <summary>
    ''' The list box must have a selection here, since an index of -1 makes the ArrayList lookup
    ''' throw.
    ''' </summary>
    Private Sub LoadSelectedBusinessRule()
        Dim xbr As MFBusinessRule

        m_nSelectedBR = LBBusinessRules.SelectedIndex

        xbr = m_aryBusinessRules.Item(m_nSelectedBR)

        LoadBusinessRule(xbr)

        UpdateControls()

    End Sub

    ''' <summary>
    ''' Writes the edit fields into the selected rule, then rebuilds the list box so a renamed rule
    ''' shows its new name, and reselects nNewSel if given, otherwise the rule just saved. It
    ''' returns True without doing anything when no rule is selected, and False without writing when
    ''' validation fails.
    ''' </summary>
    Public Function SaveBusinessRule(Optional ByVal nNewSel As Integer = -1) As Boolean
        Dim xbr As MFBusinessRule

        If m_nSelectedBR < 0 Then
            Return True
        End If

        If ValidateBusinessRule() = False Then
            Return False
        End If

        xbr = m_aryBusinessRules.Item(m_nSelectedBR)

        xbr.Name = TBName.Text
        xbr.Description = TBDescription.Text
        xbr.Type = CBType.SelectedIndex
        xbr.Scope = CBScope.SelectedIndex
        ' Index 0 means non-critical, matching LoadBusinessRule.
        If CBNonCritical.SelectedIndex = 0 Then
            xbr.NonCritical = True
        Else
            xbr.NonCritical = False
        End If
        xbr.ExtensionName = CBExtension.SelectedItem
        xbr.SourceField = CBSourceField.SelectedItem
        xbr.ResultField = CBResultField.SelectedItem
        xbr.Expression = TBExpression.Text
        m_bIgnoreChange = True
        LoadBusinessRuleList()
        m_bIgnoreChange = True
        ' The selection handler passes the index the user clicked, because the rebuild above would
        ' otherwise lose it.
        If nNewSel > -1 Then
            LBBusinessRules.SelectedIndex = nNewSel
        Else
            LBBusinessRules.SelectedIndex = m_nSelectedBR
        End If
        Return True
    End Function

    ''' <summary>
    ''' If the current edits fail validation, the caller's list is left untouched. Otherwise its
    ''' contents are replaced by the working list in its current order.
    ''' </summary>
    Public Sub SaveBusinessRules(ByRef xlist As ArrayList)
        Dim i As Integer

        If SaveBusinessRule() = False Then
            Exit Sub
        End If

        xlist.Clear()

        For i = 0 To m_aryBusinessRules.Count - 1
            xlist.Add(m_aryBusinessRules.Item(i))
        Next
    End Sub

    ''' <summary>
    ''' Covers the edit fields with the hider panel and disables move and delete when nothing is
    ''' selected. Up is enabled except on the first item and Down except on the last. For example,
    ''' with 3 rules and index 2 selected, Up is on and Down is off.
    ''' </summary>
    Private Sub UpdateControls()

        If LBBusinessRules.SelectedIndex < 0 Then
            PNHider.Visible = True
            BtnUp.Enabled = False
            BtnDown.Enabled = False
            BtnBRDelete.Enabled = False
        Else
            PNHider.Visible = False
            BtnBRDelete.Enabled = True
            If LBBusinessRules.SelectedIndex > 0 Then
                BtnUp.Enabled = True
            Else
                BtnUp.Enabled = False
            End If

            If LBBusinessRules.SelectedIndex < (LBBusinessRules.Items.Count - 1) Then
                BtnDown.Enabled = True
            Else
                BtnDown.Enabled = False
            End If
        End If

    End Sub


    ''' <summary>
    ''' Runs when the user picks another rule: it saves the rule being left, then loads the newly
    ''' selected one.
    ''' </summary>
    Private Sub LBBusinessRules_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBBusinessRules.SelectedIndexChanged
        Dim nTopIndex As Integer

        If m_bIgnoreChange Then
            m_bIgnoreChange = False
            Exit Sub
        End If

        ' The rebuild during the save resets scrolling, so the top visible item is restored at the
        ' end.
        nTopIndex = LBBusinessRules.TopIndex

        ' If the rule being left fails validation, the selection returns to it so the user stays
        ' on that rule. The flag keeps this reselect from running the handler again.
        If Not SaveBusinessRule(LBBusinessRules.SelectedIndex) Then
            'Added because it does a weird thing with the index - it wants to select the last item in the list?
            m_bIgnoreChange = True
            LBBusinessRules.SelectedIndex = m_nSelectedBR
            Exit Sub
        End If

        UpdateControls()
        LoadSelectedBusinessRule()

        LBBusinessRules.TopIndex = nTopIndex

    End Sub

    ''' <summary>
    ''' Swaps the selected rule with the one above it after saving, then rebuilds the list and
    ''' reselects the moved rule. For example, moving index 2 up puts it at 1 and the former rule 1
    ''' at 2.
    ''' </summary>
    Private Sub BtnUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnUp.Click
        Dim xbr, xbrAbove As MFBusinessRule
        Dim n As Integer

        ' Index 0 has nothing above it, and -1 means no selection.
        If LBBusinessRules.SelectedIndex < 1 Then
            Exit Sub
        End If

        If SaveBusinessRule() = False Then
            Exit Sub
        End If

        n = LBBusinessRules.SelectedIndex

        xbr = m_aryBusinessRules.Item(n)
        xbrAbove = m_aryBusinessRules.Item((n - 1))

        m_aryBusinessRules.Item(n) = xbrAbove
        m_aryBusinessRules.Item((n - 1)) = xbr

        LoadBusinessRuleList()
        m_bIgnoreChange = True
        LBBusinessRules.SelectedIndex = n - 1
        ' m_nSelectedBR follows the moved rule, so the next save writes the edit fields into that
        ' rule.
        m_nSelectedBR = LBBusinessRules.SelectedIndex

        UpdateControls()

    End Sub

    ''' <summary>
    ''' Mirror of BtnUp_Click that swaps with the rule below; UpdateControls disables the button on
    ''' the last item.
    ''' </summary>
    Private Sub BtnDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDown.Click
        Dim xbr, xbrBelow As MFBusinessRule
        Dim n As Integer

        If LBBusinessRules.SelectedIndex > LBBusinessRules.Items.Count - 1 Then
            Exit Sub
        End If

        If SaveBusinessRule() = False Then
            Exit Sub
        End If

        n = LBBusinessRules.SelectedIndex

        xbr = m_aryBusinessRules.Item(n)
        xbrBelow = m_aryBusinessRules.Item((n + 1))

        m_aryBusinessRules.Item(n) = xbrBelow
        m_aryBusinessRules.Item((n + 1)) = xbr

        LoadBusinessRuleList()
        m_bIgnoreChange = True
        LBBusinessRules.SelectedIndex = n + 1
        m_nSelectedBR = LBBusinessRules.SelectedIndex

        UpdateControls()

    End Sub

    ''' <summary>
    ''' Saves the current edits, then appends a new rule named from a resource string and the new
    ''' count; for example, with three rules the new one gets number 4. Its selection is set without
    ''' m_bIgnoreChange, so the selection handler loads it into the edit fields.
    ''' </summary>
    Private Sub BtnBRAddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBRAddNew.Click
        Dim xbr As MFBusinessRule

        If SaveBusinessRule() = False Then
            Exit Sub
        End If

        xbr = New MFBusinessRule
        xbr.Name = rm.GetString("New_Business_Rule") & " " & (m_aryBusinessRules.Count + 1).ToString
        m_aryBusinessRules.Add(xbr)
        LoadBusinessRuleList()
        LBBusinessRules.SelectedIndex = LBBusinessRules.Items.Count - 1
        UpdateControls()

    End Sub

    ''' <summary>
    ''' Deletes the selected rule after a Yes answer. It then selects the rule that moved into its
    ''' index or, if the last rule was deleted, the new last one. For example, deleting index 4 of 5
    ''' selects index 3, and deleting index 1 of 5 selects the new index 1. The deleted rule's
    ''' unsaved edits are dropped without validation.
    ''' </summary>
    Private Sub BtnBRDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBRDelete.Click

        If m_nSelectedBR < 0 Then
            Exit Sub
        End If

        If MFDMsgBox(rm.GetString("Bizrule_Delete_Confirm"), MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        m_aryBusinessRules.RemoveAt(m_nSelectedBR)

        LoadBusinessRuleList()

        If LBBusinessRules.Items.Count > 0 Then
            ' The edit fields still hold the deleted rule, so the handler must not save them into
            ' the rule now at this index.
            m_bIgnoreChange = True
            If m_nSelectedBR = LBBusinessRules.Items.Count Then
                LBBusinessRules.SelectedIndex = m_nSelectedBR - 1
            Else
                LBBusinessRules.SelectedIndex = m_nSelectedBR
            End If
            LoadSelectedBusinessRule()
        Else
            ' With no rules left, nothing is selected and UpdateControls hides the edit fields.
            m_nSelectedBR = -1
        End If

        UpdateControls()

    End Sub

    ''' <summary>
    ''' Shows only the inputs the chosen type uses. Validation uses scope and non-critical,
    ''' Assignment a result field, TextAssignment source and result fields, and Extension an
    ''' extension plus its add button; Action uses none. Each label follows its combo.
    ''' </summary>
    Private Sub CBType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBType.SelectedIndexChanged
        Select Case CBType.SelectedIndex
            Case MFBusinessRule.BusinessRuleType.Validation
                CBExtension.Visible = False
                CBResultField.Visible = False
                CBSourceField.Visible = False
                CBScope.Visible = True
                CBNonCritical.Visible = True
            Case MFBusinessRule.BusinessRuleType.Action
                CBExtension.Visible = False
                CBResultField.Visible = False
                CBSourceField.Visible = False
                CBScope.Visible = False
                CBNonCritical.Visible = False
            Case MFBusinessRule.BusinessRuleType.Assignment
                CBExtension.Visible = False
                CBResultField.Visible = True
                CBSourceField.Visible = False
                CBScope.Visible = False
                CBNonCritical.Visible = False
            Case MFBusinessRule.BusinessRuleType.TextAssignment
                CBExtension.Visible = False
                CBResultField.Visible = True
                CBSourceField.Visible = True
                CBScope.Visible = False
                CBNonCritical.Visible = False
            Case MFBusinessRule.BusinessRuleType.Extension
                CBExtension.Visible = True
                CBResultField.Visible = False
                CBSourceField.Visible = False
                CBScope.Visible = False
                CBNonCritical.Visible = False
        End Select

        LBExtension.Visible = CBExtension.Visible
        LBResultField.Visible = CBResultField.Visible
        LBSourceField.Visible = CBSourceField.Visible
        LBScope.Visible = CBScope.Visible
        LBNonCritical.Visible = CBNonCritical.Visible
        BNAddExtension.Visible = CBExtension.Visible
    End Sub

    Public Sub AllowFeedback(ByVal bAllow As Boolean)
        If bAllow Then
            BtnFeedback.Visible = True
        Else
            BtnFeedback.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Saves the current rule, then opens the feedback dialog on that rule's Feedback data, with
    ''' the form for context. Changes are written back only when the dialog closes with OK. The flag
    ''' is cleared again if the save fails.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFeedback.Click
        Dim xFrm As New FrmFeedback
        Dim xbus As MFBusinessRule

        m_bIgnoreChange = True
        If SaveBusinessRule() Then
            xbus = CType(m_aryBusinessRules.Item(m_nSelectedBR), MFBusinessRule)

            With xFrm
                .LoadUC(xbus.Feedback, m_form)

                If .ShowDialog() = DialogResult.OK Then
                    .SaveUC(xbus.Feedback)
                End If
            End With
        Else
            m_bIgnoreChange = False
        End If
        xFrm.Dispose()


    End Sub

    ''' <summary>
    ''' Lets the user pick an executable and loads its extension data into the form. It then refills
    ''' the combos so the new name appears and selects it. The dialog starts in the stored
    ''' "OpenExtension" directory when one is found. If loading fails, a message is shown and the
    ''' form is not changed.
    ''' </summary>
    Private Sub BNAddExtension_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BNAddExtension.Click
        Dim OpenFileDialog1 As New OpenFileDialog
        Dim xdir As String

        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.Filter = "Executable files (*.exe)|*.exe"
        xdir = RegMgr.ReadDir("OpenExtension")
        If xdir <> "" Then
            OpenFileDialog1.InitialDirectory = xdir
        End If
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim xEx As New MFExtensionData
            If xEx.LoadData(OpenFileDialog1.FileName) Then
                m_form.AddExtensionData(xEx)
                LoadCombo(m_form)
                CBExtension.SelectedItem = xEx.Name
            Else
                MFDMsgBox("Could not open " & OpenFileDialog1.FileName, vbOKOnly)
            End If
        End If
    End Sub
End Class
