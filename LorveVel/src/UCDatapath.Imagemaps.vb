' Edits a list of imagemap objects held in m_aryImagemaps, shown in LBImagemaps by CustField, with
' one set of detail controls bound to the item whose index is kept in m_nSelectedIM. When the user
' changes the selection, the handler first validates and saves the previous item through
' SaveImageMap, then loads the new one with LoadSelectedImageMap; a refused save puts the old
' selection back. Code that sets LBImagemaps.SelectedIndex itself first sets m_bIgnoreIMChange, so
' the handler uses up that flag instead of saving again. The rest of the class picks help topics,
' cleans typed text, shows or hides tabs and applies branding and licence limits.
Imports TalroVel.MiForms

Partial Public Class UCDatapath
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Writes the detail controls back into the item at m_nSelectedIM. It returns True when no item
    ''' is loaded and False when validation fails, and callers then keep or restore the old
    ''' selection. nNewSel is the index to select after the list is rebuilt, and -1 means the saved
    ''' item is selected again.
    ''' </summary>
    Private Function SaveImageMap(Optional ByVal nNewSel As Integer = -1) As Boolean
        If (m_nSelectedIM < 0) Then Return True
        If (ValidateImageMap() = False) Then Return False

        Dim im As MFImagemap

        im = CType(m_aryImagemaps(m_nSelectedIM), MFImagemap)
        Globals.LogLine("SaveImageMap(" & nNewSel & ") - saving item " & m_nSelectedIM & " (" & im.CustField & ")")

        ' The enum values come from the combo box indexes, so each combo's item order must match
        ' its enum's order.
        im.Type = CType(CBIMType.SelectedIndex, MFImagemap.IMType)
        im.Format = CType(CBIMFormat.SelectedIndex, MFImagemap.IMFormat)
        im.Resolution = CInt(CBIMResolution.SelectedItem)
        im.ColorDepth = CInt(CBIMColorDepth.SelectedItem)
        im.OutputType = CType(CBIMOutputType.SelectedIndex, MFImagemap.IMOutputType)
        im.ImagePath = TBIMImagepath.Text
        im.Background = CBIMBackground.Checked
        im.ViewMode = CType(CBIMViewMode.SelectedIndex, MFImagemap.IMViewMode)
        ' Pages are stored 1-based, so combo index 2 is saved as page 3, and no selection (-1) is
        ' saved as 0.
        im.Page = CBIMPage.SelectedIndex + 1
        im.MiField = CStr(CBIMMiField.SelectedItem)
        im.CustField = TBIMCustField.Text
        ' Validation checks the region only for the region type, so for other types a box that is
        ' not numeric keeps the stored value.
        If IsNumeric(TBIMX.Text) Then im.X = CSng(TBIMX.Text)
        If IsNumeric(TBIMY.Text) Then im.Y = CSng(TBIMY.Text)
        If IsNumeric(TBIMW.Text) Then im.W = CSng(TBIMW.Text)
        If IsNumeric(TBIMH.Text) Then im.H = CSng(TBIMH.Text)

        ' The list is rebuilt so that a changed CustField shows at once, and rebuilding clears the
        ' selection.
        LoadImagemapList()
        ' Setting the selection after the rebuild raises SelectedIndexChanged, and the flag makes
        ' the handler skip it instead of saving again.
        m_bIgnoreIMChange = True
        If (nNewSel > -1) Then
            LBImagemaps.SelectedIndex = nNewSel
        Else
            LBImagemaps.SelectedIndex = m_nSelectedIM
        End If
        UpdateIMControls()
        Return True
    End Function

    ''' <summary>
    ''' Refills the list box from m_aryImagemaps in the same order, so list index and array index
    ''' always point to the same item. The flag stays set afterwards, so callers must either set a
    ''' selection that uses it up or clear it themselves.
    ''' </summary>
    Private Sub LoadImagemapList()
        Dim imap As MFImagemap
        Dim nIM As Integer
        Globals.LogLine("LoadImagemapList")
        ' Set before Clear so that any selection change raised while refilling is not taken as a
        ' user change.
        m_bIgnoreIMChange = True
        LBImagemaps.BeginUpdate()
        LBImagemaps.Items.Clear()
        For nIM = 0 To m_aryImagemaps.Count - 1
            imap = CType(m_aryImagemaps(nIM), MFImagemap)
            LBImagemaps.Items.Add(imap.CustField)
        Next
        LBImagemaps.EndUpdate()
    End Sub

    ''' <summary>
    ''' Replaces the edited items with the entries of xlist; the caller's list is only read. The
    ''' flag is cleared afterwards because no selection is set here, and a leftover flag would make
    ''' the user's first click be ignored.
    ''' </summary>
    Public Sub LoadImagemaps(ByRef xlist As System.Collections.ArrayList)
        Dim nIM As Integer

        m_aryImagemaps.Clear()
        For nIM = 0 To xlist.Count - 1
            m_aryImagemaps.Add(xlist(nIM))
        Next
        LoadImagemapList()
        m_bIgnoreIMChange = False 'LoadImagemapList sets this to True (needed for some other calls, but not here)
        UpdateIMControls()
    End Sub

    ''' <summary>
    ''' Copies the item at the list's current selection into the detail controls, then records that
    ''' index as m_nSelectedIM, so the next SaveImageMap writes to this item. Nothing happens when
    ''' no item is selected.
    ''' </summary>
    Private Sub LoadSelectedImageMap()
        If (LBImagemaps.SelectedIndex < 0) Then Return

        Dim imap As MFImagemap

        imap = CType(m_aryImagemaps(LBImagemaps.SelectedIndex), MFImagemap)
        ' Setting the type and output-type indexes raises their SelectedIndexChanged handlers,
        ' which refresh which controls are visible.
        CBIMType.SelectedIndex = imap.Type
        CBIMFormat.SelectedIndex = imap.Format
        CBIMResolution.SelectedItem = imap.Resolution.ToString
        CBIMColorDepth.SelectedItem = imap.ColorDepth.ToString
        CBIMOutputType.SelectedIndex = imap.OutputType
        TBIMImagepath.Text = imap.ImagePath
        CBIMViewMode.SelectedIndex = imap.ViewMode
        CBIMBackground.Checked = imap.Background
        ' This reverses the 1-based page from SaveImageMap. A page beyond the combo's item count
        ' leaves no page selected, and page 0 gives index -1 as well.
        If imap.Page > CBIMPage.Items.Count Then
            CBIMPage.SelectedIndex = -1
        Else
            CBIMPage.SelectedIndex = imap.Page - 1
        End If
        CBIMMiField.SelectedItem = imap.MiField
        TBIMCustField.Text = imap.CustField
        TBIMX.Text = CStr(imap.X)
        TBIMY.Text = CStr(imap.Y)
        TBIMW.Text = CStr(imap.W)
        TBIMH.Text = CStr(imap.H)

        ' This is assigned only after all fields are filled, so it never points at an item whose
        ' values are not in the controls.
        m_nSelectedIM = LBImagemaps.SelectedIndex
        UpdateIMControls()
    End Sub

    Private Sub CBIMType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBIMType.SelectedIndexChanged
        UpdateIMControls()
    End Sub

    ''' <summary>
    ''' Shows the controls that fit the current selection and imagemap type: none with no item
    ''' selected, the page for full page, the page plus X/Y/W/H for rectangle, and the field chooser
    ''' for field. Type, format, resolution and the other common controls appear whenever a type is
    ''' chosen.
    ''' </summary>
    Private Sub UpdateIMControls()
        Globals.LogLine("UpdateIMControls: index = " & LBImagemaps.SelectedIndex)
        If (LBImagemaps.SelectedIndex < 0) Then
            CBIMMiField.Visible = False
            CBIMPage.Visible = False
            TBIMX.Visible = False
            TBIMY.Visible = False
            TBIMW.Visible = False
            TBIMH.Visible = False
            CBIMType.Visible = False
            CBIMFormat.Visible = False
            CBIMResolution.Visible = False
            CBIMColorDepth.Visible = False
            CBIMOutputType.Visible = False
            TBIMImagepath.Visible = False
            TBIMCustField.Visible = False
            CBIMViewMode.Visible = False
            CBIMBackground.Visible = False
        ElseIf (CBIMType.SelectedIndex < 0) Then
            CBIMMiField.Visible = False
            CBIMPage.Visible = False
            TBIMX.Visible = False
            TBIMY.Visible = False
            TBIMW.Visible = False
            TBIMH.Visible = False
        Else
            Select Case CBIMType.SelectedIndex
                Case 0 'Full page
                    CBIMMiField.Visible = False
                    CBIMPage.Visible = True
                    TBIMX.Visible = False
                    TBIMY.Visible = False
                    TBIMW.Visible = False
                    TBIMH.Visible = False
                Case 1 'Rectangle
                    CBIMMiField.Visible = False
                    CBIMPage.Visible = True
                    TBIMX.Visible = True
                    TBIMY.Visible = True
                    TBIMW.Visible = True
                    TBIMH.Visible = True
                Case 2 'Field
                    CBIMMiField.Visible = True
                    CBIMPage.Visible = False
                    TBIMX.Visible = False
                    TBIMY.Visible = False
                    TBIMW.Visible = False
                    TBIMH.Visible = False
            End Select
            CBIMType.Visible = True
            CBIMFormat.Visible = True
            CBIMResolution.Visible = True
            CBIMColorDepth.Visible = True
            CBIMOutputType.Visible = True
            TBIMCustField.Visible = True
            CBIMViewMode.Visible = True
            CBIMBackground.Visible = True
            ' The image path is only needed for output type index 0, and
            ' CBIMOutputType_SelectedIndexChanged applies the same rule.
            If (CBIMOutputType.SelectedIndex = 0) Then
                TBIMImagepath.Visible = True
            Else
                TBIMImagepath.Visible = False
            End If
        End If

        'Enable the move-up button if we're not at the top of the list
        'Enable the move-down button if we're not at the bottom of the list
        If (LBImagemaps.SelectedIndex >= 0) Then
            BtnDelIM.Enabled = True
            ' Up is enabled from the second item on, and down on every item except the last; both
            ' are off when nothing is selected.
            If (LBImagemaps.SelectedIndex > 0) Then BtnIMUp.Enabled = True Else BtnIMUp.Enabled = False
            If (LBImagemaps.SelectedIndex < LBImagemaps.Items.Count - 1) Then BtnIMDown.Enabled = True Else BtnIMDown.Enabled = False
        Else
            BtnIMUp.Enabled = False
            BtnIMDown.Enabled = False
            BtnDelIM.Enabled = False
        End If

        ' Each caption label follows the visibility of the input it names.
        LBIMType.Visible = CBIMType.Visible
        LBIMFormat.Visible = CBIMFormat.Visible
        LBIMResolution.Visible = CBIMResolution.Visible
        LBIMColorDepth.Visible = CBIMColorDepth.Visible
        LBIMOutputType.Visible = CBIMOutputType.Visible
        LBIMImagepath.Visible = TBIMImagepath.Visible
        LBIMCustField.Visible = TBIMCustField.Visible
        LBIMPage.Visible = CBIMPage.Visible
        LBIMMiField.Visible = CBIMMiField.Visible
        LBIMX.Visible = TBIMX.Visible
        LBIMY.Visible = TBIMY.Visible
        LBIMW.Visible = TBIMW.Visible
        LBIMH.Visible = TBIMH.Visible
        LBIMVIewMode.Visible = CBIMViewMode.Visible
    End Sub

    ''' <summary>
    ''' Runs for both user and code selection changes; m_bIgnoreIMChange tells them apart.
    ''' </summary>
    Private Sub LBImagemaps_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBImagemaps.SelectedIndexChanged
        Globals.LogLine("SelectedIndexChanged: (ignore = " & m_bIgnoreIMChange & ", index=" & LBImagemaps.SelectedIndex & ")")
        ' A code-driven change uses up the flag and saves nothing, because that code has already
        ' saved or deliberately skipped the save.
        If m_bIgnoreIMChange Then
            m_bIgnoreIMChange = False
        Else
            ' Saves the item still held in m_nSelectedIM and passes the new index, so that index
            ' is selected again after the list is rebuilt.
            If SaveImageMap(LBImagemaps.SelectedIndex) = False Then
                ' Restoring the old selection is flagged so that it does not start another save of
                ' invalid values.
                m_bIgnoreIMChange = True
                LBImagemaps.SelectedIndex = m_nSelectedIM
            Else
                LoadSelectedImageMap()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repeats the image-path rule of UpdateIMControls, so a change of output type takes effect
    ''' without a full refresh.
    ''' </summary>
    Private Sub CBIMOutputType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBIMOutputType.SelectedIndexChanged
        If CBIMOutputType.SelectedIndex = 0 Then
            TBIMImagepath.Visible = True
        Else
            TBIMImagepath.Visible = False
        End If
        LBIMImagepath.Visible = TBIMImagepath.Visible
    End Sub

    ''' <summary>
    ''' Saves the current item first and stops if it is invalid. The new item, with its
    ''' resource-string name, is then appended to both the array and the list, which keeps their
    ''' indexes aligned.
    ''' </summary>
    Private Sub BtnAddIM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddIM.Click
        Dim im As MFImagemap

        If SaveImageMap() = False Then Exit Sub

        im = New MFImagemap
        im.CustField = Globals.rm.GetString("NewObj_Imagemap")
        m_aryImagemaps.Add(im)
        LBImagemaps.Items.Add(im.CustField)
        ' When an item was loaded, SaveImageMap's reselection has already used up the flag, so
        ' this selection goes through the full handler, which saves the current item again and
        ' loads the new item's values into the controls.
        LBImagemaps.SelectedIndex = LBImagemaps.Items.Count - 1
        m_nSelectedIM = LBImagemaps.SelectedIndex
        UpdateIMControls()
    End Sub

    ''' <summary>
    ''' Deletes without validating, because the edited values belong to the item being removed.
    ''' </summary>
    Private Sub BtnDelIM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelIM.Click
        If (m_nSelectedIM < 0) Then Exit Sub

        m_aryImagemaps.RemoveAt(m_nSelectedIM)
        LoadImagemapList()
        If LBImagemaps.Items.Count > 0 Then
            ' The flag stops the handler from saving the deleted item's control values over the
            ' item that now sits at m_nSelectedIM.
            m_bIgnoreIMChange = True
            ' The same index is kept unless the last item was deleted. With three items, deleting
            ' index 2 leaves a count of 2, so index 1 is selected; deleting index 0 selects the
            ' former index 1, which is now at 0.
            If m_nSelectedIM = LBImagemaps.Items.Count Then
                LBImagemaps.SelectedIndex = m_nSelectedIM - 1
            Else
                LBImagemaps.SelectedIndex = m_nSelectedIM
            End If
            m_nSelectedIM = LBImagemaps.SelectedIndex
            LoadSelectedImageMap()
        Else
            m_nSelectedIM = -1
        End If
        UpdateIMControls()
    End Sub

    ''' <summary>
    ''' Swaps the selected item with the one above it in m_aryImagemaps and keeps it selected. The
    ''' controls already hold its values, so no reload is needed.
    ''' </summary>
    Private Sub BtnIMUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnIMUp.Click
        Dim nFirst As Integer
        Dim imapFirst As MFImagemap
        Dim imapSecond As MFImagemap

        If (LBImagemaps.SelectedIndex < 1) Then Exit Sub
        ' Saving first keeps pending edits and refuses the move if they are invalid.
        If SaveImageMap() = False Then Exit Sub

        nFirst = LBImagemaps.SelectedIndex
        imapFirst = CType(m_aryImagemaps(nFirst), MFImagemap)
        imapSecond = CType(m_aryImagemaps(nFirst - 1), MFImagemap)
        m_aryImagemaps(nFirst) = imapSecond
        m_aryImagemaps(nFirst - 1) = imapFirst

        LoadImagemapList()
        ' The reselection is flagged so the handler does not save again, and m_nSelectedIM follows
        ' the moved item to its new index.
        m_bIgnoreIMChange = True
        LBImagemaps.SelectedIndex = nFirst - 1
        m_nSelectedIM = nFirst - 1
        UpdateIMControls()
    End Sub

    ''' <summary>
    ''' Mirrors BtnIMUp_Click but swaps with the item below.
    ''' </summary>
    Private Sub BtnIMDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnIMDown.Click
        Dim nFirst As Integer
        Dim imapFirst As MFImagemap
        Dim imapSecond As MFImagemap

        ' Stops on the last item, where index > count - 2, for example index 2 of 3.
        If (LBImagemaps.SelectedIndex > LBImagemaps.Items.Count - 2) Then Exit Sub
        If SaveImageMap() = False Then Exit Sub

        nFirst = LBImagemaps.SelectedIndex
        imapFirst = CType(m_aryImagemaps(nFirst), MFImagemap)
        imapSecond = CType(m_aryImagemaps(nFirst + 1), MFImagemap)
        m_aryImagemaps(nFirst) = imapSecond
        m_aryImagemaps(nFirst + 1) = imapFirst

        LoadImagemapList()
        m_bIgnoreIMChange = True
        LBImagemaps.SelectedIndex = nFirst + 1
        m_nSelectedIM = nFirst + 1
        UpdateIMControls()
    End Sub

    Private Sub m_dtDatamap_RowDeleted(ByVal sender As System.Object, ByVal e As System.Data.DataRowChangeEventArgs) Handles m_dtDatamap.RowDeleted
        'Accept the deletion right away so the datatable doesn't report being modified
        '  when it really isn't (until the user makes another change).
        m_dtDatamap.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Opens the help topic for the active tab. On the first tab the anchor depends on the datapath
    ''' type, and types without their own case open the top of the page. Tab indexes other than 0 to
    ''' 2 open nothing.
    ''' </summary>
    Public Sub ShowHelp()
        Select Case TabControl1.SelectedIndex
            Case 0 'Datapath
                Select Case GetDatapathType()
                    Case MFDatapath.DPType.CSV
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_csv")
                    Case MFDatapath.DPType.XML
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_xml")
                    Case MFDatapath.DPType.ODBC
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_odbc")
                    Case MFDatapath.DPType.Image
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_image")
                    Case MFDatapath.DPType.SendToServer
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_sendtoserver")
                    Case MFDatapath.DPType.Extension
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_extension")
                    ' All four Outlook types share one help anchor.
                    Case MFDatapath.DPType.Outlook_Task, MFDatapath.DPType.Outlook_Mail, MFDatapath.DPType.Outlook_Contact, MFDatapath.DPType.Outlook_Appointment
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_outlook")
                    Case MFDatapath.DPType.MSJet
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_msjet")
                    Case MFDatapath.DPType.Session_Export
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_sessionexport")
                    Case MFDatapath.DPType.InkML
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_inkml")
                    Case MFDatapath.DPType.PDF
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_pdf")
                    Case MFDatapath.DPType.XPath
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_xpath")
                    Case Else
                        Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm")
                End Select
            Case 1 'Datamap
                Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_datamaps")
            ' cbAllFields_CheckedChanged inserts the datamap and imagemap tabs back at indexes 1
            ' and 2, which keeps these cases lined up.
            Case 2 'Imagemap
                Help.ShowHelp(Me, Globals.GetHelpFile(), HelpNavigator.Topic, "fc_datapaths.htm#fcdp_imagemaps")
        End Select
    End Sub

    ''' <summary>
    ''' Replaces the Unicode hyphen, non-breaking hyphen, en dash, em dash, horizontal bar and minus
    ''' sign with the ASCII hyphen-minus. Text is assigned only when something was replaced; that
    ''' assignment re-raises this handler, which then has nothing left to replace.
    ''' </summary>
    Private Sub TBDPDatabase_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBDPDatabase.TextChanged
        Dim s As String = TBDPDatabase.Text
        s = Replace(s, "‐", "-")
        s = Replace(s, "‑", "-")
        s = Replace(s, "–", "-")
        s = Replace(s, "—", "-")
        s = Replace(s, "―", "-")
        s = Replace(s, "−", "-")
        If s <> TBDPDatabase.Text Then TBDPDatabase.Text = s
    End Sub

    ''' <summary>
    ''' Only acts when the control becomes visible in picklist mode. With datapaths present, the
    ''' edit buttons are hidden and the first datapath is selected and loaded; with none, the
    ''' buttons are shown enabled so the user can create one.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Not Visible Then Exit Sub

        If (m_bPicklistMode) Then
            If (LBDatapaths.Items.Count > 0) Then
                BtnDPAddNew.Visible = False
                BtnDPDelete.Visible = False
                BtnDPUp.Visible = False
                BtnDPDown.Visible = False
                ' The flag is set before the selection is changed, and the controls are then
                ' updated and loaded directly here.
                m_bIgnoreDPChange = True
                LBDatapaths.SelectedIndex = 0
                UpdateDPControls()
                LoadSelectedDatapath()
            Else
                BtnDPAddNew.Visible = True
                BtnDPAddNew.Enabled = True
                BtnDPDelete.Visible = True
                BtnDPDelete.Enabled = True
                BtnDPUp.Visible = True
                BtnDPUp.Enabled = True
                BtnDPDown.Visible = True
                BtnDPDown.Enabled = True
            End If
        End If
    End Sub

    Private Sub m_dtDatamap_ColumnChanged(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs) Handles m_dtDatamap.ColumnChanged
        ' Only for edits to column 0 while the MSJet datapath type is selected: a value starting
        ' with "MF:" fills columns 3 and 4 with the localized text type and "255".
        If (e.Column.Ordinal = 0) AndAlso (CBDPType.SelectedIndex = _xTypesToIndices("DPType_MSJet")) Then
            Dim s As String
            With e.Row
                s = .Item(0).ToString()
                If s.StartsWith("MF:") Then
                    ' Writing columns 3 and 4 raises this handler again, but their ordinals are
                    ' not 0, so it does nothing more.
                    .Item(3) = Globals.rm.GetString("DMType_Text")
                    .Item(4) = "255"
                End If
            End With
        End If
    End Sub

    Private Sub TBPDFPageRange_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBPDFPageRange.TextChanged
        'Only allow digits, commas, hyphens, and, if first, an asterisk
        Dim xStart As Integer = TBPDFPageRange.SelectionStart
        Dim xLen As Integer = TBPDFPageRange.SelectionLength
        Dim strTyped As String
        strTyped = TBPDFPageRange.Text
        Dim strCleaned As String

        ' Example: "*5" becomes "*", "1-3*" becomes "1-3", "1,,2" becomes "1,2", and "-,3" first
        ' becomes "-3" and then "3". A lone "*" remains, because the no-asterisk-after-a-range
        ' rule needs at least one character before the asterisk.
        strCleaned = System.Text.RegularExpressions.Regex.Replace(strTyped, "[^\d\-\,\*]", "") 'Remove anything but digits, commas, hyphens, and asterisks
        strCleaned = System.Text.RegularExpressions.Regex.Replace(strCleaned, "^\*.+", "*") 'An asterisk at the beginning stands alone
        strCleaned = System.Text.RegularExpressions.Regex.Replace(strCleaned, "^(.+)\*.*", "$1") 'No asterisk after a range
        strCleaned = System.Text.RegularExpressions.Regex.Replace(strCleaned, "([,\-])[,\-]+", "$1") 'No duplicate commas/hyphens
        strCleaned = System.Text.RegularExpressions.Regex.Replace(strCleaned, "^[,\-]+", "") 'No commas/hyphens at beginning

        If (strCleaned <> strTyped) Then
            ' nRemove is the total number of characters dropped. It shrinks a user selection that
            ' is longer than nRemove, or moves the caret back when nothing is selected; for
            ' example, typing "12a" with the caret at 3 gives "12" with the caret at 2.
            Dim nRemove As Integer = strTyped.Length - strCleaned.Length
            ' Setting Text raises this handler again, and the cleaned text then normally passes
            ' through unchanged.
            TBPDFPageRange.Text = strCleaned
            If (xLen > 0) Then 'Something was selected by the user; maybe we need to resize our selection.
                If (xLen > nRemove) Then
                    xLen -= nRemove
                End If
            Else
                If (xStart > nRemove) Then
                    xStart -= nRemove
                End If
            End If
            TBPDFPageRange.SelectionStart = xStart
            TBPDFPageRange.SelectionLength = xLen
        End If
    End Sub


    ''' <summary>
    ''' Enables or disables every non-label control placed directly on a tab page; controls inside
    ''' containers follow their container. Only pages currently in TabControl1 are covered, so the
    ''' datamap and imagemap pages are skipped while they are removed.
    ''' </summary>
    Private Sub EnableDatapathControls(ByVal bEnable As Boolean)
        For Each tabpg As TabPage In TabControl1.TabPages
            For Each ctl As Control In tabpg.Controls
                If (TypeOf (ctl) Is Label) Then Continue For
                ctl.Enabled = bEnable
            Next
        Next
    End Sub

    ''' <summary>
    ''' With all fields chosen, the subforms option becomes available and the datamap and imagemap
    ''' tabs are removed. Clearing the choice unchecks and disables subforms and puts the tabs back.
    ''' </summary>
    Private Sub cbAllFields_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAllFields.CheckedChanged
        If cbAllFields.Checked Then
            cbSubforms.Enabled = True
            'Remove the datamapping tab, if necessary.
            TabControl1.TabPages.Remove(TPDatamap)
            TabControl1.TabPages.Remove(TPImagemap)
        Else
            cbSubforms.Enabled = False
            cbSubforms.Checked = False
            ' The imagemap page is inserted at 1 first, and the datamap page is then inserted at 1
            ' ahead of it, which restores the order datapath, datamap, imagemap.
            If Not TabControl1.Contains(TPImagemap) Then TabControl1.TabPages.Insert(1, TPImagemap)
            If Not TabControl1.Contains(TPDatamap) Then TabControl1.TabPages.Insert(1, TPDatamap)
        End If
    End Sub

    ''' <summary>
    ''' Sets the field column headers and the imagemap field label from the branded product-family
    ''' string followed by " Field", then applies licence limits.
    ''' </summary>
    Private Sub UCDatapath_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Brandification
        DGCSMiField1.HeaderText = Globals.rm.GetBrandedString("ProductFamily") & " Field"
        DGCSMiField1p.HeaderText = Globals.rm.GetBrandedString("ProductFamily") & " Field"
        DGCSMiField2.HeaderText = Globals.rm.GetBrandedString("ProductFamily") & " Field"
        DGCSMiField2p.HeaderText = Globals.rm.GetBrandedString("ProductFamily") & " Field"
        DGCSMiField3.HeaderText = Globals.rm.GetBrandedString("ProductFamily") & " Field"
        LBIMMiField.Text = Globals.rm.GetBrandedString("ProductFamily") & " Field"

        DisableFeatures()
    End Sub

    ''' <summary>
    ''' At the Basic licence level the scope label and combo are disabled; other levels leave them
    ''' as they are.
    ''' </summary>
    Private Sub DisableFeatures()
        Select Case Globals.FeatureLevel
            Case LicenseLevel.Basic
                LBDPScope.Enabled = False
                CBDPScope.Enabled = False
            Case Else
        End Select
    End Sub

End Class
