' Manages the datapath editor in this control: it copies a form's datapaths into a working list,
' fills the field, type and extension combo boxes from the form's pages and controls, and hands
' the edited list back. Callers load through LoadDatapaths and read back through SaveDatapaths.
' Selection changes, add, delete and move up/down all commit the open datapath through
' SaveDatapath first, so a refused save blocks the navigation. m_aryDatapaths and the LBDatapaths
' items are kept in the same order, index for index. Setting m_bIgnoreDPChange swallows exactly
' one SelectedIndexChanged event, the one raised by a selection change made in code.
#Region " Imports "

Imports System.Collections
Imports System.Windows.Forms
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports TalroVel.MiForms
Imports TalroVel.MiForms.Designer.Utilities

#End Region

Partial Public Class UCDatapath
    Inherits System.Windows.Forms.UserControl

#Region " Controls "

#End Region

#Region " Local Variables "


#End Region

#Region " Load - Save "

    ''' <summary>
    ''' Builds two name lists from every control on every page. xList feeds the five data map field
    ''' columns: it skips hotspots, and it expands a non-mutex checkbox group into its individual
    ''' checkbox names. xListAll feeds the image tab and holds each control's own name, including
    ''' hotspots and group names. m_xListTabOrder records the same entries as xList, in page and
    ''' control order, and is never sorted.
    ''' </summary>
    Private Sub LoadCombo(ByRef xform As MFForm)

        Dim x As Integer = 0
        Dim z As Integer = 0
        Dim zc As Integer = 0
        Dim xList As New ArrayList
        Dim xListAll As New ArrayList

        CBIMPage.Items.Clear()
        m_xListTabOrder.Clear()

        For x = 0 To xform.Pages.Count - 1
            ' Page entries are 1-based, so a form with 3 pages shows 1, 2 and 3.
            CBIMPage.Items.Add(x + 1)
            Dim page As MFFormPage = DirectCast(xform.Pages(x), MFFormPage)
            For z = 0 To page.ControlList.Count - 1
                Dim control As MFFormControl
                control = DirectCast(page.ControlList(z), MFFormControl)

                ' A mutex group maps to one field under the group's name; a non-mutex group maps
                ' to one field per checkbox and never to the group name.
                If control.ShapeType = MFForm.ShapeType.CheckboxGroup Then
                    Dim cbg As MFCheckboxGroup = DirectCast(control, MFCheckboxGroup)
                    If cbg.Mutex Then
                        xList.Add(control.Name)
                        m_xListTabOrder.Add(control.Name)
                    Else
                        'No mutex, add all checkboxes in the group
                        For zc = 0 To cbg.Checkboxes.Count - 1
                            Dim cb As MFCheckbox = DirectCast(cbg.Checkboxes(zc), MFCheckbox)
                            xList.Add(cb.Name)
                            m_xListTabOrder.Add(cb.Name)
                        Next
                    End If
                ElseIf m_bPicklistMode And control.ShapeType = MFForm.ShapeType.Picklist Then
                    'We are loading for the picklist editor.  If it's the main add the name the user's changed it to.
                    If control.Name = m_strPicklistOrigName Then
                        xList.Add(m_strPicklistName)
                        m_xListTabOrder.Add(m_strPicklistName)
                    Else
                        xList.Add(control.Name)
                        m_xListTabOrder.Add(control.Name)
                    End If
                ElseIf control.ShapeType <> MFForm.ShapeType.Hotspot Then
                    xList.Add(control.Name)
                    m_xListTabOrder.Add(control.Name)
                End If

                ' Reached for every control, whichever branch above ran, so the image list also
                ' contains hotspots.
                xListAll.Add(control.Name)
            Next
        Next

        ' Sorting happens before the MF: constants are appended, so the constants always follow
        ' the sorted control names in this fixed order.
        xList.Sort()
        xListAll.Sort()

        'Add the datamap constants
        If Not m_bPicklistMode Then

            xList.Add("MF:id_session")
            xList.Add("MF:start_time")
            xList.Add("MF:end_time")
            xList.Add("MF:transmit_time")
            xList.Add("MF:digitizer_id")
            xList.Add("MF:submitting_user")
            xList.Add("MF:submitted_time")
            xList.Add("MF:modifying_user")
            xList.Add("MF:modified_time")
            xList.Add("MF:approving_user")
            xList.Add("MF:approved_time")
            xList.Add("MF:constant")
        End If
        ' All five field columns are cleared and refilled with the same xList items, so their
        ' choices stay identical.
        DGCSMiField1.ColumnComboBox.Items.Clear()
        DGCSMiField1p.ColumnComboBox.Items.Clear()
        DGCSMiField2.ColumnComboBox.Items.Clear()
        DGCSMiField2p.ColumnComboBox.Items.Clear()
        DGCSMiField3.ColumnComboBox.Items.Clear()

        DGCSMiField1.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        DGCSMiField1p.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        DGCSMiField2.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        DGCSMiField2p.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        DGCSMiField3.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList

        CBIMMiField.Items.Clear()
        CBIMMiField.DropDownStyle = ComboBoxStyle.DropDownList

        For z = 0 To xList.Count - 1
            DGCSMiField1.ColumnComboBox.Items.Add(xList(z))
            DGCSMiField1p.ColumnComboBox.Items.Add(xList(z))
            DGCSMiField2.ColumnComboBox.Items.Add(xList(z))
            DGCSMiField2p.ColumnComboBox.Items.Add(xList(z))
            DGCSMiField3.ColumnComboBox.Items.Add(xList(z))
        Next

        'Image tab gets ALL controls
        For z = 0 To xListAll.Count - 1
            CBIMMiField.Items.Add(xListAll(z))
        Next

        ' Each row is made 3 pixels taller than the combo so the editor fits inside the row; a
        ' combo 21 high gives rows of 24. The p grids reuse the height of the matching unsuffixed
        ' field column.
        DGTSDatamap1.PreferredRowHeight = DGCSMiField1.ColumnComboBox.Height + 3
        DGTSDatamap1p.PreferredRowHeight = DGCSMiField1.ColumnComboBox.Height + 3
        DGTSDatamap2.PreferredRowHeight = DGCSMiField2.ColumnComboBox.Height + 3
        DGTSDatamap2p.PreferredRowHeight = DGCSMiField2.ColumnComboBox.Height + 3
        DGTSDatamap3.PreferredRowHeight = DGCSMiField3.ColumnComboBox.Height + 3

        'Load the stuff for the data map 3 tab
        DGCSType3.ColumnComboBox.Items.Clear()
        ' The localized type names are added in the order Memo, Integer, Bit, Text, so a combo
        ' position means the same type in every language.
        DGCSType3.ColumnComboBox.Items.Add(rm.GetString("DMType_Memo"))
        DGCSType3.ColumnComboBox.Items.Add(rm.GetString("DMType_Integer"))
        DGCSType3.ColumnComboBox.Items.Add(rm.GetString("DMType_Bit"))
        DGCSType3.ColumnComboBox.Items.Add(rm.GetString("DMType_Text"))

        DGCSType3.ColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList

        'Load extensions
        Dim xed As MFExtensionData
        ' BeginUpdate and EndUpdate hold off repainting while the extension names are refilled.
        CBDPExtension.BeginUpdate()
        CBDPExtension.Items.Clear()
        For z = 0 To xform.ExtensionData.Count - 1
            xed = DirectCast(xform.ExtensionData(z), MFExtensionData)
            CBDPExtension.Items.Add(xed.Name)
        Next
        CBDPExtension.EndUpdate()

    End Sub

    ''' <summary>
    ''' Builds a two-way map between CBDPType positions and type resource keys. _xIndicesToTypes
    ''' maps position to key, and _xTypesToIndices maps key back to position. CBDPType gets the
    ''' localized text in position order, so its SelectedIndex can be read through the first map.
    ''' Picklist mode offers 3 types. Version 4.x offers 13 types, including Extension. Any other
    ''' version offers 13 types with PDF in place of Extension, so the same position can mean
    ''' different types per version.
    ''' </summary>
    Public Sub SetUpForVersion(xform As MFForm)
        CBDPType.BeginUpdate()
        CBDPType.Items.Clear()
        ' Both maps are emptied first, so a repeat call starts from empty maps instead of adding
        ' keys a second time.
        _xIndicesToTypes.Clear()
        _xTypesToIndices.Clear()
        Dim i As Integer

        If m_bPicklistMode Then
            _xIndicesToTypes.Add(0, "DPType_Static")
            _xIndicesToTypes.Add(1, "DPType_CSV")
            _xIndicesToTypes.Add(2, "DPType_ODBC")
            For i = 0 To 2
                _xTypesToIndices.Add(_xIndicesToTypes(i), i)
                CBDPType.Items.Add(rm.GetString(CType(_xIndicesToTypes(i), String)))
            Next
        Else
            If xform.SystemVersion = MFForm.SystemVersions.Version4_x Then
                _xIndicesToTypes.Add(0, "DPType_CSV")
                _xIndicesToTypes.Add(1, "DPType_XML")
                _xIndicesToTypes.Add(2, "DPType_MSJet")
                _xIndicesToTypes.Add(3, "DPType_ODBC")
                _xIndicesToTypes.Add(4, "DPType_Image")
                _xIndicesToTypes.Add(5, "DPType_InkML")
                _xIndicesToTypes.Add(6, "DPType_SendToServer")
                _xIndicesToTypes.Add(7, "DPType_SessionExport")
                _xIndicesToTypes.Add(8, "DPType_Extension")
                _xIndicesToTypes.Add(9, "DPType_Outlook_Task")
                _xIndicesToTypes.Add(10, "DPType_Outlook_Mail")
                _xIndicesToTypes.Add(11, "DPType_Outlook_Contact")
                _xIndicesToTypes.Add(12, "DPType_Outlook_Appointment")
                For i = 0 To 12
                    _xTypesToIndices.Add(_xIndicesToTypes(i), i)
                    CBDPType.Items.Add(rm.GetString(CType(_xIndicesToTypes(i), String)))
                Next
            Else
                _xIndicesToTypes.Add(0, "DPType_CSV")
                _xIndicesToTypes.Add(1, "DPType_XML")
                _xIndicesToTypes.Add(2, "DPType_MSJet")
                _xIndicesToTypes.Add(3, "DPType_ODBC")
                _xIndicesToTypes.Add(4, "DPType_Image")
                _xIndicesToTypes.Add(5, "DPType_InkML")
                _xIndicesToTypes.Add(6, "DPType_SendToServer")
                _xIndicesToTypes.Add(7, "DPType_SessionExport")
                _xIndicesToTypes.Add(8, "DPType_Outlook_Task")
                _xIndicesToTypes.Add(9, "DPType_Outlook_Mail")
                _xIndicesToTypes.Add(10, "DPType_Outlook_Contact")
                _xIndicesToTypes.Add(11, "DPType_Outlook_Appointment")
                _xIndicesToTypes.Add(12, "DPType_PDF")
                For i = 0 To 12
                    If _xIndicesToTypes.Contains(i) Then
                        _xTypesToIndices.Add(_xIndicesToTypes(i), i)
                        CBDPType.Items.Add(rm.GetString(CType(_xIndicesToTypes(i), String)))
                    End If
                Next
            End If
        End If
        CBDPType.EndUpdate()

    End Sub

    ''' <summary>
    ''' Copies the caller's items into m_aryDatapaths; the caller's ArrayList object itself is not
    ''' kept. The list box is filled before the combos. The business rules button is only ever made
    ''' visible here, for version 4.x forms.
    ''' </summary>
    Public Sub LoadDatapaths(ByRef xlist As ArrayList, ByRef xform As MFForm)

        m_aryDatapaths.Clear()

        Dim z As Integer = 0
        For z = 0 To xlist.Count - 1
            m_aryDatapaths.Add(xlist(z))
        Next

        LoadDatapathList()
        LoadCombo(xform)
        If xform.SystemVersion = MFForm.SystemVersions.Version4_x Then
            BtnBusRules.Visible = True
            BtnBusRules.Enabled = True
        End If
        m_form = xform
    End Sub

    ''' <summary>
    ''' SaveDatapath(-1) first commits the editor contents into the current datapath. The copy back
    ''' into xlist happens whatever SaveDatapath returns.
    ''' </summary>
    Public Sub SaveDatapaths(ByRef xlist As ArrayList)

        SaveDatapath(-1)
        xlist.Clear()

        Dim z As Integer = 0
        For z = 0 To m_aryDatapaths.Count - 1
            xlist.Add(m_aryDatapaths(z))
        Next

    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' The scroll position is captured before anything else, so the list does not jump after the
    ''' datapath is reloaded.
    ''' </summary>
    Private Sub LBDatapaths_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBDatapaths.SelectedIndexChanged


        Globals.LogLine("Selected Index Changed: ignore=" & m_bIgnoreDPChange & ", index=" & LBDatapaths.SelectedIndex)

        Dim ntop As Integer = LBDatapaths.TopIndex

        ' A selection change made in code is consumed here, and the flag is reset so the next user
        ' click is handled normally.
        If m_bIgnoreDPChange Then
            m_bIgnoreDPChange = False
            Exit Sub
        End If

        ' If the open datapath cannot be saved, the previous selection is restored. The flag is
        ' set so the event raised by that restore is ignored and does not try to save again.
        If Not SaveDatapath(LBDatapaths.SelectedIndex) Then
            m_bIgnoreDPChange = True
            LBDatapaths.SelectedIndex = m_nSelectedDP
            Exit Sub
        End If

        UpdateDPControls()
        LoadSelectedDatapath()

        LBDatapaths.TopIndex = ntop

    End Sub

    ''' <summary>
    ''' Sets the editor's visibility and button states from the list selection and the current
    ''' datapath's lock flags. Up is enabled above index 0 and Down below the last item; with 3
    ''' items at index 2, Up is on and Down is off.
    ''' </summary>
    Private Sub UpdateDPControls()

        Globals.LogLine("UpdateDPControls: index=" & LBDatapaths.SelectedIndex)

        If LBDatapaths.SelectedIndex < 0 Then
            TabControl1.Visible = False
            BtnDPUp.Enabled = False
            BtnDPDown.Enabled = False
            BtnDPDelete.Enabled = False
        Else
            TabControl1.Visible = True

            If LBDatapaths.SelectedIndex > 0 Then
                BtnDPUp.Enabled = True
            Else
                BtnDPUp.Enabled = False
            End If

            If LBDatapaths.SelectedIndex < LBDatapaths.Items.Count - 1 Then
                BtnDPDown.Enabled = True
            Else
                BtnDPDown.Enabled = False
            End If

            BtnDPDelete.Enabled = True

            ' if it's a WorkPlace Forms datapath, you cannot delete it then disable
            ' this button
            If Not m_dp Is Nothing Then
                ' The lock only applies when both the datapath's flag and the form's lock are set.
                ' An edit lock disables the whole editor through EnableDatapathControls.
                If m_dp.FormLock_LockDelete And m_form.FormLock.IsLocked Then BtnDPDelete.Enabled = False
                If m_dp.FormLock_LockEdit And m_form.FormLock.IsLocked Then EnableDatapathControls(False)
            End If

            ' WorkplaceForms datapaths can never be deleted, whether or not the form is locked.
            If Not m_dp Is Nothing AndAlso m_dp.Type = MFDatapath.DPType.WorkplaceForms Then BtnDPDelete.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Commits the open datapath first; if that fails, nothing is added.
    ''' </summary>
    Private Sub BtnDPAddNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDPAddNew.Click

        Globals.LogLine("AddNew: index=" & LBDatapaths.SelectedIndex)

        If Not SaveDatapath(-1) Then
            Exit Sub
        End If

        Dim dp As New MFDatapath

        ' The number comes from the count before adding, so with 2 datapaths the new one ends in
        ' 3. After a delete the same number can appear again.
        dp.Name = rm.GetString("New_Datapath") & " " & (m_aryDatapaths.Count + 1).ToString

        m_aryDatapaths.Add(dp)
        LBDatapaths.Items.Add(dp.Name)
        ' Setting SelectedIndex here raises SelectedIndexChanged without the ignore flag, so the
        ' handler saves and loads too. Any exception from that is logged, and the explicit calls
        ' below still run.
        Try
            LBDatapaths.SelectedIndex = LBDatapaths.Items.Count - 1
        Catch ex As Exception
            DumpException(ex)
        End Try
        LoadSelectedDatapath()
        UpdateDPControls()

    End Sub

    ''' <summary>
    ''' Works from m_nSelectedDP, not the list box index, and asks for confirmation before removing
    ''' anything.
    ''' </summary>
    Private Sub BtnDPDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDPDelete.Click

        Globals.LogLine("Delete: index=" & LBDatapaths.SelectedIndex)

        If m_nSelectedDP < 0 Then
            Exit Sub
        End If

        If (Globals.MFDMsgBox(rm.GetString("Datapath_Delete_Confirm"), MsgBoxStyle.YesNo)) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        m_aryDatapaths.RemoveAt(m_nSelectedDP)

        ' The rebuild can change the selection, so its event is swallowed instead of running the
        ' save and load path.
        m_bIgnoreDPChange = True
        LoadDatapathList()

        If LBDatapaths.Items.Count > 0 Then
            m_bIgnoreDPChange = True
            ' The same index stays selected unless the last item was removed. With 4 items,
            ' deleting index 3 leaves 3 items and selects index 2; deleting index 1 selects index
            ' 1, the item that followed it. An emptied list gives -1.
            If m_nSelectedDP = LBDatapaths.Items.Count Then
                LBDatapaths.SelectedIndex = m_nSelectedDP - 1
            Else
                LBDatapaths.SelectedIndex = m_nSelectedDP
            End If
            m_nSelectedDP = LBDatapaths.SelectedIndex

            LoadSelectedDatapath()
        Else
            m_nSelectedDP = -1
        End If

        UpdateDPControls()

    End Sub

    ''' <summary>
    ''' Swaps the selected datapath with the one above it and keeps it selected; at index 2, entries
    ''' 1 and 2 swap and index 1 is selected. The flag skips the handler, so m_nSelectedDP is
    ''' updated by hand, and the editor is not reloaded because it still shows the same datapath
    ''' object.
    ''' </summary>
    Private Sub BtnDPUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDPUp.Click

        If LBDatapaths.SelectedIndex < 1 Then
            Exit Sub
        End If

        If Not SaveDatapath(-1) Then
            Exit Sub
        End If

        Dim nIndex As Integer = LBDatapaths.SelectedIndex

        Dim datapath As MFDatapath = DirectCast(m_aryDatapaths(nIndex), MFDatapath)
        Dim xdpNeighbour As MFDatapath = DirectCast(m_aryDatapaths(nIndex - 1), MFDatapath)
        m_aryDatapaths(nIndex) = xdpNeighbour
        m_aryDatapaths(nIndex - 1) = datapath

        LoadDatapathList()
        m_bIgnoreDPChange = True
        LBDatapaths.SelectedIndex = nIndex - 1
        m_nSelectedDP = LBDatapaths.SelectedIndex

        UpdateDPControls()

    End Sub

    Private Sub BtnDPDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDPDown.Click

        If LBDatapaths.SelectedIndex > LBDatapaths.Items.Count - 1 Then
            Exit Sub
        End If

        If Not SaveDatapath(-1) Then
            Exit Sub
        End If

        Dim nIndex As Integer = LBDatapaths.SelectedIndex

        ' Mirror of the move up: at index 1, entries 1 and 2 swap and index 2 is selected.
        ' UpdateDPControls disables Down on the last item, so the clicked button always has an
        ' item below it.
        Dim datapath As MFDatapath = DirectCast(m_aryDatapaths(nIndex), MFDatapath)
        Dim xdpNeighbour As MFDatapath = DirectCast(m_aryDatapaths(nIndex + 1), MFDatapath)
        m_aryDatapaths(nIndex) = xdpNeighbour
        m_aryDatapaths(nIndex + 1) = datapath

        LoadDatapathList()
        m_bIgnoreDPChange = True
        LBDatapaths.SelectedIndex = nIndex + 1
        m_nSelectedDP = LBDatapaths.SelectedIndex

        UpdateDPControls()

    End Sub

#End Region

End Class
