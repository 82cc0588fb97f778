' Partial form class that drives the drawing control (PDCtl) and the field list tree. It handles
' font, shadow and text edit menus, printing, zoom and page navigation, and renaming and selecting
' pages and controls. The custom colour list round-trips between m_form.DPrefs and PDCtl around
' each colour dialog. Printing relies on m_nCurrPrintPage, a counter shared by QueryPageSettings
' (which loads the page into m_scratchPD) and PrintPage (which renders it). The tree's page nodes
' carry their page index in Tag and its control nodes carry the MFFormControl, so the selection
' handlers can map between the tree and the drawing.
Partial Public Class FormView
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the colon-separated string PDCtl expects, with exactly 16 entries. Slots beyond the
    ''' stored list are padded with white; for example, with 2 stored colours, entries 2 to 15 are
    ''' White.ToArgb, giving 16 values and 15 colons.
    ''' </summary>
    Private Sub LoadCustomColors()
        Dim mystr As String = ""
        For i As Integer = 0 To 15
            Dim xclr As Integer
            If i > m_form.DPrefs.CustomColors.Count - 1 Then
                xclr = Drawing.Color.White.ToArgb
            Else
                xclr = CInt(m_form.DPrefs.CustomColors(i))
            End If
            mystr = mystr & xclr.ToString
            If i < 15 Then
                mystr = mystr & ":"
            End If
        Next
        PDCtl.CustomColors = mystr
    End Sub

    ''' <summary>
    ''' Replaces the stored preferences with whatever PDCtl holds after a dialog. An empty or
    ''' non-numeric segment makes Integer.Parse throw.
    ''' </summary>
    Private Sub SaveCustomColors()
        Dim mystr As String = PDCtl.CustomColors
        Dim i As Integer = 0
        Dim Str As String
        m_form.DPrefs.CustomColors.Clear()
        For Each Str In mystr.Split(":")
            m_form.DPrefs.CustomColors.Add(Integer.Parse(Str))
            i = i + 1
        Next Str
    End Sub
    Private Sub MnuItmEditFont_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuItmEditFont.Activate
        If IsFormPageEditLocked(True) Then Exit Sub
        ' Colours are pushed into the control before the dialog and read back after it, so custom
        ' colours picked in the dialog persist in DPrefs.
        LoadCustomColors()
        PDCtl.FontDlg()
        SaveCustomColors()
    End Sub

    Private Sub MnuItmShadow_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuItmShadow.Activate
        If IsFormPageEditLocked(True) Then Exit Sub
        LoadCustomColors()
        PDCtl.ShadowDlg()
        SaveCustomColors()
    End Sub

    Private Sub MnuItmEditText_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuItmEditText.Activate
        If IsFormPageEditLocked(True) Then Exit Sub

        Dim xshp As POLARDRAW20Lib.Shape
        With PDCtl
            ' Only the first selected shape is examined (ShapeRange is 1-based), and a selection
            ' must exist.
            xshp = CType(.ActivePage.Selection.ShapeRange.Item(1), POLARDRAW20Lib.Shape)
        End With
        With xshp
            ' Group items get the plain text editor; every other shape type gets the rich text
            ' editor.
            If .Type = POLARDRAW20Lib.SHAPETYPE.polShapeGroupItem Then
                EditPlainText()
                Exit Sub
            Else
                EditRichText()
            End If
        End With
    End Sub

#Region "Printing"
    ''' <summary>
    ''' Index arguments passed to GetDeviceCaps to read the printer's physical page size and the
    ''' offset of its printable area.
    ''' </summary>
    Private Const PHYSICALWIDTH As Integer = 110
    Private Const PHYSICALHEIGHT As Integer = 111
    Private Const PHYSICALOFFSETX As Integer = 112
    Private Const PHYSICALOFFSETY As Integer = 113

    ''' <summary>
    ''' Returns the printable-area offsets and size in twips (1440 per inch), plus the device dpi.
    ''' For example, HORZRES 4800 over HORZSIZE 203.2 mm (8 in) gives 600 dpi; a PHYSICALOFFSETX of
    ''' 100 pixels then gives Left = 100 / 600 * 1440 = 240.
    ''' </summary>
    Public Sub GetHardMargins(ByVal hDC As IntPtr, ByRef Left As Integer, ByRef Top As Integer, ByRef Right As Integer, ByRef Bottom As Integer, ByRef xdpi As Integer, ByRef ydpi As Integer)
        Dim physOffsetX As Single
        Dim physOffsetY As Single
        Dim physWidth As Single
        Dim physHeight As Single
        Dim fPageWidthIn, fPageHeightIn As Single
        Dim xres, yres As Single

        Try
            physOffsetX = Convert.ToSingle(GetDeviceCaps(hDC, PHYSICALOFFSETX))
            physOffsetY = Convert.ToSingle(GetDeviceCaps(hDC, PHYSICALOFFSETY))
            physWidth = Convert.ToSingle(GetDeviceCaps(hDC, PHYSICALWIDTH))
            physHeight = Convert.ToSingle(GetDeviceCaps(hDC, PHYSICALHEIGHT))

            '' get the total details fromt he device cpas to calculate the scaling to 14.4
            '' has to be cast as single otherwise we get a integer divide bug!
            xres = Convert.ToSingle(GetDeviceCaps(hDC, HORZRES))
            yres = Convert.ToSingle(GetDeviceCaps(hDC, VERTRES))
            fPageWidthIn = Convert.ToSingle(GetDeviceCaps(hDC, HORZSIZE)) / 25.4F
            fPageHeightIn = Convert.ToSingle(GetDeviceCaps(hDC, VERTSIZE)) / 25.4F
        Catch ex As Exception ' no gdi32 GetDeviceCaps off Windows: no hard margins, dpi of the DC's Graphics
            Dim gDC As Graphics = Graphics.FromHdc(hDC)
            ' On this path the physical offsets stay at zero, so Left and Top come out zero and
            ' Right and Bottom are one inch from them.
            xres = gDC.DpiX : yres = gDC.DpiY : fPageWidthIn = 1 : fPageHeightIn = 1
            GC.SuppressFinalize(gDC) ' libgdiplus may hand back the printing Graphics itself, which its owner frees
        End Try
        xdpi = Math.Ceiling(xres / fPageWidthIn)
        ydpi = Math.Ceiling(yres / fPageHeightIn)
        ' Computed dpi within half a percent of a common printer resolution is snapped to it; for
        ' example, 598 falls between 597 and 603, so it becomes 600.
        Dim commondpi() As Integer = {300, 600, 1200}
        For Each dpivalue As Integer In commondpi
            If xdpi > 0.995 * dpivalue And xdpi < (dpivalue * 1.005) Then
                xdpi = dpivalue
            End If
            If ydpi > 0.995 * dpivalue And ydpi < (dpivalue * 1.005) Then
                ydpi = dpivalue
            End If
        Next
        ' Integer targets take the rounded Single results.
        Left = physOffsetX / (xres / fPageWidthIn) * 1440
        Top = physOffsetY / (yres / fPageHeightIn) * 1440
        Bottom = Top + (fPageHeightIn * 1440)
        Right = Left + (fPageWidthIn * 1440)
    End Sub

    ''' <summary>
    ''' Converts the print settings into zero-based page indices for the page currently being
    ''' printed. For example, SomePages 3 to 5 gives startpage 2 and endpage 4; with
    ''' m_nCurrPrintPage at 1, currpage is 3 and rempages is 1.
    ''' </summary>
    Private Sub GetPrintRange(ByRef startpage As Integer, ByRef endpage As Integer, ByRef currpage As Integer, ByRef rempages As Integer)
        If _PrintPageList Is Nothing Then
            Select Case m_PrintDoc.PrinterSettings.PrintRange
                Case Printing.PrintRange.AllPages
                    startpage = 0
                    endpage = m_form.PageCount - 1
                Case Printing.PrintRange.SomePages
                    startpage = m_PrintDoc.PrinterSettings.FromPage - 1
                    endpage = m_PrintDoc.PrinterSettings.ToPage - 1
                Case Printing.PrintRange.Selection
                    startpage = m_form.PageNum
                    endpage = m_form.PageNum
            End Select
            currpage = startpage + m_nCurrPrintPage
            rempages = endpage - currpage
        Else
            startpage = 0
            endpage = _PrintPageList.Count - 1
            currpage = _PrintPageList(m_nCurrPrintPage) - 1
            rempages = endpage - m_nCurrPrintPage

        End If
    End Sub

    ''' <summary>
    ''' Runs after QueryPageSettings for the same page, so GetPrintRange yields the same currpage
    ''' and m_scratchPD already holds that page.
    ''' </summary>
    Private Sub m_PrintDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles m_PrintDoc.PrintPage
        Dim g As System.Drawing.Graphics = e.Graphics

        Dim currpage As Integer
        Dim rempages As Integer
        Dim startpage As Integer
        Dim endpage As Integer
        Dim hDC As System.IntPtr = g.GetHdc()
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then g.ReleaseHdc(hDC) ' libgdiplus: a printing Graphics is its own DC, unusable until released
        Dim Left As Integer
        Dim Top As Integer
        Dim Right As Integer
        Dim Bottom As Integer
        Dim xdpi As Integer
        Dim ydpi As Integer
        GetHardMargins(hDC, Left, Top, Right, Bottom, xdpi, ydpi)
        GetPrintRange(startpage, endpage, currpage, rempages)

        '' Draw page

        If Not m_bPrintPreview Then
            If m_scratchPD.ActivePage.Shapes.Count > 0 Then
                m_scratchPD.ActivePage.Shapes.SelectAll()
                ' Shifts the drawing up and left by the hard margins so that drawing coordinates
                ' line up with the printer's printable-area origin; preview output is not shifted.
                m_scratchPD.ActivePage.Selection.ShapeRange.Move(-Left, -Top)
            End If
        End If
        If m_bPrintFormBackground Then
            ' Rendering is enabled only for the duration of PrintToHDC, then switched off again.
            m_scratchPD.EnableRendering = True
            m_scratchPD.PrintToHDC(hDC.ToInt64, xdpi)
            m_scratchPD.EnableRendering = False
        End If
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then g.ReleaseHdc(hDC)

        ' Advances the shared counter while pages remain. On the last page it resets the counter
        ' to 0 and clears the status panel, so the next print job starts from the beginning.
        If rempages > 0 Then
            e.HasMorePages = True
            m_nCurrPrintPage += 1

        Else
            StatusBar1.Panels(4).Text = ""
            e.HasMorePages = False
            m_nCurrPrintPage = 0
        End If
    End Sub

    ''' <summary>
    ''' Loads the page about to print into m_scratchPD and chooses paper that matches its size
    ''' before PrintPage runs.
    ''' </summary>
    Private Sub m_PrintDoc_QueryPageSettings(ByVal sender As Object, ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs) Handles m_PrintDoc.QueryPageSettings
        Dim currpage As Integer
        Dim rempages As Integer
        Dim startpage As Integer
        Dim endpage As Integer

        GetPrintRange(startpage, endpage, currpage, rempages)
        StatusBar1.Panels(4).Text = String.Format(rm.GetString("Printing_Page"), currpage + 1)

        Dim xPage As MFFormPage = m_form.Pages(currpage)

        ' If loading fails, the handler exits before touching the page settings, so the previous
        ' paper and orientation apply.
        If Not xPage.LoadVectorRepresentation(m_scratchPD) Then
            MFDMsgBox(String.Format(rm.GetString("Err_PrintLoadPD"), currpage), vbOKOnly)
            Exit Sub
        End If
        Dim bpagesize As Boolean = False
        Dim xpsize As Printing.PaperSize
        For i As Int16 = 0 To e.PageSettings.PrinterSettings.PaperSizes.Count - 1
            xpsize = e.PageSettings.PrinterSettings.PaperSizes.Item(i)
            LogLine("Comparing " & xpsize.PaperName & " (" & xpsize.Width & "," & _
                                xpsize.Height & ") against drawing size: (" & m_scratchPD.ActivePage.Width / 14.4 & "," & _
                                m_scratchPD.ActivePage.Height / 14.4 & ")")
            ' PaperSize dimensions are in hundredths of an inch; the drawing size divided by 14.4
            ' and rounded is compared with them. For example, a width of 12240 gives 850. The
            ' first paper size matching both width and height wins.
            If xpsize.Width = Math.Round(m_scratchPD.ActivePage.Width / 14.4) And xpsize.Height = Math.Round(m_scratchPD.ActivePage.Height / 14.4) Then
                e.PageSettings.PaperSize = xpsize
                bpagesize = True
                Exit For
            End If

        Next
        If bpagesize = False Then
            ' When no printer paper matches, a custom size with the drawing's dimensions is used.
            Dim mysize As New Printing.PaperSize("custom size", m_scratchPD.ActivePage.Width / 14.4, _
                                                                m_scratchPD.ActivePage.Height / 14.4)
            e.PageSettings.PaperSize = mysize
        End If
        e.PageSettings.Landscape = m_scratchPD.ActivePage.Landscape

    End Sub

#End Region

#Region "Page/Zoom Navigation"
    Private Sub PageComboBox_SelectionIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageComboBox.SelectedIndexChanged
        ' Acts only on a real page change. After a successful GotoPage, the tree selection is
        ' resynchronised to the drawing.
        If PageComboBox.SelectedIndex <> m_form.PageNum Then
            If Not GotoPage(PageComboBox.SelectedIndex, False) Then
                MFDMsgBox(rm.GetString("Err_GotoPageLoadPD"), vbOKOnly)
                Exit Sub
            End If
            UpdateFieldListSelection()
        End If
    End Sub


    Private Sub ZoomComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ZoomComboBox.KeyPress
        ' Only digits, backspace and Enter reach the combo box; every other key is swallowed.
        If Not (Char.IsDigit(e.KeyChar) Or e.KeyChar = Microsoft.VisualBasic.ChrW(8) Or e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter)) Then
            e.Handled = True
        End If
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
            ZoomComboBox.Text = ZoomComboBox.Text.Replace("%", "")
            ' Empty text becomes 10. Unparsable text falls back to 100, and the result is clamped
            ' to 10..1600; for example, 2000 becomes 1600.
            If ZoomComboBox.Text = "" Then
                ZoomComboBox.Text = "10"
            End If

            Dim nZoom As Integer = 100
            Try
                nZoom = CInt(ZoomComboBox.Text)
            Catch ex As Exception
                'nZoom is already set to 100
            End Try

            If nZoom < 10 Then
                nZoom = 10
            End If
            If nZoom > 1600 Then
                nZoom = 1600
            End If

            PDCtl.EnableRendering = False
            ' The view is fitted to the page with rendering suspended, then the chosen zoom is
            ' applied on top of it.
            PDCtl.ActiveWindow.FitTo(POLARDRAW20Lib.polFitType.polFitPage)
            PDCtl.EnableRendering = True
            m_zoom = nZoom
            PDCtl.Zoom = CInt(m_zoom)
            UpdateStatusBar()
            PDCtl.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs once, 50 ms after scheduling: it stops the timer, restores the combo text to the
    ''' current zoom with a percent sign, and detaches itself.
    ''' </summary>
    Private Sub SetZoomComboBoxText(ByVal myObject As Object, ByVal myEventArgs As EventArgs) Handles m_timer.Tick

        m_timer.Stop()
        ZoomComboBox.Text = m_zoom & " " & "%"
        RemoveHandler m_timer.Tick, AddressOf SetZoomComboBoxText

    End Sub
  

    Private Sub ZoomComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomComboBox.SelectedIndexChanged
        Select Case ZoomComboBox.SelectedIndex
            Case -2

            ' No list item is selected, so the displayed text is rewritten to the current zoom
            ' after a short timer delay rather than inside this event.
            Case -1
                AddHandler m_timer.Tick, AddressOf SetZoomComboBoxText
                m_timer.Interval = 50
                m_timer.Start()
            ' Indices 16 to 18 are the fit modes; any other index looks up a fixed level in
            ' m_zoomLevels.
            Case 16
                FitToWindow()
                PDCtl.Focus()
            Case 17
                FitToWidth()
                PDCtl.Focus()
            Case 18
                FitToHeight()
                PDCtl.Focus()
            Case Else
                PDCtl.EnableRendering = False
                PDCtl.ActiveWindow.FitTo(POLARDRAW20Lib.polFitType.polFitPage)
                PDCtl.EnableRendering = True
                m_zoom = m_zoomLevels(ZoomComboBox.SelectedIndex)
                PDCtl.Zoom = CInt(m_zoom)
                UpdateStatusBar()
                PDCtl.Focus()
        End Select

    End Sub
#End Region

#Region "Field List Helpers"

    ''' <summary>
    ''' Searches only control nodes under page nodes; the first node whose text matches is renamed
    ''' and selected. If none matches, nothing changes.
    ''' </summary>
    Private Sub ReplaceFieldName(ByVal xoldname As String, ByVal xnewname As String)
        Dim I As Integer
        Dim J As Integer
        Dim node1 As TreeNode
        Dim node2 As TreeNode
        For I = 0 To FieldList.Nodes.Count - 1
            node1 = FieldList.Nodes(I)
            For J = 0 To node1.Nodes.Count - 1
                node2 = node1.Nodes(J)
                If node2.Text = xoldname Then
                    node2.Text = xnewname
                    FieldList.SelectedNode = node2
                    Exit Sub
                End If
            Next
        Next
    End Sub
#End Region

#Region "Field List"

    Public Sub RefreshFieldList(Optional ByVal selectedControl As MFFormControl = Nothing)
        Dim i As Integer
        Dim j As Integer
        Dim selectedtag As Object = Nothing
        ' The selected tag is captured before the freeze check; while the list is frozen, the tree
        ' is left untouched and the dirty flag stays set.
        If Not FieldList.SelectedNode Is Nothing Then
            selectedtag = FieldList.SelectedNode.Tag
        End If

        If m_bFreezeFieldList Then Exit Sub

        Dim xNodeList As New List(Of Integer)
        Dim xNode As TreeNode
        For Each xNode In FieldList.Nodes
            If xNode.IsExpanded Then
                ' Page node tags are page indices, so the expanded pages can be re-expanded by
                ' index after the rebuild.
                xNodeList.Add(xNode.Tag)
            End If
        Next

        FieldList.BeginUpdate()
        FieldList.Nodes.Clear()

        Dim currpage As MFFormPage
        Dim currpagenode As TreeNode
        Dim xpagenum As Integer
        Dim nodename As String
        Dim itm As MFFormControl
        Dim itmnode As TreeNode
        For i = 0 To m_form.Pages.Count - 1

            currpage = CType(m_form.Pages(i), MFFormPage)
            xpagenum = i + 1
            nodename = rm.GetString("Page") & " " & xpagenum & " (" & currpage.Name & ")"
            currpagenode = FieldList.Nodes.Add(nodename)
            ' Page nodes keep their zero-based index in Tag; control nodes keep the MFFormControl
            ' object. The selection and edit handlers rely on this.
            currpagenode.Tag = CObj(i)
            currpagenode.ImageIndex = 20
            currpagenode.SelectedImageIndex = currpagenode.ImageIndex

            For j = 0 To currpage.ControlList.Count - 1
                itm = CType(currpage.ControlList(j), MFFormControl)
                itmnode = currpagenode.Nodes.Add(itm.Name)
                itmnode.Tag = itm
                ' An explicit selectedControl takes priority and also expands its page. Otherwise
                ' the previously selected control is reselected by reference.
                If Not selectedControl Is Nothing Then
                    If selectedControl Is itm Then
                        FieldList.SelectedNode = itmnode
                        currpagenode.Expand()
                    End If
                ElseIf Not selectedtag Is Nothing Then
                    If selectedtag Is itm Then
                        FieldList.SelectedNode = itmnode
                    End If
                End If
                itmnode.ImageIndex = itm.IconIndex
                itmnode.SelectedImageIndex = itmnode.ImageIndex
            Next
            If xNodeList.Contains(i) Then
                currpagenode.Expand()
            End If
        Next

        FieldList.EndUpdate()

        If Not FieldList.SelectedNode Is Nothing Then
            FieldList.SelectedNode.EnsureVisible()
        Else
            ' With no selection, the first page node is scrolled into view.
            FieldList.Nodes(0).EnsureVisible()
        End If

        m_bFieldListDirty = False
    End Sub
    ''' <summary>
    ''' Mirrors the drawing selection into the tree. For zero or several selected shapes, the
    ''' current page's node is selected; for one managed shape, the control's node is selected.
    ''' </summary>
    Private Sub UpdateFieldListSelection()

        Dim i As Integer
        Dim j As Integer
        Dim xshp As POLARDRAW20Lib.Shape

        FieldList.SelectedNode = Nothing
        Dim selectionCount As Integer = PDCtl.ActivePage.Selection.ShapeRange.Count
        If selectionCount <> 1 Then
            For Each xNode As TreeNode In FieldList.Nodes
                If xNode.Tag = m_form.PageNum Then
                    FieldList.SelectedNode = xNode
                    lastFieldListNode = xNode
                    Exit Sub
                End If
            Next
            Exit Sub
        End If

        xshp = CType(PDCtl.ActivePage.Selection.ShapeRange.Item(1), POLARDRAW20Lib.Shape)
        ' An unmanaged shape leaves the tree with no selection.
        If xshp.Managed = False Then Exit Sub

        Dim itm As MFFormControl
        ' m_shapeToControl holds one Hashtable per page, mapping shape ID to its control. The
        ' matching node is then found by object reference.
        itm = CType(CType(m_shapeToControl(m_form.PageNum), System.Collections.Hashtable)(xshp.ID), MFFormControl)

        Dim currpagenode As TreeNode
        Dim nodeitm As MFFormControl

        For i = 0 To FieldList.Nodes.Count - 1
            currpagenode = FieldList.Nodes(i)
            For j = 0 To currpagenode.Nodes.Count - 1
                nodeitm = CType(currpagenode.Nodes(j).Tag, MFFormControl)
                If nodeitm Is itm Then
                    FieldList.SelectedNode = currpagenode.Nodes(j)
                    Exit Sub
                End If
            Next
        Next

    End Sub

#Region "Field List Edit"

    Private Sub FieldList_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles FieldList.KeyPress
        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Enter) Then
            ' Enter opens QuickEdit, and marking the key handled keeps the TreeView from
            ' processing it further.
            QuickEdit()
            e.Handled = True
        End If
    End Sub

    Private Sub FieldList_StartEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles FieldList.BeforeLabelEdit
        Dim mainfrm As MainForm
        mainfrm = CType(Me.Parent.Parent, MainForm)
        ' Removes the Delete shortcut while a label is being edited, so the Delete key acts in the
        ' editor rather than on the Delete menu. AfterLabelEdit, or a cancel here, restores it.
        mainfrm.MnuItmEditDelete.Shortcut = Shortcut.None

        ' This is called when befginrenaming is initiated
        If m_form.FormLock.IsLocked Then
            ' On a locked form whose page lock forbids editing, the edit is cancelled and the
            ' shortcut is restored at once.
            If m_formPage.FormLock_LockEdit Then
                mainfrm.MnuItmEditDelete.Shortcut = Shortcut.Del
                e.CancelEdit = True
                Exit Sub
            End If
        End If
    End Sub

    Private Sub FieldList_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldList.DoubleClick
        Dim MyNode As TreeNode = FieldList.SelectedNode
        ' This flag tells the following MouseUp to skip its own handling.
        bFieldList_DoubleClick = True
        If MyNode Is Nothing Then Exit Sub

        If MyNode.Parent Is Nothing Then
            Dim currpage As MFFormPage = CType(m_form.Pages(MyNode.Tag), MFFormPage)
            ' Restores the full "Page n (name)" text, which MouseUp may have reduced to the bare
            ' name.
            MyNode.Text = rm.GetString("Page") & " " & MyNode.Tag + 1 & " (" & currpage.Name & ")"
        Else
            Dim ctrl As MFFormControl = CType(MyNode.Tag, MFFormControl)
            Dim bcanceledit As Boolean = False
            ' The page lock is checked first; the control lock is checked only if the page is not
            ' locked. The result is passed on so the properties can open read-only.
            bcanceledit = IsFormPageEditLocked(True)
            If bcanceledit = False Then
                bcanceledit = IsFormControlEditLocked(True)
            End If

            If PDCtl.ActivePage.Selection.ShapeRange.Count = 1 Then
                Dim xshp As POLARDRAW20Lib.Shape
                xshp = CType(PDCtl.ActivePage.Selection.ShapeRange.Item(1), POLARDRAW20Lib.Shape)
                ' The second argument tells ChangeShapeProperties whether this control's shape is
                ' the single shape selected in the drawing.
                If xshp.ID = ctrl.ShapeID Then
                    ChangeShapeProperties(ctrl, True, False, bcanceledit)
                Else
                    ChangeShapeProperties(ctrl, False, False, bcanceledit)
                End If
            Else
                ChangeShapeProperties(ctrl, False, False, bcanceledit)
            End If
        End If


    End Sub

    Private Sub FieldList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldList.Click
        Dim mynode As TreeNode = FieldList.SelectedNode
        If mynode Is Nothing Then
            Exit Sub
        End If

        If mynode.Parent Is Nothing Then
            Dim currpage As MFFormPage = CType(m_form.Pages(mynode.Tag), MFFormPage)
            ' A click on a page node restores its full label text.
            mynode.Text = rm.GetString("Page") & " " & mynode.Tag + 1 & " (" & currpage.Name & ")"
        Else
            If m_lastClickNode Is Nothing Then
                Exit Sub
            End If

            ' m_lastClickNode is cleared once a control node click has consumed it.
            m_lastClickNode = Nothing
        End If

    End Sub
    Private Sub FieldList_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FieldList.MouseUp
        Static bExpanded As Boolean
        Dim myNode As TreeNode = FieldList.GetNodeAt(e.X, e.Y)
        If myNode Is Nothing Then Exit Sub

        If bFieldList_DoubleClick = True Then
            bFieldList_DoubleClick = False
            Exit Sub
        End If

        ' A second left click on the already-selected page node, to the right of its left edge,
        ' swaps its text for the bare page name so that a label edit starts from just the name. A
        ' right click there leaves lastFieldListNode unchanged.
        If lastFieldListNode Is myNode Then
            If lastFieldListNode.Parent Is Nothing Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    If e.X > myNode.Bounds.Location.X Then
                        Dim xpage As MFFormPage = CType(m_form.Pages(lastFieldListNode.Tag), MFFormPage)
                        lastFieldListNode.Text = xpage.Name
                    End If
                Else
                    Exit Sub
                End If
            End If
        End If

        bExpanded = myNode.IsExpanded
        lastFieldListNode = myNode

    End Sub

    Private Sub FieldList_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles FieldList.AfterLabelEdit
        Dim mainfrm As MainForm
        mainfrm = CType(Me.Parent.Parent, MainForm)
        mainfrm.MnuItmEditDelete.Shortcut = Shortcut.Del


        If Not e.Node.Parent Is Nothing Then
            Dim xctrl As MFFormControl = CType(e.Node.Tag, MFFormControl)


            If e.Label Is Nothing Then
                ''user hasnt changed label
            Else
                If xctrl.Name <> e.Label Then

                    Dim xoldname As String = xctrl.Name
                    ' The new name is made unique before it is stored. CancelEdit stops the
                    ' TreeView from applying the typed label, so the node shows the stored name
                    ' instead.
                    xctrl.Name = FindUniqueName(e.Label)
                    e.CancelEdit = True
                    e.Node.Text = xctrl.Name


                    ' The name hash is rebuilt after the rename; validation rules and datapaths
                    ' then receive the old name so references to it can follow the control.
                    RebuildNameHash()

                    UpdateValidationRules(xoldname, xctrl)
                    UpdateDatapaths(xoldname, xctrl)

                End If

            End If
        Else
            Dim xpage As MFFormPage = CType(m_form.Pages(e.Node.Tag), MFFormPage)

            If e.Label Is Nothing Then
                ''user hasnt changed label
            ElseIf e.Label = "" Then
            Else
                If e.Label <> e.Node.Text Then
                    xpage.Name = m_form.GetUniquePageName(e.Label)
                End If
            End If

            Dim mypagenum As Integer = e.Node.Tag + 1
            Dim nodename As String = rm.GetString("Page") & " " & mypagenum & " (" & xpage.Name & ")"
            ' Whether renamed or not, the page node is redrawn in its "Page n (name)" form instead
            ' of the raw label.
            e.CancelEdit = True
            e.Node.Text = nodename

        End If


    End Sub

    Private Sub FieldList_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles FieldList.AfterSelect
        ' Only selections made by mouse or keyboard act here, so selections set in code by
        ' RefreshFieldList or UpdateFieldListSelection do not move the drawing.
        If e.Action = TreeViewAction.ByMouse Or e.Action = TreeViewAction.ByKeyboard Then
            Dim xpagenum As Integer
            Dim mynode As TreeNode = FieldList.SelectedNode

            lastFieldListNode = mynode
            CheckForBrokenGroup()

            If mynode.Parent Is Nothing Then
                xpagenum = CInt(mynode.Tag)
                If xpagenum <> m_form.PageNum Then
                    If Not GotoPage(xpagenum, False) Then
                        MFDMsgBox(rm.GetString("Err_GotoPageLoadPD"), vbOKOnly)
                        Exit Sub
                    End If
                End If
                ' Selecting a page node goes to that page and clears the drawing selection.
                PDCtl.ActivePage.Selection.Clear()
            Else
                xpagenum = CInt(mynode.Parent.Tag)
                If xpagenum <> m_form.PageNum Then
                    If Not GotoPage(xpagenum, False) Then
                        MFDMsgBox(rm.GetString("Err_GotoPageLoadPD"), vbOKOnly)
                        Exit Sub
                    End If
                End If

                Dim i As Integer
                Dim xshape As POLARDRAW20Lib.Shape
                Dim xctrl As MFFormControl = CType(mynode.Tag, MFFormControl)
                For i = 1 To PDCtl.ActivePage.Shapes.Count

                    xshape = PDCtl.ActivePage.Shapes.Item(i)
                    If xshape.ID = xctrl.ShapeID Then
                        Exit For
                    End If
                    ' xshape is reset on every miss, so it is Nothing after the loop only when no
                    ' shape has the control's ID; in that case nothing is selected.
                    xshape = Nothing
                Next
                If xshape Is Nothing Then Exit Sub

                ' Rendering is suspended while the selection is replaced, then the page is drawn
                ' once.
                PDCtl.EnableRendering = False

                PDCtl.ActivePage.Selection.Clear()
                xshape.AddToSelection()

                PDCtl.EnableRendering = True
                PDCtl.Render()
            End If
        End If


    End Sub


#End Region

#End Region

End Class
