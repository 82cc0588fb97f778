Imports TalroVel.ElroVel.Storage
Imports TalroVel.ElroVel.FormData
Imports TalroVel.ElroVel.BizRules

''' <summary>
''' Property dialog for a picklist field. A static datapath shows the value grid and forces Keep
''' Alive on and TTL to 0; other datapaths hide the grid and restore the saved Keep Alive and TTL.
''' </summary>
Public Class MFPicklistProp
    Inherits MFFormControlProp

    ''' <summary>
    ''' One string column per datamap of the first datapath; UpdateValueTupleGrid replaces the whole
    ''' table each time it runs.
    ''' </summary>
    Private m_dtValueTuple As New DataTable
    Private m_strPrevName As String 'needed if picklist name is changed to update datapath picklist reference
    Private m_form As MFForm
    ''' <summary>
    ''' Hold the non-static Keep Alive and TTL while a static datapath forces them.
    ''' </summary>
    Private m_bKeepAlive As Boolean = False
    Private m_nTTL As Integer = 0

    Public Sub New()
        MyBase.New()

        'This call is required by the SP Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub MFPicklistProp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.PNLWebKeys.Visible = False
        Me.Text = rm.GetString("FS_Picklist")
        TBPrefill.Visible = False
        LBPrefill.Visible = False
        Me.TBTTL.IntegerOnly = True
        Me.TBTTL.PositiveOnly = True
        Me.m_strHelpTopic = "ft_picklist.htm"
    End Sub
    ''' <summary>
    ''' Starts True so that the first check of a non-static datapath copies m_bKeepAlive and m_nTTL,
    ''' seeded in LoadFormValues, back into the controls.
    ''' </summary>
    Private m_bLastStatic As Boolean = True

    '---------------------------------------------------------
    'Purpose: Doesn't actually validate datapath, but turns
    '         off unnecessary stuff
    'Inputs:  none
    'Returns: static or not
    '---------------------------------------------------------
    Private Function CheckStaticDatapath() As Boolean
        ' With no datapath nothing is changed and m_bLastStatic keeps its value.
        If Me.UcDatapath1.Datapaths.Count < 1 Then
            Return False
        Else
            Dim datapath As MFDatapath
            datapath = CType(Me.UcDatapath1.Datapaths(0), MFDatapath)
            If datapath.Type = MFDatapath.DPType.DPStatic Then
                Me.LBValueTuples.Visible = True
                Me.DGValueTuples.Visible = True
                Me.DGValueTuples.Enabled = True
                Me.PNHider.Visible = False
                Me.CBKeepAlive.Enabled = False
                Me.TBTTL.Enabled = False

                ' Saves only on the switch from non-static, otherwise the forced True and "0" set
                ' below would overwrite the user's own values.
                If m_bLastStatic = False Then
                    'save previous info
                    If TBTTL.Text = "" Then
                        m_nTTL = 0
                    Else
                        m_nTTL = Integer.Parse(TBTTL.Text)
                    End If
                    m_bKeepAlive = CBKeepAlive.Checked
                End If
                m_bLastStatic = True

                'Need to enforce these for a static picklist
                Me.CBKeepAlive.Checked = True
                Me.TBTTL.Text = "0"

                Return True
            Else
                Me.LBValueTuples.Visible = False
                Me.DGValueTuples.Visible = False
                Me.DGValueTuples.Enabled = False
                Me.PNHider.Visible = True
                Me.CBKeepAlive.Enabled = True
                Me.TBTTL.Enabled = True
                ' Restores only on the switch from static; repeated checks while non-static leave
                ' the user's edits alone.
                If m_bLastStatic = True Then
                    'load previous info
                    Me.CBKeepAlive.Checked = m_bKeepAlive
                    Me.TBTTL.Text = CType(m_nTTL, String)
                End If
                m_bLastStatic = False
                Return False
            End If
        End If
    End Function
    '---------------------------------------------------------
    'Purpose: Required by base class - performs checks
    '         to verify if all valid entries for this form.
    'Inputs:  none
    'Returns: True/False
    '---------------------------------------------------------
    Protected Overrides Function ValidateForm() As Boolean
        If Not MyBase.ValidateForm() Then
            Return False
        End If

        If Not Me.UcDatapath1.SaveDatapath(-1) Then
            Return False
        End If

        ' Called for its side effects: with a static datapath it forces Keep Alive on and TTL to
        ' "0", so the empty-TTL check below passes for static lists.
        Dim bStatic As Boolean = CheckStaticDatapath()

        ' Exactly one datapath is allowed; SaveFormValues reads only Datapaths(0).
        If UcDatapath1.Datapaths.Count <> 1 Then
            MFDMsgBox(rm.GetString("ValErr_PicklistDatapathRequired"), MsgBoxStyle.OkOnly)
            Return False
        Else
            'Make sure there is a datamap that maps back upon the picklist name
            Dim sCol As Integer = 0
            Dim datafound As Boolean = False
            Dim x As Integer
            ' With an empty datamap table the self-mapping check is skipped. The match on column 0
            ' is trimmed but case-sensitive.
            If UcDatapath1.m_dtDatamap.Rows.Count > 0 Then
                For x = 0 To UcDatapath1.m_dtDatamap.Rows.Count - 1
                    If UcDatapath1.m_dtDatamap.Rows(x).ItemArray.GetValue(sCol).ToString.Trim.Equals(UcDatapath1.PicklistName.Trim) Then
                        datafound = True
                        Exit For
                    End If
                Next
                If datafound = False Then
                    MFDMsgBox(rm.GetString("ValErr_Picklist_SelfMapping_Required"), MsgBoxStyle.OkOnly)
                    Return False
                End If
            End If

            If TBTTL.Text = "" Then
                MFDMsgBox(rm.GetString("ValErr_PicklistTTLRequired"), MsgBoxStyle.OkOnly)
                Return False
            End If
        End If

        Return True
    End Function
    '-------------------------------------------------------
    'Purpose:  required method - loads the properties of the
    '          object into the forms
    'Inputs:   xctl, xform
    'Returns:  none
    '-------------------------------------------------------
    Public Overrides Sub LoadFormValues(ByRef xctl As MFFormControl, ByRef xform As MFForm, ByRef xformview As FormView)
        MyBase.LoadFormValues(xctl, xform, xformview)

        Dim ctl As MFPicklist
        ctl = CType(xctl, MFPicklist)
        m_bKeepAlive = ctl.KeepAlive
        m_nTTL = ctl.TTL
        m_form = xform

        m_strPrevName = ctl.Name 'need this for renaming cases

        Me.UcDatapath1.PicklistMode = True
        Me.UcDatapath1.SetUpForVersion(xform)
        Me.UcDatapath1.PicklistName = m_strPrevName
        Me.UcDatapath1.PicklistOrigName = m_strPrevName
        Me.UcDatapath1.LoadDatapaths(xctl.Datapaths, xform)
        Me.UcDatapath1.AllowBusRules(False)

        'Load keep alive and ttl
        With ctl
            Me.CBKeepAlive.Checked = .KeepAlive
            Me.TBTTL.Text = CStr(.TTL)
        End With

        Dim index As Integer
        Dim jndex As Integer
        'Make sure that the dt contains the datamaps
        UpdateValueTupleGrid()

        'Now populate the datatable with the values
        Me.m_dtValueTuple.BeginLoadData()
        Me.m_dtValueTuple.Clear()
        Dim orow() As String
        Dim valtuple As MFPicklistValueTuple
        Dim valtupleitem As MFPicklistValueTupleItem
        For index = 0 To ctl.ValueTuples.Count - 1
            valtuple = CType(ctl.ValueTuples.Item(index), MFPicklistValueTuple)
            ' One cell per stored item; a tuple with fewer items than columns leaves the rest
            ' null, and one with more than the table has columns makes LoadDataRow throw.
            ReDim orow(valtuple.Tuples.Count - 1)
            For jndex = 0 To valtuple.Tuples.Count - 1
                valtupleitem = CType(valtuple.Tuples.Item(jndex), MFPicklistValueTupleItem)
                orow(jndex) = valtupleitem.Value
            Next
            ' The table has no primary key, so every call adds a new row, and accepting changes
            ' leaves the rows Unchanged.
            Me.m_dtValueTuple.LoadDataRow(orow, True)
        Next
        Me.m_dtValueTuple.EndLoadData()

        'Load the appropriate information
        'Also fill in info for text box (for static case only)
        LoadCombo(xform.DPrefs)

        'Need a way to select the typeface - want to avoid doing a search
        'So will do a straight iteration over the fonts
        'until I find the correct one.
        For index = 0 To Me.CBTypeface.Items.Count - 1
            ' If the stored typeface isn't installed nothing gets selected, and saving then stores
            ' an empty typeface name.
            If Me.CBTypeface.Items.Item(index) = ctl.Typeface Then
                Me.CBTypeface.SelectedIndex = index
                Exit For
            End If
        Next
        Me.CBTypeSize.Text = CStr(ctl.TypeSize)

        Dim color As System.Drawing.Color
        color = New System.Drawing.Color
        ' Keeps the alpha byte, so the value round-trips with ToArgb on save, e.g. opaque red is
        ' stored as -65536.
        color = System.Drawing.Color.FromArgb(ctl.TypeColor)
        Me.LBTypeColor.BackColor = color

        Me.cbBold.Checked = ctl.Bold
        Me.cbItalics.Checked = ctl.Italics
        Me.cbUnderline.Checked = ctl.Underline
        Me.cbStrikeOut.Checked = ctl.StrikeOut
    End Sub
    '-------------------------------------------------------
    'Purpose:  required method - saves the forms info to the obj
    'Inputs:   xctl
    'Returns:  none
    '-------------------------------------------------------
    Public Overrides Sub SaveFormValues(ByRef xctl As MFFormControl)
        MyBase.SaveFormValues(xctl)

        Dim i, j As Integer
        Dim ctl As MFPicklist
        ctl = CType(xctl, MFPicklist)

        'Make sure all datapaths are saved
        Me.UcDatapath1.SaveDatapaths(ctl.Datapaths)

        'Save control props
        ctl.KeepAlive = Me.CBKeepAlive.Checked
        ' CInt throws on empty text; ValidateForm rejects an empty TTL.
        ctl.TTL = CInt(Me.TBTTL.Text)

        'Now Get all value tuples
        ctl.ValueTuples.Clear()
        Dim datapath As MFDatapath = CType(ctl.Datapaths(0), MFDatapath)
        ' Value tuples and font settings are written only for a static datapath; otherwise
        ' ValueTuples stays empty and the font properties keep their earlier values.
        If datapath.Type = MFDatapath.DPType.DPStatic Then
            datapath.DatabaseName = ""
            'Make sure to initialize so that everything gets cleaned out
            Dim row As DataRow
            Dim strname As String
            For i = 0 To Me.m_dtValueTuple.Rows.Count - 1
                Dim vtuple As New MFPicklistValueTuple()
                row = Me.m_dtValueTuple.Rows(i)
                'Make sure row isn't deleted
                If row.RowState <> DataRowState.Deleted Then
                    ' Column j holds datamap j's value because UpdateValueTupleGrid adds one
                    ' column per datamap in the same order.
                    For j = 0 To datapath.Datamaps.Count - 1
                        strname = Me.m_dtValueTuple.Columns.Item(j).ColumnName

                        ' Null cells are stored as empty strings, so every tuple has one item per
                        ' datamap.
                        If row.IsNull(strname) Then
                            Dim valtupleitem As New MFPicklistValueTupleItem()
                            valtupleitem.Value = ""
                            vtuple.Tuples.Add(valtupleitem)
                        Else
                            Dim valtupleitem As New MFPicklistValueTupleItem()
                            valtupleitem.Value = CStr(row.Item(j))
                            vtuple.Tuples.Add(valtupleitem)
                        End If
                    Next

                    ctl.ValueTuples.Add(vtuple)
                End If
            Next

            'save typeface info
            ctl.Typeface = CStr(Me.CBTypeface.SelectedItem)
            ' The size box accepts typed text, so it must hold a whole number here or
            ' Integer.Parse throws.
            ctl.TypeSize = Integer.Parse(Me.CBTypeSize.Text)
            ctl.TypeColor = Me.LBTypeColor.BackColor.ToArgb()
            ctl.Bold = Me.cbBold.Checked
            ctl.Italics = Me.cbItalics.Checked
            ctl.Underline = Me.cbUnderline.Checked
            ctl.StrikeOut = Me.cbStrikeOut.Checked
        End If
    End Sub
    '---------------------------------------------------------
    'Purpose: Updates the valuetuplegrid
    'Inputs:  none
    'Returns: none
    '---------------------------------------------------------
    Private Sub UpdateValueTupleGrid()
        If Me.DGValueTuples Is Nothing Then
            Exit Sub
        End If

        If Me.UcDatapath1.Datapaths.Count < 1 Then
            Exit Sub
        End If

        'Save old values because clearing out the dt causes the datagrid
        'to set values to DBNull
        Me.UcDatapath1.SaveDatapath(-1)
        CheckStaticDatapath()

        ' The old table is kept so its values can be copied into the rebuilt columns by name.
        Dim oldtable As DataTable = Me.m_dtValueTuple
        Me.m_dtValueTuple = New DataTable
        Me.m_dtValueTuple.BeginLoadData()
        Me.m_dtValueTuple.Clear()
        Me.m_dtValueTuple.Columns.Clear()

        Dim dataGridTS As New DataGridTableStyle()
        dataGridTS.MappingName = "ValueTuples"
        Me.m_dtValueTuple.Columns.Clear()
        Dim changedname As Boolean = False
        If MEFieldName.Text <> Me.m_strPrevName Then
            changedname = True
        End If
        Dim indexcount As Integer
        Dim rowvals() As String
        Dim DCol As DataColumn
        Dim datapath As MFDatapath
        Dim paths As New Hashtable
        datapath = CType(Me.UcDatapath1.Datapaths(0), MFDatapath)
        Dim index As Integer
        For index = 0 To datapath.Datamaps.Count - 1
            Dim datamap As MFDatamap
            datamap = CType(datapath.Datamaps(index), MFDatamap)
            Dim datagridcol As New DataGridTextBoxColumn
            Dim bname As String
            Dim i As Integer
            bname = datamap.MiField
            i = 1
            ' Duplicate MiField names get a numeric suffix so column names stay unique, e.g. three
            ' maps on "Code" give "Code", "Code.1" and "Code.2".
            While paths.Contains(bname)
                bname = datamap.MiField & "." & i
                i += 1
            End While
            datagridcol.HeaderText = bname
            datagridcol.MappingName = bname
            datagridcol.NullText = ""
            ' Maps each new column name to its position; old values are copied across by column
            ' name, and old columns with no entry here are dropped.
            paths(bname) = index
            If datamap.MiField = MEFieldName.Text And changedname = True Then
                ' After a rename, the old table still has a column under the previous name;
                ' mapping it to this index carries its values into the renamed column.
                paths(m_strPrevName) = index 'in case previous name was same name
            End If
            dataGridTS.GridColumnStyles.Add(datagridcol)
            DCol = m_dtValueTuple.Columns.Add(bname)
            DCol.ColumnName = bname
        Next

        Dim locIndex As Integer
        Dim row As DataRow
        Dim colname As String
        Dim ix As Integer
        For index = 0 To oldtable.Rows.Count - 1
            row = oldtable.Rows(index)
            If row.RowState <> DataRowState.Deleted Then 'dt delete row support no longer exists
                ' Sized to the new column count; slots left as Nothing load as null cells.
                ReDim rowvals(Me.m_dtValueTuple.Columns.Count - 1)
                For indexcount = 0 To oldtable.Columns.Count - 1
                    colname = oldtable.Columns(indexcount).ColumnName
                    If paths.Contains(colname) = True Then
                        If Not row.IsNull(colname) Then 'don't copy over null values
                            ix = CType(paths(colname), Integer)
                            rowvals(ix) = CStr(row.Item(colname))
                        End If
                    End If
                Next
                Me.m_dtValueTuple.LoadDataRow(rowvals, True)
            End If
        Next

        Me.m_dtValueTuple.EndLoadData()

        'Update datagrid - by changing dstyle
        Me.DGValueTuples.TableStyles.Clear()
        Me.DGValueTuples.TableStyles.Add(dataGridTS)
        Me.DGValueTuples.DataSource = Nothing
        Me.DGValueTuples.DataSource = Me.m_dtValueTuple
        Me.DGValueTuples.PerformLayout()

    End Sub

    '--------------------------------------------------------
    'Purpose: Only updates the picklist name in the datapaths
    'Inputs:  none
    'Returns: none
    '--------------------------------------------------------
    Private Sub ChangePicklistName()
        If Me.UcDatapath1.Datapaths.Count < 1 Then
            Exit Sub
        End If
        If Me.m_strPrevName = MEFieldName.Text Then
            Exit Sub
        End If

        Me.UcDatapath1.PicklistName = MEFieldName.Text
        Dim index As Integer
        Dim paths As New ArrayList
        Dim datapath As MFDatapath
        Dim datamap As MFDatamap
        'If datapaths have been defined - update picklist name in datamap
        Try
            Me.UcDatapath1.SaveDatapaths(paths)
            ' Throws when no datapath was saved; the catch below logs it and the grid is left as
            ' it was.
            datapath = CType(paths(0), MFDatapath)
            For index = 0 To datapath.Datamaps.Count - 1
                datamap = CType(datapath.Datamaps.Item(index), MFDatamap)
                If datamap.MiField = Me.m_strPrevName Then
                    datamap.MiField = MEFieldName.Text
                End If
            Next

            Me.UcDatapath1.LoadDatapaths(paths, Me.m_form)
            Me.UcDatapath1.LoadDatapath(paths(0))

            'Update datagrid
            UpdateValueTupleGrid()
        Catch ex As Exception
            Utils.DumpException(ex)
        End Try
        ' Set even when the update above fails, so the same rename is not tried again.
        Me.m_strPrevName = MEFieldName.Text
    End Sub

    ''' <summary>
    ''' Every tab switch rebuilds the grid, so new or renamed datamaps show up as columns.
    ''' </summary>
    Protected Overrides Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UpdateValueTupleGrid()
    End Sub


    Protected Overrides Sub MEFieldName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.MEFieldName_Validating(sender, e)

        ChangePicklistName()
    End Sub

    Private Sub btnStaticUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStaticUp.Click
        Dim index As Integer = Me.DGValueTuples.CurrentRowIndex
        Dim table As DataTable = CType(Me.DGValueTuples.DataSource, DataTable)

        'do nothing if item is already at the top
        If index <= 0 Then
            Exit Sub
        End If

        Dim row1, row2, row3 As DataRow

        'bug fix - the datagrid perform the deletion of the
        'correct row, yet the dataview will not delete the
        'correct one, so let's see what we need to move instead...
        'either way, we'll need the previous row
        If table.Rows(index).RowState = DataRowState.Deleted Then
            'move one higher
            row1 = table.Rows(index + 1)
            ' A row marked Deleted stays in Rows until AcceptChanges and its values can't be read,
            ' so the neighbouring live row is used instead.
            row2 = table.Rows(index - 1)
        Else
            row1 = table.Rows(index)
            row2 = table.Rows(index - 1)
        End If

        ' The two rows swap through a temporary row appended to the table; deleting it and calling
        ' AcceptChanges removes it again, and that call also commits every other pending change in
        ' the table.
        row3 = table.NewRow
        table.Rows.Add(row3)

        row3.BeginEdit()
        row3.ItemArray = CType(row2.ItemArray.Clone(), Object())
        row3.EndEdit()
        row3.AcceptChanges()

        row2.BeginEdit()
        row2.ItemArray = CType(row1.ItemArray.Clone(), Object())
        row2.EndEdit()
        row2.AcceptChanges()

        row1.BeginEdit()
        row1.ItemArray = CType(row3.ItemArray.Clone(), Object())
        row1.EndEdit()
        row1.AcceptChanges()

        row3.Delete()
        table.AcceptChanges()

        Me.DGValueTuples.CurrentRowIndex = index - 1
    End Sub

    Private Sub btnStaticDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStaticDown.Click
        Dim index As Integer = Me.DGValueTuples.CurrentRowIndex
        Dim table As DataTable = CType(Me.DGValueTuples.DataSource, DataTable)

        'do nothing if item is already at the bottom
        If index >= (table.Rows.Count - 1) Then
            Exit Sub
        End If

        'bug fix - the datagrid perform the deletion of the
        'correct row, yet the dataview will not delete the
        'correct one, so let's see what we need to move instead...
        'either way, we'll need the next row
        Dim row1, row2, row3 As DataRow
        ' Same as the up case: a deleted row below is skipped and the row after it is used.
        If table.Rows(index + 1).RowState = DataRowState.Deleted Then
            row1 = table.Rows(index)
            row2 = table.Rows(index + 2)
        Else
            row1 = table.Rows(index)
            row2 = table.Rows(index + 1)
        End If

        row3 = table.NewRow
        table.Rows.Add(row3)

        row3.BeginEdit()
        row3.ItemArray = CType(row2.ItemArray.Clone(), Object())
        row3.EndEdit()
        row3.AcceptChanges()

        row2.BeginEdit()
        row2.ItemArray = CType(row1.ItemArray.Clone(), Object())
        row2.EndEdit()
        row2.AcceptChanges()

        row1.BeginEdit()
        row1.ItemArray = CType(row3.ItemArray.Clone(), Object())
        row1.EndEdit()
        row1.AcceptChanges()

        row3.Delete()
        table.AcceptChanges()

        Me.DGValueTuples.CurrentRowIndex = index + 1
    End Sub

#Region " Typeface"
    ''' <summary>
    ''' One dialog per form, so the custom colours are loaded once and stay between clicks.
    ''' </summary>
    Private m_cdlg As New ColorDialog

    Private Sub LoadCombo(ByVal xprefs As DrawingPrefs)
    '-----------------------------------------------------
    'Purpose:  Loads the installed fonts into the typeface
    '          combo and the custom colors into the dialog
    'Inputs:   xprefs - drawing preferences
    'Returns:  none
    '-----------------------------------------------------
        Me.CBTypeface.BeginUpdate()

        'Let's always load a listing of machine fonts that available
        'This will ideally be our main source for these printer fonts
        Dim typeface As System.Drawing.FontFamily
        For Each typeface In System.Drawing.FontFamily.Families
            CBTypeface.Items.Add(typeface.Name)
        Next

        Me.CBTypeface.EndUpdate()

        Me.m_cdlg.CustomColors.Initialize()

        'Manually copy every int over
        Dim i As Integer
        Dim arr() As Int32
        ' An empty preference list gives a zero-length array, which clears the dialog's custom
        ' colours.
        ReDim arr(xprefs.CustomColors.Count - 1)
        For i = 0 To xprefs.CustomColors.Count - 1
            arr(i) = CType(xprefs.CustomColors(i), Int32)
        Next
        Me.m_cdlg.CustomColors = arr
    End Sub

    Private Sub LBTypeColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBTypeColor.Click
    '---------------------------------------------------------------------
    'Purpose: Calls the color picker to change the type color
    'Inputs:  sender, e
    'Returns: none
    '---------------------------------------------------------------------
        If Me.m_cdlg.ShowDialog() = DialogResult.OK Then
            Me.LBTypeColor.BackColor = m_cdlg.Color
        End If
    End Sub
#End Region


End Class
