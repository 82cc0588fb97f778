''' <summary>
''' Dialog for editing drawing preferences (fonts, colors, line widths, styles and geometries), in
''' three parallel groups of controls: unprefixed, "CB" and "CT". LoadFormData copies a DrawingPrefs
''' into the controls and SaveFormData copies them back. One shared ColorDialog serves every color
''' swatch, so its custom colors carry across picks and are stored with the prefs. Named styles live
''' in the shared dstyles list. Save, Load and Delete edit that list, write the whole list to the
''' registry as XML, then rebuild the style combo. DrawingPrefsSorter keeps dstyles ordered by name,
''' ignoring case.
''' </summary>
Public Class DrawingPrefsFrm

    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' One dialog instance is reused by all six color labels, so custom colors added during one
    ''' pick are still there for the next and are read back by SaveFormData.
    ''' </summary>
    Private m_cdlg As ColorDialog = New ColorDialog()

    ''' <summary>
    ''' Packs a color into the Windows COLORREF layout (0x00BBGGRR) and drops alpha, e.g.
    ''' R=255,G=128,B=0 gives 255 + 128*256 = 33023.
    ''' </summary>
    Public Function ColorToColorref(ByVal xcolor As Color) As Integer
        Return CInt(xcolor.R) + (CInt(xcolor.G) << 8) + (CInt(xcolor.B) << 16)
    End Function

    ''' <summary>
    ''' Rebuilds the style combo from dstyles, sorted by name, then shows strName. Load and Delete
    ''' are enabled only when the combo text is non-empty, so the default "" leaves them disabled.
    ''' </summary>
    Private Sub LoadStyleCombo(Optional ByVal strName As String = "")
        Dim strnames As ArrayList = New ArrayList
        Dim style As DrawingPrefs
        Dim strStyle As String
        For Each style In dstyles
            strnames.Add(style.StyleName)
        Next style
        strnames.Sort()
        CBStyle.BeginUpdate()
        CBStyle.Items.Clear()
        For Each strStyle In strnames
            CBStyle.Items.Add(strStyle)
        Next
        ' The text is set before EndUpdate, so the given name is shown even when the list is
        ' rebuilt.
        CBStyle.Text = strName
        CBStyle.EndUpdate()
        If CBStyle.Text = "" Then
            BtnLoad.Enabled = False
            BtnDelete.Enabled = False
        Else
            BtnLoad.Enabled = True
            BtnDelete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the three typeface combos with every installed font family, loads the prefs' custom
    ''' colors into the shared dialog, and fills both geometry combos, selecting the entry that
    ''' matches the stored name.
    ''' </summary>
    Private Sub LoadPrefsCombos(ByRef xprefs As DrawingPrefs)

        CBTypeface.BeginUpdate()
        CBCBTypeface.BeginUpdate()
        CBCTTypeface.BeginUpdate()
        CBTypeface.Items.Clear()
        CBCBTypeface.Items.Clear()
        CBCTTypeface.Items.Clear()

        For Each family As Drawing.FontFamily In Drawing.FontFamily.Families
            CBTypeface.Items.Add(family.Name)
            CBCBTypeface.Items.Add(family.Name)
            CBCTTypeface.Items.Add(family.Name)
        Next family

        CBTypeface.EndUpdate()
        CBCBTypeface.EndUpdate()
        CBCTTypeface.EndUpdate()

        'Custom Colors
        m_cdlg.CustomColors.Initialize()
        ' When CustomColors is empty this declares colors(0 To -1), an empty array, and the loop
        ' below does not run.
        Dim colors(0 To xprefs.CustomColors.Count - 1) As Integer
        Dim n As Integer
        For n = 0 To xprefs.CustomColors.Count - 1
            colors(n) = xprefs.CustomColors(n)
        Next
        m_cdlg.CustomColors = colors

        Dim i As Integer = 0
        Dim arrGeoms As ArrayList
        CBCBGeometry.BeginUpdate()
        CBCBGeometry.Items.Clear()
        arrGeoms = MFCheckboxGroupProp.GetCheckboxGroupGeometryNames()
        ' Items.Clear resets SelectedIndex to -1, so an unmatched stored geometry leaves nothing
        ' selected. There is no Exit For, so if a name occurs twice the last match is selected.
        For i = 0 To arrGeoms.Count - 1
            CBCBGeometry.Items.Add(arrGeoms(i))
            If arrGeoms(i) = xprefs.CBGeometry Then
                CBCBGeometry.SelectedIndex = i
            End If
        Next i
        CBCBGeometry.EndUpdate()
        i = 0
        CBCTGeometry.BeginUpdate()
        CBCTGeometry.Items.Clear()
        arrGeoms = MFCTextGroupProp.GetCTextGroupGeometryNames
        For i = 0 To arrGeoms.Count - 1
            CBCTGeometry.Items.Add(arrGeoms(i))
            If arrGeoms(i) = xprefs.CTGeometry Then
                CBCTGeometry.SelectedIndex = i
            End If
        Next i
        CBCTGeometry.EndUpdate()

    End Sub
    ''' <summary>
    ''' Copies every field of xprefs into the controls. LoadPrefsCombos runs first because the
    ''' typeface matching below needs those combos filled.
    ''' </summary>
    Public Shadows Sub LoadFormData(ByRef xprefs As DrawingPrefs)

        Dim n As Integer
        Dim clrtmp As Color

        LoadPrefsCombos(xprefs)

        TBLineWidth.PositiveOnly = True
        TBCBLineWidth.PositiveOnly = True
        TBCTLineWidth.PositiveOnly = True

        ' Only the first matching entry is selected. If the stored typeface is not installed, the
        ' combo keeps no selection.
        For n = 0 To CBTypeface.Items.Count - 1
            If CBTypeface.Items(n) = xprefs.FontTypeface Then
                CBTypeface.SelectedIndex = n
                Exit For
            End If
        Next

        For n = 0 To CBCBTypeface.Items.Count - 1
            If CBCBTypeface.Items(n) = xprefs.CBFontTypeface Then
                CBCBTypeface.SelectedIndex = n
                Exit For
            End If
        Next

        For n = 0 To CBCTTypeface.Items.Count - 1
            If CBCTTypeface.Items(n) = xprefs.CTFontTypeface Then
                CBCTTypeface.SelectedIndex = n
                Exit For
            End If
        Next

        ' Font sizes are matched against the combo's existing items, which this method does not
        ' fill. A stored size missing from the list leaves the previous selection in place.
        For n = 0 To CBFontSize.Items.Count - 1
            If CBFontSize.Items(n) = xprefs.FontSize Then
                CBFontSize.SelectedIndex = n
                Exit For
            End If
        Next
        For n = 0 To CBCBFontSize.Items.Count - 1
            If CBCBFontSize.Items(n) = xprefs.CBFontSize Then
                CBCBFontSize.SelectedIndex = n
                Exit For
            End If
        Next
        ' The masked value is nonzero exactly when the flag is set, and VB treats any nonzero
        ' value as True.
        If xprefs.FontStyle And FontStyle.Bold Then
            CBBold.Checked = True
        Else
            CBBold.Checked = False
        End If
        If xprefs.FontStyle And FontStyle.Italic Then
            CBItalic.Checked = True
        Else
            CBItalic.Checked = False
        End If
        If xprefs.CBFontStyle And FontStyle.Bold Then
            CBCBBold.Checked = True
        Else
            CBCBBold.Checked = False
        End If
        If xprefs.CBFontStyle And FontStyle.Italic Then
            CBCBItalic.Checked = True
        Else
            CBCBItalic.Checked = False
        End If
        If xprefs.CTFontStyle And FontStyle.Bold Then
            CBCTBold.Checked = True
        Else
            CBCTBold.Checked = False
        End If
        If xprefs.CTFontStyle And FontStyle.Italic Then
            CBCTItalic.Checked = True
        Else
            CBCTItalic.Checked = False
        End If

        clrtmp = New Color
        ' Colors are stored as ToArgb integers (see SaveFormData), so FromArgb restores them with
        ' alpha intact.
        clrtmp = Color.FromArgb(xprefs.FontColorInt)
        LBFontColor.BackColor = clrtmp
        clrtmp = Color.FromArgb(xprefs.CBFontColorInt)
        LBCBFontColor.BackColor = clrtmp
        clrtmp = Color.FromArgb(xprefs.CTFontColorInt)
        LBCTFontColor.BackColor = clrtmp
        ' Shown with two decimals, matching the 0.05 steps SaveFormData rounds to.
        TBLineWidth.Text = xprefs.LineWidth.ToString("0.00")
        TBCBLineWidth.Text = xprefs.CBLineWidth.ToString("0.00")
        TBCTLineWidth.Text = xprefs.CTLineWidth.ToString("0.00")
        clrtmp = Color.FromArgb(xprefs.LineColorInt)
        LBLineColor.BackColor = clrtmp
        clrtmp = Color.FromArgb(xprefs.CBLineColorInt)
        LBCBLineColor.BackColor = clrtmp
        clrtmp = Color.FromArgb(xprefs.CTLineColorInt)
        LBCTLineColor.BackColor = clrtmp
        ' The style is stored as a plain index, so its meaning depends on the order of items in
        ' these combos.
        CBCBStyle.SelectedIndex = xprefs.CBStyle
        CBCTStyle.SelectedIndex = xprefs.CTStyle

    End Sub

    ''' <summary>
    ''' Writes every control back into xprefs. Typeface and geometry take the selected item, which
    ''' is Nothing when nothing is selected.
    ''' </summary>
    Public Shadows Sub SaveFormData(ByRef xprefs As DrawingPrefs)

        xprefs.FontTypeface = CBTypeface.SelectedItem
        xprefs.FontSize = CInt(CBFontSize.SelectedItem)
        ' Starts from Regular and ORs in each checked flag, so an unchecked box clears any flag
        ' set earlier.
        xprefs.FontStyle = FontStyle.Regular
        If CBBold.Checked Then
            xprefs.FontStyle = xprefs.FontStyle Or FontStyle.Bold
        End If
        If CBItalic.Checked Then
            xprefs.FontStyle = xprefs.FontStyle Or FontStyle.Italic
        End If
        xprefs.FontColorInt = LBFontColor.BackColor.ToArgb
        ' Rounds to the nearest 0.05: "1.23" gives 24.6, CInt makes 25, and 25/20 is 1.25. Text
        ' that does not parse as a number throws an InvalidCastException here.
        xprefs.LineWidth = CSng(CInt(CSng(TBLineWidth.Text) * 20.0)) / 20.0
        xprefs.LineColorInt = LBLineColor.BackColor.ToArgb

        xprefs.CBFontTypeface = CBCBTypeface.SelectedItem
        xprefs.CBFontSize = CInt(CBCBFontSize.SelectedItem)
        xprefs.CBFontStyle = FontStyle.Regular
        If CBCBBold.Checked Then
            xprefs.CBFontStyle = xprefs.CBFontStyle Or FontStyle.Bold
        End If
        If CBCBItalic.Checked Then
            xprefs.CBFontStyle = xprefs.CBFontStyle Or FontStyle.Italic
        End If
        xprefs.CBFontColorInt = LBCBFontColor.BackColor.ToArgb
        xprefs.CBLineWidth = CSng(CInt(CSng(TBCBLineWidth.Text) * 20.0)) / 20.0
        xprefs.CBLineColorInt = LBCBLineColor.BackColor.ToArgb
        xprefs.CBStyle = CBCBStyle.SelectedIndex
        xprefs.CBGeometry = CBCBGeometry.SelectedItem

        xprefs.CTFontTypeface = CBCTTypeface.SelectedItem
        xprefs.CTFontStyle = FontStyle.Regular
        If CBCTBold.Checked Then
            xprefs.CTFontStyle = xprefs.CTFontStyle Or FontStyle.Bold
        End If
        If CBCTItalic.Checked Then
            xprefs.CTFontStyle = xprefs.CTFontStyle Or FontStyle.Italic
        End If
        xprefs.CTFontColorInt = LBCTFontColor.BackColor.ToArgb
        xprefs.CTLineWidth = CSng(CInt(CSng(TBCTLineWidth.Text) * 20.0)) / 20.0
        xprefs.CTLineColorInt = LBCTLineColor.BackColor.ToArgb
        xprefs.CTStyle = CBCTStyle.SelectedIndex
        xprefs.CTGeometry = CBCTGeometry.SelectedItem

        'Custom Colors
        Dim n As Integer
        ' Replaces the stored custom colors with the dialog's current set, including any added in
        ' this session.
        xprefs.CustomColors.Clear()
        For n = 0 To m_cdlg.CustomColors.GetLength(0) - 1
            xprefs.CustomColors.Add(m_cdlg.CustomColors(n))
        Next

    End Sub

    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub LBFontColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBFontColor.Click

        ' The label's color is replaced only on OK. Cancel leaves it unchanged.
        If m_cdlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            LBFontColor.BackColor = m_cdlg.Color
        End If

    End Sub

    Private Sub LBLineColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBLineColor.Click

        If m_cdlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            LBLineColor.BackColor = m_cdlg.Color
        End If

    End Sub

    Private Sub LBCBFontColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBCBFontColor.Click

        If m_cdlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            LBCBFontColor.BackColor = m_cdlg.Color
        End If

    End Sub

    Private Sub LBCBLineColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBCBLineColor.Click

        If m_cdlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            LBCBLineColor.BackColor = m_cdlg.Color
        End If

    End Sub

    Private Sub LBCTFontColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBCTFontColor.Click

        If m_cdlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            LBCTFontColor.BackColor = m_cdlg.Color
        End If

    End Sub

    Private Sub LBCTLineColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LBCTLineColor.Click

        If m_cdlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            LBCTLineColor.BackColor = m_cdlg.Color
        End If

    End Sub

    Private Sub DrawingPrefsFrm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

        ' Marks every key release on the form as handled.
        e.Handled = True

    End Sub

    Private Sub DrawingPrefsFrm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' Marks every key press on the form as handled.
        e.Handled = True

    End Sub

    Private Sub DrawingPrefsFrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Called with no name, so the dialog opens with no style chosen and Load and Delete
        ' disabled.
        LoadStyleCombo()

    End Sub
    ''' <summary>
    ''' Asks for a style name, prefilled with the current selection. An existing style of that name
    ''' is overwritten in place; otherwise a new one is added and dstyles is re-sorted. The list is
    ''' then persisted and the combo is shown with the saved name selected.
    ''' </summary>
    Private Sub BtnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.Click

        Dim frm As GenericTBPrompt
        Dim bstylepresent As Boolean
        Dim dtmp As DrawingPrefs = Nothing
        Dim sort As DrawingPrefsSorter

        Dim strSaveStyleName As String
        frm = New GenericTBPrompt
        frm.Text = rm.GetString("Title_SaveStyle")
        frm.Label1.Text = rm.GetString("Prompt_SaveStyle")
        frm.TBPrompt.Text = CBStyle.SelectedItem
        frm.ValidationErrorMsg = rm.GetString("Err_SaveStyle")

        ' On cancel the prompt is disposed and nothing changes.
        If frm.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            frm.Dispose()
            Return
        End If
        strSaveStyleName = frm.TBPrompt.Text
        frm.Dispose()

        dtmp = Nothing
        bstylepresent = False
        For Each dpref As DrawingPrefs In dstyles
            ' Names are matched exactly, including case, while the sorter ignores case. So "Bold"
            ' and "bold" are kept as two styles that sort next to each other.
            If dpref.StyleName = strSaveStyleName Then
                bstylepresent = True
                dtmp = dpref
                Exit For
            End If
        Next
        If bstylepresent = False Then
            dtmp = New DrawingPrefs
        End If
        ' The name is set after SaveFormData because SaveFormData does not touch StyleName.
        SaveFormData(dtmp)
        dtmp.StyleName = strSaveStyleName
        If bstylepresent = False Then
            dstyles.Add(dtmp)
            sort = New DrawingPrefsSorter
            dstyles.Sort(sort)
        End If
        SaveStylesToRegistry()
        LoadStyleCombo(dtmp.StyleName)

    End Sub

    ''' <summary>
    ''' Finds the selected style by exact name, copies it into the controls, then rebuilds the combo
    ''' with that name shown.
    ''' </summary>
    Private Sub BtnLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnLoad.Click

        Dim nstyle As String
        Dim nprefs As DrawingPrefs = Nothing

        nstyle = CBStyle.SelectedItem
        For Each nprefs In dstyles
            If nprefs.StyleName = nstyle Then
                LoadFormData(nprefs)
                Exit For
            End If
        Next
        LoadStyleCombo(nprefs.StyleName)

    End Sub

    Private Sub BtnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDelete.Click

        Dim nstyle As String
        nstyle = CBStyle.SelectedItem
        ' Only the first match is removed. Exit For is needed because continuing a For Each after
        ' Remove would fault on the changed collection.
        For Each dpref As DrawingPrefs In dstyles
            If dpref.StyleName = nstyle Then
                dstyles.Remove(dpref)
                Exit For
            End If
        Next
        SaveStylesToRegistry()
        ' Rebuilt with no name, so no style is selected and Load and Delete are disabled again.
        LoadStyleCombo()

    End Sub

    ''' <summary>
    ''' Serializes the whole dstyles list to XML, passing DrawingPrefs as the extra element type,
    ''' and writes it under the registry value "DrawingStyles5". Any code that reads styles back
    ''' must use the same value name.
    ''' </summary>
    Private Sub SaveStylesToRegistry()

        Dim arrTypes(0) As Type
        Dim strtmp As String
        arrTypes(0) = GetType(DrawingPrefs)
        strtmp = ObjectToXMLString(dstyles, arrTypes)
        RegMgr.WriteStrValue("DrawingStyles5", strtmp, "")

    End Sub

    Private Sub CBStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBStyle.SelectedIndexChanged
        ' With no selection SelectedItem is Nothing, and in VB comparing Nothing to "" yields
        ' True, so both buttons are disabled.
        If CBStyle.SelectedItem = "" Then
            BtnLoad.Enabled = False
            BtnDelete.Enabled = False
        Else
            BtnLoad.Enabled = True
            BtnDelete.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' F1 opens the "dprefs.htm" help topic. MyBase.OnKeyDown is not called, so the KeyDown event
    ''' is not raised from this override.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)

        If (e.KeyCode = Keys.F1) Then
            Help.ShowHelp(CType(Me, Control), GetHelpFile, HelpNavigator.Topic, "dprefs.htm")
        End If
    End Sub

    ''' <summary>
    ''' Orders DrawingPrefs by StyleName, ignoring case. It is used to re-sort dstyles after a new
    ''' style is added. Passing anything other than DrawingPrefs makes DirectCast throw.
    ''' </summary>
    Public Class DrawingPrefsSorter
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim myComparer As New CaseInsensitiveComparer
            Return myComparer.Compare(DirectCast(x, DrawingPrefs).StyleName, _
                DirectCast(y, DrawingPrefs).StyleName)
        End Function
    End Class

End Class
