' Provides the property dialog for a checkbox group control, which edits the group's layout,
' checkbox list, validation, web display and lock settings. LoadFormValues copies a group into the
' dialog's controls and into an in-memory DataTable that backs the checkbox grid. SaveFormValues
' writes them back after BtnOK_Click has passed ValidateForm. Sizes are kept in twips on the
' control but shown in ruler units, converted through the FormView. So the FormView must be set by
' LoadFormValues or SetFormView before the form loads. Named size presets are read from and
' appended to a tab-separated text file under the common application data folder.
#Region " Imports "

Imports System.Threading
Imports System.Resources
Imports System.Data.OleDb
Imports System.Data
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.IO


#End Region  'Imports

Public Class MFCheckboxGroupProp
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Message shown by BtnOK_Click when ValidateForm fails; an empty string means no message box
    ''' is shown.
    ''' </summary>
    Private m_validationError As String
    Private m_strUnits As String
    Private m_formview As FormView
    Private _xform As MFForm

#Region " Vars "

    Private m_aryCheckboxes As New ArrayList
    ''' <summary>
    ''' Backs DGCheckboxes. The columns are Value, Caption, ShowCaption and DefaultValue, and much
    ''' of the code reads them by index 0 to 3 in that order.
    ''' </summary>
    Friend WithEvents m_dtCheckboxes As New DataTable
    Private m_nSelected As Integer = -1
    ''' <summary>
    ''' Set just before one row/column text box clears the other, so that the other box's
    ''' TextChanged handler skips its own normalising once.
    ''' </summary>
    Private m_bIgnoreRowColChange As Boolean = False

#End Region  ' Vars 

    ''' <summary>
    ''' Name the control had when loaded; MEFieldName_Validating skips the uniqueness check while
    ''' the name still equals it.
    ''' </summary>
    Private m_strOrigName As String = ""

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Setup the checkbox table
        m_dtCheckboxes.BeginLoadData()
        m_dtCheckboxes.Clear()
        m_dtCheckboxes.TableName = "Checkboxes"
        m_dtCheckboxes.Columns.Clear()
        Dim dc As DataColumn = m_dtCheckboxes.Columns.Add("Value")
        dc = m_dtCheckboxes.Columns.Add("Caption")
        ' ShowCaption and DefaultValue are typed Boolean, so rows loaded from the strings
        ' "True"/"False" are converted by the column.
        dc = m_dtCheckboxes.Columns.Add("ShowCaption", System.Type.GetType("System.Boolean"))
        dc.DefaultValue = True
        dc = m_dtCheckboxes.Columns.Add("DefaultValue", System.Type.GetType("System.Boolean"))
        dc.DefaultValue = False
        m_dtCheckboxes.EndLoadData()
        DGCheckboxes.DataSource = m_dtCheckboxes
        ' The Notifications and Lock tabs are always taken out of the dialog here, whatever
        ' control is edited.
        TabControl1.TabPages.Remove(TPNotifications)
        TabControl1.TabPages.Remove(TPLock)
        TabControl1.SelectedTab = TabControl1.TabPages(0)
        ' The XPath field stays visible only when the stored Debug setting reads exactly "1".
        If RegMgr.ReadStrValue("Debug", "") <> "1" Then
            lblXPath.Visible = False
            TBXPath.Visible = False
        End If
        ' Hooked after the table is built, so defining the columns does not run the single-choice
        ' check.
        AddHandler m_dtCheckboxes.ColumnChanged, AddressOf columnChanged
    End Sub

    ''' <summary>
    ''' ColumnChanged fires after the new value is stored. Clearing the other rows re-enters this
    ''' handler, but with a False value, so the loop does not recurse further. Example: with single
    ''' choice on, ticking row 2's default while row 0 is ticked sets row 0 to False.
    ''' </summary>
    Private Sub columnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        'In single choice mode only one checkbox may be the default
        Dim row As DataRow
        If CBMutex.Checked AndAlso e.Column Is m_dtCheckboxes.Columns(3) AndAlso e.Row(3) = True Then
            For Each row In m_dtCheckboxes.Rows
                If row IsNot e.Row AndAlso row(3) = True Then
                    row(3) = False
                End If
            Next
        End If
    End Sub

    Public Property Units() As String
        Get
            Units = m_strUnits
        End Get
        Set(ByVal Value As String)
            m_strUnits = Value
        End Set
    End Property

    ''' <summary>
    ''' Needed when the dialog is shown without LoadFormValues, because OnLoad, validation of the
    ''' name and every unit conversion use the FormView.
    ''' </summary>
    Public Sub SetFormView(ByRef fv As FormView)
        m_formview = fv
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and stop at the first failure, leaving m_validationError set for
    ''' BtnOK_Click. Size and gap fields that are empty or just "." fail, though an empty inset
    ''' counts as zero. Rows with neither value nor caption are ignored. Values must be unique by
    ''' exact string match, since the Hashtable compares strings as-is.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        Dim nRow As Integer
        Dim sInset As String
        ' This message stays in place for every size, gap or style failure before the checkbox checks.
        m_validationError = rm.GetString("ValErr_SizeStyleRequired")
        ' An inset of "" or "." is treated as zero for the half-size check below.
        If TBInset.Text = "" Or TBInset.Text = "." Then
            sInset = "0.0"
        Else
            sInset = TBInset.Text
        End If
        If TBSizeX.Text = "" Or TBSizeX.Text = "." Then
            Return (False)
        ElseIf CType(TBSizeX.Text, Single) <= 0 Then
            Return (False)
        ElseIf TBSizeY.Text = "" Or TBSizeY.Text = "." Then
            Return (False)
        ElseIf CType(TBSizeY.Text, Single) <= 0 Then
            Return (False)
        ElseIf CBStyle.SelectedIndex = -1 Then
            Return (False)
        ElseIf tbRowsGap.Text = "" Or tbRowsGap.Text = "." Or _
                tbColumnsGap.Text = "" Or tbColumnsGap.Text = "." Then
            Return (False)
        Else
            Dim cbHash As New Hashtable
            Dim rowCheckbox As DataRow
            Dim strCkBoxVal As String
            If m_dtCheckboxes.Rows.Count = 0 Then
                m_validationError = rm.GetString("ValErr_CheckboxRequired")
                Return (False)
            End If
            ' Committing the rows first drops any deleted rows, so the index loop reads only live
            ' rows.
            m_dtCheckboxes.AcceptChanges()
            For nRow = 0 To m_dtCheckboxes.Rows.Count - 1
                rowCheckbox = m_dtCheckboxes.Rows(nRow)
                If rowCheckbox.IsNull("Value") And rowCheckbox.IsNull("Caption") Then
                    Continue For
                End If
                If rowCheckbox.IsNull("Value") Then
                    m_validationError = rm.GetString("ValErr_CheckboxValueRequired")
                    Return (False)
                Else
                    strCkBoxVal = rowCheckbox(0)
                    ' A missing key gives Nothing, which compares as not equal to 1, so only a
                    ' repeat value matches.
                    If cbHash(strCkBoxVal) = 1 Then
                        m_validationError = rm.GetString("ValErr_CheckboxNotUnique")
                        Return (False)
                    Else
                        cbHash.Add(strCkBoxVal, 1)
                    End If
                End If
                If rowCheckbox.IsNull("Caption") Then
                    m_validationError = rm.GetString("ValErr_CheckboxCaptionRequired")
                    Return (False)
                End If
            Next
            ' The inset may be at most half of each size. Example: size 1.0 by 0.5 with inset 0.3
            ' fails, since 0.3 is more than 0.25.
            If sInset > CType(TBSizeX.Text, Double) / 2 Or _
                    sInset > CType(TBSizeY.Text, Double) / 2 Then
                m_validationError = rm.GetString("ValErr_InsetConstraints")
                Return (False)
            ElseIf Not UcBusinessRules1.ValidateBusinessRule() Then
                m_validationError = ""
                Return (False)
            End If
        End If
        Return (True)
    End Function

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' The dialog closes only when validation passes; otherwise it stays open with its current
        ' values.
        If ValidateForm() Then
            Me.DialogResult = DialogResult.OK
        Else
            If m_validationError <> "" Then
                Globals.MFDMsgBox(m_validationError, MsgBoxStyle.OkOnly)
            End If
        End If
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub TBSizeX_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Not Char.IsDigit(e.KeyChar) And e.KeyChar <> "." Then
            e.Handled = True
        End If
    End Sub

    Private Sub TBSizeY_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Not Char.IsDigit(e.KeyChar) And e.KeyChar <> "." Then
            e.Handled = True
        End If
    End Sub

    Private Sub TBInset_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If Not Char.IsDigit(e.KeyChar) And e.KeyChar <> "." Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Writes the dialog back onto the control. Any existing Required rule is removed first and its
    ''' list position remembered. A new or reused rule is put back at that same position only while
    ''' Required is still ticked, so unticking it drops the rule. Sizes, gaps and inset are
    ''' converted from ruler units to twips. The checkbox list is rebuilt from the grid rows.
    ''' </summary>
    Public Sub SaveFormValues(ByRef xctl As MFCheckboxGroup)
        Dim bCaptionChanged, bOldCreateCap As Boolean
        Dim i As Integer
        Dim xrule As MFValidationRule
        Dim xcb As MFCheckbox
        Dim rowCheckbox As DataRow
        Dim oldRule As MFValidationRule
        Dim oldRuleIndex As Integer = -1

        oldRule = MFValidationRule.FindRequiredRule(xctl, _xform.ValidationRules)
        If Not (oldRule Is Nothing) Then
            oldRuleIndex = _xform.ValidationRules.IndexOf(oldRule)
            _xform.ValidationRules.Remove(oldRule)
        End If
        bOldCreateCap = False
        ' A changed field name or caption means an existing Required rule must be rebuilt to match
        ' the new text.
        If xctl.Name <> MEFieldName.Text Then
            bOldCreateCap = True
        End If
        bCaptionChanged = False
        If xctl.Caption <> TBCaption.Text Then
            bCaptionChanged = True
        End If

        'Checkboxes
        If xctl.Checkboxes.Count <> m_dtCheckboxes.Rows.Count Then
            CBResetLayout.Checked = True
        End If
        xctl.Caption = TBCaption.Text
        xctl.WebGroup = CBWebGroup.Text
        xctl.Description = TBDescription.Text
        xctl.Carryover = CBCarryover.Checked
        xctl.Style = CBStyle.SelectedIndex
        xctl.SizeX = m_formview.ConvertToTwips(CType(TBSizeX.Text, Double))
        xctl.SizeY = m_formview.ConvertToTwips(CType(TBSizeY.Text, Double))
        xctl.AutoGap = cbAutoGap.Checked
        xctl.RowGap = m_formview.ConvertToTwips(CType(tbRowsGap.Text, Double))
        xctl.ColumnGap = m_formview.ConvertToTwips(CType(tbColumnsGap.Text, Double))
        ' An empty or "." inset is stored as 0, matching how ValidateForm treated it.
        If TBInset.Text = "" Or TBInset.Text = "." Then
            xctl.Inset = 0
        Else
            xctl.Inset = m_formview.ConvertToTwips(CType(TBInset.Text, Double))
        End If
        xctl.Mutex = CBMutex.Checked
        xctl.Checkboxes.Clear()
        m_dtCheckboxes.AcceptChanges()
        For i = 0 To m_dtCheckboxes.Rows.Count - 1
            xcb = New MFCheckbox
            rowCheckbox = m_dtCheckboxes.Rows(i)
            ' Blank rows, with neither value nor caption, are left out of the saved list, just as
            ' ValidateForm skipped them.
            If rowCheckbox.IsNull("Value") And rowCheckbox.IsNull("Caption") Then
                Continue For
            End If
            xcb.Value = CType(rowCheckbox(0), String)
            xcb.Caption = CType(rowCheckbox(1), String)
            xcb.ShowCaption = CType(rowCheckbox(2), Boolean)
            xcb.DefaultValue = CType(rowCheckbox(3), Boolean)
            xctl.Checkboxes.Add(xcb)
        Next

        xctl.Name = MEFieldName.Text
        If cbRequired.Checked Then
            If oldRule Is Nothing Then
                ' No existing Required rule
                xrule = MFValidationRule.NewRequiredRule(xctl)
            Else
                ' Have to mod the existing field name or caption name
                If bOldCreateCap Or bCaptionChanged Then
                    ' The third argument passes whether the caption stayed the same, so the old
                    ' rule can be adapted to whichever of name or caption changed.
                    xrule = MFValidationRule.NewRequiredRule(xctl, _
                                                             oldRule, _
                                                             Not bCaptionChanged)
                Else
                    xrule = oldRule
                End If
            End If
            ' Reinserting at the old index keeps the form's rule order stable across edits.
            If oldRuleIndex > -1 Then
                _xform.ValidationRules.Insert(oldRuleIndex, xrule)
            Else
                _xform.ValidationRules.Add(xrule)
            End If
        End If
        UcFeedback1.SaveFeedbacks(xctl.Feedback)
        UcBusinessRules1.SaveBusinessRules(xctl.BusinessRules)
        ' Columns win when both boxes hold numbers; the count not chosen is set to 0. If neither
        ' is numeric, both stored counts are left unchanged.
        If IsNumeric(TBCols.Text) Then
            xctl.Cols = CType(TBCols.Text, Integer)
            xctl.Rows = 0
        ElseIf IsNumeric(TBRows.Text) Then
            xctl.Rows = CType(TBRows.Text, Integer)
            xctl.Cols = 0
        End If
        xctl.DownThenAcross = CBDownThenAcross.Checked
        xctl.XPath = TBXPath.Text
        xctl.FormLock_LockMove = cbLockMoveThisField.Checked
        xctl.FormLock_LockResize = cbLockResizeThisField.Checked
        xctl.FormLock_LockEdit = cbLockEditThisField.Checked
        xctl.FormLock_LockDelete = cbLockDeleteThisField.Checked

        'Store web info
        xctl.WebDescription = TBWebDescription.Text
        xctl.WebDescriptionDisplay = CBWebDescriptionDisplay.SelectedIndex
        xctl.WebCaptionDisplay = CBWebCaptionDisplay.SelectedIndex
        xctl.WebInitialState = cbInitialWebState.SelectedIndex
        ' Index 0 of the collapse drop-down means collapse on entry, and any other index means do
        ' not.
        If CBWebCollapseOnEntry.SelectedIndex = 0 Then
            xctl.WebCollapseOnEntry = True
        Else
            xctl.WebCollapseOnEntry = False
        End If

        xctl.Row = rowNumber.Value
        xctl.RowHeight = rowHeight.Value
        xctl.Column = columnNumber.Value
        xctl.ColumnWidth = columnWidth.Value
    End Sub

    ''' <summary>
    ''' Prepares the dialog for a field not yet placed. It applies the drawing preferences' preset
    ''' geometry by finding the preset's position in the name list. That position counts named lines
    ''' the same way SetGeometry does. The preferred style is applied only when it is a valid index
    ''' into CBStyle.
    ''' </summary>
    Public Sub SetupForNewField(ByVal xprefs As DrawingPrefs)
        'Setup for new field
        CBCreateCapLabel.Visible = True
        CBCreateCapLabel.Checked = True
        TabControl1.SelectedTab = TPLayout
        TBSizeX.Text = ""
        TBSizeY.Text = ""
        TBInset.Text = ""
        Dim i As Integer
        Dim ary As ArrayList = GetCheckboxGroupGeometryNames()
        For i = 0 To ary.Count - 1
            If ary(i) = xprefs.CBGeometry Then
                SetGeometry(i)
                Exit For
            End If
        Next
        If xprefs.CBStyle > -1 And CBStyle.Items.Count > xprefs.CBStyle Then
            CBStyle.SelectedIndex = xprefs.CBStyle
        End If
    End Sub

    ''' <summary>
    ''' Forms on any system version other than 4.x lose the business rules and feedback tabs and the
    ''' carryover option.
    ''' </summary>
    Private Sub AdjustForSystemVersion(ByVal xform As MFForm)
        If xform.SystemVersion <> MFForm.SystemVersions.Version4_x Then
            If TabControl1.TabPages.Contains(TPBizrules) Then
                TabControl1.TabPages.Remove(TPBizrules)
            End If
            If TabControl1.TabPages.Contains(TPFeedback) Then
                TabControl1.TabPages.Remove(TPFeedback)
            End If
            CBCarryover.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Fills every control from the group and remembers the form and view for later saving. Sizes
    ''' in twips are shown in ruler units with three decimals. Checkbox rows are loaded as unchanged
    ''' rows. For a group that already has checkboxes, the row/column layout controls stay disabled
    ''' until Reset Layout is ticked. For an empty group the Reset Layout box is hidden.
    ''' </summary>
    Public Sub LoadFormValues(ByRef xctl As MFCheckboxGroup, _
                              ByRef xform As MFForm, _
                              ByRef xformview As FormView)
        Dim sl As New Collections.Generic.List(Of String)
        Dim aryValues(3) As String
        Dim xcb As MFCheckbox
        Dim control As MFFormControl
        Dim lst As String
        Dim i As Integer

        m_formview = xformview
        _xform = xform
        m_strOrigName = xctl.Name

        MEFieldName.SetMask(FieldNameMask)

        TBInset.PositiveOnly = True
        TBSizeX.PositiveOnly = True
        TBSizeY.PositiveOnly = True

        MEFieldName.Text = xctl.Name
        TBCaption.Text = xctl.Caption
        'Get a list of all webgroups on this page.
        For Each control In xform.Pages(xform.PageNum).ControlList
            If Not String.IsNullOrEmpty(control.WebGroup) AndAlso Not sl.Contains(control.WebGroup) Then
                sl.Add(control.WebGroup)
            End If
        Next
        'Load the Web group combo
        sl.Sort()
        CBWebGroup.Items.Clear()
        For Each lst In sl
            CBWebGroup.Items.Add(lst)
        Next
        CBWebGroup.Text = xctl.WebGroup
        TBDescription.Text = xctl.Description
        CBCarryover.Checked = xctl.Carryover
        CBStyle.SelectedIndex = xctl.Style
        TBSizeX.Text = m_formview.ConvertFromTwips(xctl.SizeX).ToString("0.000")
        TBSizeY.Text = m_formview.ConvertFromTwips(xctl.SizeY).ToString("0.000")
        TBInset.Text = m_formview.ConvertFromTwips(xctl.Inset).ToString("0.000")
        CBMutex.Checked = xctl.Mutex
        cbAutoGap.Checked = xctl.AutoGap
        tbRowsGap.Text = m_formview.ConvertFromTwips(xctl.RowGap).ToString("0.000")
        tbColumnsGap.Text = m_formview.ConvertFromTwips(xctl.ColumnGap).ToString("0.000")

        cbRequired.Checked = MFValidationRule.ContainsRequiredRule(xctl, xform.ValidationRules)

        'Setup up the datagrid controls
        m_dtCheckboxes.BeginLoadData()
        m_dtCheckboxes.Clear()
        For i = 0 To xctl.Checkboxes.Count - 1
            xcb = CType(xctl.Checkboxes(i), MFCheckbox)
            m_dtCheckboxes.EndLoadData()
            aryValues(0) = xcb.Value
            aryValues(1) = xcb.Caption
            aryValues(2) = CStr(xcb.ShowCaption)
            aryValues(3) = CStr(xcb.DefaultValue)
            ' Passing True accepts each row as it is loaded, so it enters the table unchanged, and
            ' the RowChanged handler's check for an added state does not apply to it.
            m_dtCheckboxes.LoadDataRow(aryValues, True)
        Next
        m_dtCheckboxes.EndLoadData()
        If xctl.Checkboxes.Count > 0 Then
            EnableBoxLayoutControls(False)
        Else
            CBResetLayout.Visible = False
        End If
        UcFeedback1.LoadFeedbacks(xctl.Feedback, xform)
        UcBusinessRules1.LoadBusinessRules(xctl.BusinessRules, xform)
        TBXPath.Text = xctl.XPath

        ' Assigning these boxes fires the TextChanged handlers, which normalise the number and
        ' clear the other box. A zero count leaves its box untouched.
        If xctl.Cols > 0 Then
            TBCols.Text = xctl.Cols
        End If
        If xctl.Rows > 0 Then
            TBRows.Text = xctl.Rows
        End If
        CBDownThenAcross.Checked = xctl.DownThenAcross

        cbLockMoveThisField.Checked = xctl.FormLock_LockMove
        cbLockResizeThisField.Checked = xctl.FormLock_LockResize
        cbLockEditThisField.Checked = xctl.FormLock_LockEdit
        cbLockDeleteThisField.Checked = xctl.FormLock_LockDelete

        'Load the web info
        TBWebDescription.Text = xctl.WebDescription
        CBWebDescriptionDisplay.SelectedIndex = xctl.WebDescriptionDisplay
        CBWebCaptionDisplay.SelectedIndex = xctl.WebCaptionDisplay
        cbInitialWebState.SelectedIndex = xctl.WebInitialState
        If xctl.WebCollapseOnEntry Then
            CBWebCollapseOnEntry.SelectedIndex = 0
        Else
            CBWebCollapseOnEntry.SelectedIndex = 1
        End If

        rowNumber.Value = xctl.Row
        rowHeight.Value = xctl.RowHeight
        columnNumber.Value = xctl.Column
        columnWidth.Value = xctl.ColumnWidth

        AdjustForSystemVersion(xform)
        ' The Basic license level removes the mobile/web layout tab.
        Select Case FeatureLevel
            Case TalroVel.MiForms.LicenseLevel.Basic
                'Remove the Mobile tab.
                TabControl1.TabPages.Remove(TPWebLayout)
        End Select
    End Sub

    Private Sub EnableGaps(ByVal bEnabled As Boolean)
        tbColumnsGap.Enabled = bEnabled
        tbRowsGap.Enabled = bEnabled
    End Sub

    ''' <summary>
    ''' The gap boxes become editable only when the layout controls are enabled and auto gap is off.
    ''' </summary>
    Private Sub EnableBoxLayoutControls(ByVal bEnabled As Boolean)
        LBRows.Enabled = bEnabled
        TBRows.Enabled = bEnabled
        LBCols.Enabled = bEnabled
        TBCols.Enabled = bEnabled
        CBDownThenAcross.Enabled = bEnabled
        cbAutoGap.Enabled = bEnabled
        lblGaps.Enabled = bEnabled

        If bEnabled Then
            EnableGaps(Not cbAutoGap.Checked)
        Else
            EnableGaps(False)
        End If
    End Sub

    ''' <summary>
    ''' Shifts the selected rows, or the current row if none is selected, one place down by copying
    ''' item arrays from the bottom up. The row just below the block is saved first and then written
    ''' into the block's old top slot. Example: rows A B C D with B and C selected give A D B C,
    ''' with rows 2 and 3 selected and row 3 current. The last row is never a source, since the loop
    ''' starts one above it.
    ''' </summary>
    Private Sub DGDown(ByRef xdg As DataGrid, ByRef xdt As DataTable)

        'Move the selected rows down
        Dim aryTemp As Array = Nothing
        xdg.SuspendLayout()
        Dim bPassedTop As Boolean = False
        Dim nOrigSelectedPos, nFirstDestPos, i As Integer
        ' Walking upward lets each copy overwrite a row whose contents have already moved or been
        ' saved in aryTemp.
        For i = xdt.Rows.Count - 2 To 0 Step -1
            If Not xdg.IsSelected(i) Then
                If xdg.CurrentCell.RowNumber <> i Then
                    Continue For
                End If
            End If
            If Not bPassedTop Then
                aryTemp = xdt.Rows(i + 1).ItemArray
                nOrigSelectedPos = i
                bPassedTop = True
            End If
            xdt.Rows(i + 1).ItemArray = xdt.Rows(i).ItemArray
            xdg.Select(i + 1)
            nFirstDestPos = i
        Next
        If Not (aryTemp Is Nothing) Then
            xdt.Rows(nFirstDestPos).ItemArray = CType(aryTemp, Object())
            xdg.UnSelect(nFirstDestPos)
            xdg.CurrentRowIndex = nOrigSelectedPos + 1
        End If
        xdg.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Mirror of DGDown that moves rows up. The row above the block is saved and then placed in the
    ''' block's old bottom slot. Example: A B C D with B and C selected give B C A D, with rows 0
    ''' and 1 selected and row 0 current.
    ''' </summary>
    Private Sub DGUp(ByRef xdg As DataGrid, ByRef xdt As DataTable)

        'Move the selected rows up
        Dim aryTemp As Array = Nothing
        Dim nFirstDestPos, i, nOrigSelectedPos As Integer
        xdg.SuspendLayout()
        Dim bPassedTop As Boolean = False
        For i = 1 To xdt.Rows.Count - 1
            If Not xdg.IsSelected(i) Then
                If xdg.CurrentCell.RowNumber <> i Then
                    Continue For
                End If
            End If
            If Not bPassedTop Then
                aryTemp = xdt.Rows(i - 1).ItemArray
                nOrigSelectedPos = i
                bPassedTop = True
            End If
            xdt.Rows(i - 1).ItemArray = xdt.Rows(i).ItemArray
            xdg.Select(i - 1)
            nFirstDestPos = i
        Next
        If Not (aryTemp Is Nothing) Then
            xdt.Rows(nFirstDestPos).ItemArray = CType(aryTemp, Object())
            xdg.UnSelect(nFirstDestPos)
            xdg.CurrentRowIndex = nOrigSelectedPos - 1
        End If
        xdg.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Finds the first and last selected rows, falling back to the current cell's row when nothing
    ''' is selected. It then selects every row between them, so the move routines always act on one
    ''' contiguous block. Up is enabled when the block does not start at row 0, and Down when it
    ''' does not end at the last row. Example: with rows 1 and 3 selected out of 5, row 2 gets
    ''' selected and both buttons are enabled.
    ''' </summary>
    Private Sub UpdateDGUpDownBtns(ByRef xdg As DataGrid, _
                                   ByRef xdt As DataTable, _
                                   ByRef xbup As Button, _
                                   ByRef xbdown As Button)

        Dim bAnySel As Boolean
        Dim i, nFirstSel, nLastSel As Integer

        ' A sentinel larger than any row index, so the first selected row always replaces it.
        nFirstSel = 100000
        nLastSel = -1
        bAnySel = False
        For i = 0 To xdt.Rows.Count - 1
            If xdg.IsSelected(i) Then
                If i < nFirstSel Then
                    nFirstSel = i
                End If
                If i > nLastSel Then
                    nLastSel = i
                End If
                bAnySel = True
            End If
        Next
        If Not bAnySel Then
            For i = 0 To xdt.Rows.Count - 1
                If xdg.CurrentCell.RowNumber = i Then
                    If i < nFirstSel Then
                        nFirstSel = i
                    End If
                    If i > nLastSel Then
                        nLastSel = i
                    End If
                End If
            Next
        End If
        If nLastSel > nFirstSel Then
            For i = nFirstSel To nLastSel
                xdg.Select(i)
            Next
        End If
        If nLastSel < 0 Then
            xbup.Enabled = False
            xbdown.Enabled = False
        Else
            If nFirstSel > 0 Then
                xbup.Enabled = True
            Else
                xbup.Enabled = False
            End If
            If nLastSel < xdt.Rows.Count - 1 Then
                xbdown.Enabled = True
            Else
                xbdown.Enabled = False
            End If
        End If
    End Sub

    Private Sub BtnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUp.Click
        DGUp(DGCheckboxes, m_dtCheckboxes)
        UpdateDGUpDownBtns(DGCheckboxes, m_dtCheckboxes, BtnUp, BtnDown)
    End Sub

    Private Sub BtnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDown.Click
        DGDown(DGCheckboxes, m_dtCheckboxes)
        UpdateDGUpDownBtns(DGCheckboxes, m_dtCheckboxes, BtnUp, BtnDown)
    End Sub

    Private Sub DGCheckboxes_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGCheckboxes.KeyUp
        UpdateDGUpDownBtns(DGCheckboxes, m_dtCheckboxes, BtnUp, BtnDown)
    End Sub

    Private Sub DGCheckboxes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGCheckboxes.Click
        UpdateDGUpDownBtns(DGCheckboxes, m_dtCheckboxes, BtnUp, BtnDown)
    End Sub

    Private Sub DGCheckboxes_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGCheckboxes.CurrentCellChanged
        UpdateDGUpDownBtns(DGCheckboxes, m_dtCheckboxes, BtnUp, BtnDown)
    End Sub

    ''' <summary>
    ''' Runs when the form is shown, so the FormView must already be set or reading the unit name
    ''' fails. A style is chosen by default so that ValidateForm's style check can pass without user
    ''' input.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        'Setup units
        units1.Text = m_formview.GetRulerUnitsName()
        units2.Text = m_formview.GetRulerUnitsName()
        units3.Text = m_formview.GetRulerUnitsName()
        units4.Text = m_formview.GetRulerUnitsName()

        'Set the drop-down to the first item if nothing else is selected.
        If CBStyle.SelectedIndex = -1 Then
            CBStyle.SelectedIndex = 0
        End If

        ' Needed to add this here to get the feild name mask to load
        MEFieldName.SetMask(FieldNameMask)
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Returns the preset names in file order. If the preset file is missing, it is created with
    ''' the default types, which SetGeometry relies on because it opens the file without checking. A
    ''' line counts only when it has a tab after at least one character, and its name is the text
    ''' before that tab.
    ''' </summary>
    Public Shared Function GetCheckboxGroupGeometryNames() As ArrayList
        Dim ary As New ArrayList
        Dim strFilename As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path")
        System.IO.Directory.CreateDirectory(strFilename)
        strFilename = strFilename & rm.GetString("CheckboxType_FileName")
        If Not System.IO.File.Exists(strFilename) Then
            Dim sw As System.IO.StreamWriter = System.IO.File.CreateText(strFilename)
            sw.WriteLine(rm.GetString("Checkbox_DefaultTypes"))
            sw.Close()
        End If
        Dim sr As System.IO.StreamReader = System.IO.File.OpenText(strFilename)
        Dim strLine, strChoice As String
        Dim nTab As Integer
        strLine = sr.ReadLine
        Do Until strLine Is Nothing
            nTab = strLine.IndexOf(Chr(9))
            If nTab > 0 Then
                strChoice = strLine.Substring(0, nTab)
                ary.Add(strChoice)
            End If
            strLine = sr.ReadLine
        Loop
        sr.Close()
        Return ary
    End Function

    ''' <summary>
    ''' Menu items are added in the same order as the name list, so an item's index is its preset
    ''' position for SetGeometry. The separator and Manage Types come after them with their own
    ''' handlers.
    ''' </summary>
    Private Sub TypeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeButton.Click
        Dim nCounter As Integer
        TypeContextMenu.MenuItems.Clear()
        Dim ary As ArrayList = GetCheckboxGroupGeometryNames()
        Dim strChoice As String
        Dim pt As Point

        For nCounter = 0 To ary.Count - 1
            strChoice = ary(nCounter)
            TypeContextMenu.MenuItems.Add(strChoice, New System.EventHandler(AddressOf Me.TypeContextMenu_ChoiceMade))
        Next
        TypeContextMenu.MenuItems.Add("-")
        TypeContextMenu.MenuItems.Add("Manage Types", New EventHandler(AddressOf TypeContextMenu_ManageTypes))
        pt = New Point(9 + TPLayout.Left + TypeButton.Left + TypeButton.Width, 8 + TPLayout.Top + TypeButton.Top)
        TypeContextMenu.Show(Me, pt)
    End Sub

    Private Sub TypeContextMenu_ManageTypes(ByVal source As Object, ByVal e As EventArgs)
        'Display the custom dialog so user can add new Types or delete them
        Dim dlg As New CheckboxManageTypesDialog

        dlg.ShowDialog()

    End Sub

    ''' <summary>
    ''' Reads the n-th named line, counted as in GetCheckboxGroupGeometryNames, and splits it as
    ''' name, X, Y and inset separated by tabs. Each number is in twips and is shown converted to
    ''' ruler units. Example: a line "A", 200, 300, 40 sets X, Y and inset from 200, 300 and 40
    ''' twips.
    ''' </summary>
    Private Sub SetGeometry(ByVal n As Integer)
        Dim nCount As Integer = 0
        Dim bFoundType As Boolean = False
        Dim strTemp As String = ""
        Dim strFilename As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CheckboxType_FileName")
        Dim sr As System.IO.StreamReader = System.IO.File.OpenText(strFilename)

        'Open the file and read the selected line of values
        Do Until bFoundType
            ' n is a 0-based index among lines with a name before the first tab. Past the end,
            ' strTemp is Nothing and the size fields are left as they are.
            strTemp = sr.ReadLine
            If strTemp Is Nothing Then
                bFoundType = True
            ElseIf strTemp.IndexOf(Chr(9)) <= 0 Then
                ' Unnamed lines are not listed, so they are not counted.
            ElseIf nCount = n Then
                bFoundType = True
            Else
                nCount = nCount + 1
            End If
        Loop
        sr.Close()

        'Process the line and assign the values
        If Not strTemp Is Nothing Then
            Dim nTab1, nTab2 As Integer
            Dim sVal As String

            nTab1 = strTemp.IndexOf(Chr(9))
            nTab2 = strTemp.IndexOf(Chr(9), nTab1 + 1)
            sVal = strTemp.Substring(nTab1 + 1, nTab2 - nTab1 - 1)
            TBSizeX.Text = m_formview.ConvertFromTwips(CType(sVal, Double)).ToString("0.000")
            nTab1 = nTab2
            nTab2 = strTemp.IndexOf(Chr(9), nTab1 + 1)
            sVal = strTemp.Substring(nTab1 + 1, nTab2 - nTab1 - 1)
            TBSizeY.Text = m_formview.ConvertFromTwips(CType(sVal, Double)).ToString("0.000")
            sVal = strTemp.Substring(nTab2 + 1, strTemp.Length - nTab2 - 1)
            TBInset.Text = m_formview.ConvertFromTwips(CType(sVal, Double)).ToString("0.000")
        End If
    End Sub

    ''' <summary>
    ''' The menu item's index equals the preset position because TypeButton_Click adds the names
    ''' before anything else.
    ''' </summary>
    Private Sub TypeContextMenu_ChoiceMade(ByVal source As Object, ByVal e As System.EventArgs)
        Dim mnuItem As MenuItem = CType(source, MenuItem)
        SetGeometry(mnuItem.Index)
    End Sub

    ''' <summary>
    ''' Appends a preset line in the same tab-separated twips format that SetGeometry reads, so the
    ''' new type appears last in the menu next time. Sizes and inset must all be filled in first.
    ''' </summary>
    Private Sub AddCustomTypeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddCustomTypeButton.Click
        If TBSizeX.Text = "" Or TBSizeY.Text = "" Or _
                TBInset.Text = "" Then
            Globals.MFDMsgBox(rm.GetString("ValErr_ChechboxAddTypeValidation"), MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        Dim dlg As New CheckboxAddTypeDialog
        If dlg.ShowDialog = DialogResult.OK Then
            Dim strTemp As String
            Dim strFilename As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & rm.GetBrandedString("File_Path") & rm.GetString("CheckboxType_FileName")
            Dim strType As String = ""
            dlg.SaveFormValues(strType)
            strTemp = strType & Chr(9) & m_formview.ConvertToTwips(CType(TBSizeX.Text, Double)) & Chr(9) & _
                      m_formview.ConvertToTwips(CType(TBSizeY.Text, Double)) & Chr(9) & _
                      m_formview.ConvertToTwips(CType(TBInset.Text, Double))
            Dim sw As System.IO.StreamWriter = System.IO.File.AppendText(strFilename)
            sw.WriteLine(strTemp)
            sw.Close()
        End If
    End Sub

    ''' <summary>
    ''' Committing right after a delete removes the row from the table, so index-based loops never
    ''' meet a deleted row.
    ''' </summary>
    Private Sub m_dtCheckboxes_RowDeleted(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles m_dtCheckboxes.RowDeleted
        m_dtCheckboxes.AcceptChanges()
    End Sub

    Private Sub DGCheckboxes_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DGCheckboxes.MouseDown
        Dim hti As DataGrid.HitTestInfo = DGCheckboxes.HitTest(e.X, e.Y)
        If hti.Type = DataGrid.HitTestType.RowHeader Then
        End If
    End Sub

    Private Sub BtnCaptionEqual_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCaptionEqual.Click
        TBCaption.Text = MEFieldName.Text
    End Sub

    ''' <summary>
    ''' A changed name is replaced by the FormView's unique version of it. Keeping the original name
    ''' is always allowed, since that name is already taken by this very control.
    ''' </summary>
    Private Sub MEFieldName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MEFieldName.Validating
        Dim strName As String
        If MEFieldName.Text = m_strOrigName Then Exit Sub
        strName = m_formview.FindUniqueName(MEFieldName.Text)
        If strName <> MEFieldName.Text Then
            MEFieldName.Text = m_formview.FindUniqueName(MEFieldName.Text)
        End If
    End Sub

    ''' <summary>
    ''' A new row typed with only a value gets that value as its caption. Setting the caption fires
    ''' this handler again, but the caption is then no longer null, so it stops.
    ''' </summary>
    Private Sub m_dtCheckboxes_RowChanged(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles m_dtCheckboxes.RowChanged
        If e.Row.RowState = DataRowState.Added Then
            If e.Row.IsNull(1) AndAlso Not e.Row.IsNull(0) Then
                e.Row(1) = e.Row(0)
            End If
        End If
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedIndex = 0 Then
            MEFieldName.TextBox.SelectAll()
            MEFieldName.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the columns box a whole number of at least 1 and clears the rows box, so only one of
    ''' the two counts is set. Because the text is rewritten, the box cannot be left empty by
    ''' typing. Examples: "0" or "x" becomes "1", "07" becomes "7", and "2.5" becomes "2" through
    ''' VB's rounding.
    ''' </summary>
    Private Sub TBCols_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBCols.TextChanged
        If m_bIgnoreRowColChange Then
            m_bIgnoreRowColChange = False
            Exit Sub
        End If
        If Not IsNumeric(TBCols.Text) Then
            TBCols.Text = CStr(1)
        ElseIf CType(TBCols.Text, Integer) < 1 Then
            TBCols.Text = CStr(1)
        Else
            TBCols.Text = CType(TBCols.Text, Integer).ToString()
        End If
        If TBRows.Text <> "" Then
            m_bIgnoreRowColChange = True
            TBRows.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Mirror of TBCols_TextChanged for the rows box; it uses the same flag to clear the columns
    ''' box without normalising it back to 1.
    ''' </summary>
    Private Sub TBRows_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBRows.TextChanged
        If m_bIgnoreRowColChange Then
            m_bIgnoreRowColChange = False
            Exit Sub
        End If
        If Not IsNumeric(TBRows.Text) Then
            TBRows.Text = CStr(1)
        ElseIf CType(TBRows.Text, Integer) < 1 Then
            TBRows.Text = CStr(1)
        Else
            TBRows.Text = CType(TBRows.Text, Integer).ToString()
        End If
        If TBCols.Text <> "" Then
            m_bIgnoreRowColChange = True
            TBCols.Text = ""
        End If
    End Sub

    Private Sub CBResetLayout_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBResetLayout.CheckedChanged
        EnableBoxLayoutControls(CBResetLayout.Checked)
    End Sub

    Private Sub MFCheckboxGroupProp_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Help.ShowHelp(Me, Globals.GetHelpFile, HelpNavigator.Topic, "ft_checkbox.htm")
    End Sub

    ''' <summary>
    ''' The manual gap boxes are editable only while auto gap is off and its own checkbox is
    ''' enabled.
    ''' </summary>
    Private Sub cbAutoGap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAutoGap.CheckedChanged
        If cbAutoGap.Enabled Then
            EnableGaps(Not cbAutoGap.Checked)
        Else
            EnableGaps(False)
        End If
    End Sub

    ''' <summary>
    ''' The typed password is compared with the form lock's password. A match enables the move, edit
    ''' and delete lock options and the OK button. The box is cleared whether or not the password
    ''' matched.
    ''' </summary>
    Private Sub btnConfirmPassword_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnConfirmPassword.Click
        'Don't enable OK until the password is correct
        'Also do not enable move/edit/delete checkboxes until the password is correct
        If tbPassword.Text = _xform.FormLock.Password Then
            cbLockMoveThisField.Enabled = True
            cbLockEditThisField.Enabled = True
            cbLockDeleteThisField.Enabled = True
            BtnOK.Enabled = True
        End If
        tbPassword.Text = String.Empty

    End Sub

    ''' <summary>
    ''' Runs on every toggle, so switching single choice off also clears every default.
    ''' </summary>
    Private Sub CBMutex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBMutex.CheckedChanged
        'This event is to clear all the checkboxes default values when the checkboxgroup becomes single choice
        Dim row As System.Data.DataRow

        For Each row In m_dtCheckboxes.Rows
            row.Item(3) = False
        Next
    End Sub

    Private Sub columnNumber_ValueChanged(sender As Object, e As System.EventArgs) Handles columnNumber.ValueChanged
        ' A width cannot reach past the last column. Example: with Maximum 12 and column 4, the
        ' width may be at most 9.
        columnWidth.Maximum = columnNumber.Maximum - columnNumber.Value + 1
    End Sub

End Class
