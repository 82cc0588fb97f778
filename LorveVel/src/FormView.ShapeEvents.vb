Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports TalroVel.ElroVel.ElroVelComponent
Imports TalroVel.ElroVel.CDISC
Imports POLARDRAW20Lib

Partial Public Class FormView
    Inherits System.Windows.Forms.Form
    'PDCtl is the POLARDraw control that displays and allows the user to manipulate the layout
    'of the current form page

    ''' <summary>
    ''' Invoked when PDCtl raises the ManagedObjectDeleted event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PDCtls_ManagedObjectDeleted(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_ManagedObjectDeletedEvent)
        Dim xctl As MFFormControl
        Dim dp As DataPalette
        ' m_shapeToControl is keyed first by page number, then by shape ID, so only shapes on the
        ' current page are found.
        xctl = m_shapeToControl(m_form.PageNum).Item(e.lShapeID)
        ' The control is queued by shape ID so ManagedObjectRestored can re-add the same object
        ' when the delete is undone.
        m_delQueue.Item(e.lShapeID) = xctl
        RemoveManagedShape(xctl, e.lShapeID)
        For Each dp In m_form.DataPalettes
            dp.RemoveFormControl(xctl.FormControlID)
        Next
        UpdateDataPaletteWindows()
    End Sub

    Private Sub PDCtls_ManagedObjectPasted(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_ManagedObjectPastedEvent)
        Dim s As String
        Dim utf8buf() As Byte
        Dim stream As MemoryStream
        Dim xctl As MFFormControl
        Dim i As Integer
        Dim j As Integer
        Dim pl As MFPicklist
        Dim dp As MFDatapath
        Dim dm As MFDatamap
        Dim pal As DataPalette
        Dim hClip As Hashtable
        hClip = DirectCast(MdiParent, MainForm).Clipboard
        ' Only shapes whose original ID was put on the shared clipboard are handled; other pasted
        ' shapes are left alone.
        If Not hClip.Contains(e.lOrigShapeID) Then Return
        utf8buf = DirectCast(hClip.Item(e.lOrigShapeID), Byte())
        stream = New MemoryStream(utf8buf)
        ' Deserializing makes a fresh control, so the pasted field shares no state with the one
        ' that was copied.
        xctl = DirectCast(m_binFormatter.Deserialize(stream), MFFormControl)

        ' The old name is kept so the picklist datamaps that pointed at it can be moved to the new
        ' name.
        s = xctl.Name
        xctl.Name = FindUniqueName(xctl.Name)

        ' The clipboard lives on the MDI parent, so the copy may come from another form and must
        ' be bound to this one.
        xctl.SetForm(m_form)

        'if it is a picklist, fix all the datamaps in all the datapaths that refer to it
        If xctl.ShapeType = MFForm.ShapeType.Picklist Then
            pl = CType(xctl, MFPicklist)
            For i = 0 To pl.Datapaths.Count - 1
                dp = CType(pl.Datapaths.Item(i), MFDatapath)
                For j = 0 To dp.Datamaps.Count - 1
                    dm = CType(dp.Datamaps.Item(j), MFDatamap)
                    ' Only the picklist's own datamaps can refer to a control that was just
                    ' created, so the form-level datapaths are not searched.
                    If dm.MiField = s Then
                        dm.MiField = xctl.Name
                    End If
                Next
            Next
        End If

        'don't let locks inherited from the form propogate down to the form control
        xctl.FormLock_LockDelete = False
        xctl.FormLock_LockEdit = False
        xctl.FormLock_LockMove = False
        xctl.FormLock_LockResize = False
        xctl.FormLock_LockTabOrder = False

        AddManagedShape(xctl, e.lNewShapeID)
        ' Palettes get the control back, matching RemoveFormControl when a shape is deleted.
        For Each pal In m_form.DataPalettes
            pal.RestoreFormControl(xctl.FormControlID)
        Next
        UpdateDataPaletteWindows()
    End Sub

    Private Sub PDCtls_ManagedObjectRestored(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_ManagedObjectRestoredEvent)
        Dim xctl As MFFormControl
        Dim dp As DataPalette
        ' This relies on ManagedObjectDeleted having queued the control under this same shape ID.
        xctl = CType(m_delQueue.Item(e.lShapeID), MFFormControl)
        AddManagedShape(xctl, e.lShapeID)
        For Each dp In m_form.DataPalettes
            dp.RestoreFormControl(xctl.FormControlID)
        Next
        UpdateDataPaletteWindows()
    End Sub

    ''' <summary>
    ''' When the user chooses add rich text, prompt her for a string, and add it to the form page
    ''' </summary>
    ''' <param name="left"></param>
    ''' <param name="top"></param>
    ''' <param name="right"></param>
    ''' <param name="bottom"></param>
    ''' <remarks></remarks>
    Private Sub AddRichText(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
        Dim shp As Shape
        Dim s As String

        ' Adding the shape, editing it and maybe deleting it form a single undo step; recording is
        ' turned back on before the step is finished.
        BeginUndoStep()
        PDCtl.RecordUndo = False
        PDCtl.ActivePage.Selection.Clear()
        shp = PDCtl.ActivePage.Shapes.Add(polShapeType.polRt, left, top, right, bottom)
        shp.IsFilled = False
        shp.HasLine = False
        shp.Lock.AgainstRotation = True
        shp.AddToSelection()
        If PDCtl.ActivePage.Selection.ShapeRange.Count > 0 Then
            EditRichText()
            s = shp.Text.RTFText
            ' No text after editing means nothing was entered, so the empty box is removed.
            If shp.Text.RTFText.Length = 0 Then
                shp.Delete()
            End If
        End If
        PDCtl.RecordUndo = True
        FinishUndoStep()
    End Sub

    ''' <summary>
    ''' PDCtl invokes this event when the user drags a shape on screen
    ''' we use this event as the point at which we add new shapes when the user is in
    ''' one of the AddShape modes
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>This is done via a MF-defined event instead of PDCtls_ShapeFinished
    ''' because one ShapeFinished event us raised for the entire group of added shapes
    ''' if more that one shape is added at once via PDCtl.DefaultObject
    ''' </remarks>
    Private Sub PDCtls_ClientDefinedShapeDragged(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_ClientDefinedShapeDraggedEvent)
        Dim xctl As MFFormControl
        Dim strName As String
        Dim parentMDI As MainForm
        xctl = Nothing
        strName = ""

        'Reject really small drags
        If e.l = e.r Or e.t = e.b Then
            Return
        End If

        Select Case m_mode

            Case FPMode.AddFreeform

                ' On a locked page the add is dropped and the designer goes back to selection
                ' mode.
                If IsFormPageEditLocked(True) Then
                    parentMDI = DirectCast(MdiParent, MainForm)
                    parentMDI.SetMode(FPMode.Sel)
                    Exit Sub
                End If

                xctl = New MFFreeform
                strName = rm.GetString("FN_Freeform")

            Case FPMode.AddPicklist

                If IsFormPageEditLocked(True) Then
                    parentMDI = DirectCast(MdiParent, MainForm)
                    parentMDI.SetMode(FPMode.Sel)
                    Exit Sub
                End If
                xctl = New MFPicklist
                strName = rm.GetString("FN_Picklist")

            Case FPMode.AddBarcode

                If IsFormPageEditLocked(True) Then
                    parentMDI = DirectCast(MdiParent, MainForm)
                    parentMDI.SetMode(FPMode.Sel)
                    Exit Sub
                End If
                xctl = New MFBarcode
                strName = rm.GetString("FN_Barcode")

            Case FPMode.AddHotspot

                If IsFormPageEditLocked(True) Then
                    parentMDI = DirectCast(MdiParent, MainForm)
                    parentMDI.SetMode(FPMode.Sel)
                    Exit Sub
                End If
                xctl = New MFHotspot
                strName = rm.GetString("FN_Hotspot")


            Case FPMode.AddInkEdit

                If IsFormPageEditLocked(True) Then
                    parentMDI = DirectCast(MdiParent, MainForm)
                    parentMDI.SetMode(FPMode.Sel)
                    Exit Sub
                End If
                xctl = New MFInkEdit
                strName = rm.GetString("FN_InkEdit")


            Case FPMode.AddDynamicLabel

                If IsFormPageEditLocked(True) Then
                    parentMDI = DirectCast(MdiParent, MainForm)
                    parentMDI.SetMode(FPMode.Sel)
                    Exit Sub
                End If
                xctl = New MFStatic
                strName = rm.GetString("FN_Static")

            Case FPMode.AddImageAnnotation

                If IsFormPageEditLocked(True) Then
                    parentMDI = DirectCast(MdiParent, MainForm)
                    parentMDI.SetMode(FPMode.Sel)
                    Exit Sub
                End If
                xctl = New MFImageAnnotation
                strName = rm.GetString("FN_Image_Annotation")

            Case FPMode.AddAudioAnnotation

                If IsFormPageEditLocked(True) Then
                    parentMDI = DirectCast(MdiParent, MainForm)
                    parentMDI.SetMode(FPMode.Sel)
                    Exit Sub
                End If
                xctl = New MFAudioAnnotation
                strName = rm.GetString("FN_Audio_Annotation")

            Case FPMode.AddRichText

                If IsFormPageEditLocked(True) Then
                    parentMDI = DirectCast(MdiParent, MainForm)
                    parentMDI.SetMode(FPMode.Sel)
                    Exit Sub
                End If
                ' Rich text adds its own shape and leaves strName empty, so AddBasicShape below is
                ' skipped.
                AddRichText(e.l, e.t, e.r, e.b)

            Case FPMode.AddGrid

                If IsFormPageEditLocked(True) Then
                    parentMDI = DirectCast(MdiParent, MainForm)
                    parentMDI.SetMode(FPMode.Sel)
                    Exit Sub
                End If
                xctl = New MFGrid()
                strName = rm.GetString("FN_Grid")

            Case FPMode.AddRegion

                If IsFormPageEditLocked(True) Then
                    parentMDI = DirectCast(MdiParent, MainForm)
                    parentMDI.SetMode(FPMode.Sel)
                    Exit Sub
                End If
                xctl = New MFRegion()
                strName = rm.GetString("FN_Region")

        End Select

        ' strName stays empty for rich text and for modes that add nothing.
        If strName <> "" Then
            If IsFormPageEditLocked(True) Then
                Exit Sub
            End If

            AddBasicShape(xctl, strName, e.l, e.t, e.r, e.b, False, False)

        End If

        ' Every drag ends in selection mode, so each add mode places exactly one shape.
        parentMDI = DirectCast(MdiParent, MainForm)
        parentMDI.SetMode(FPMode.Sel)

        RecordPositionOfSelectedShapes()
    End Sub

    Private Sub PDCtls_ModifiedEvent(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dirty = True
        ' The change is kept in Dirty, and PDCtl's own flag is cleared.
        PDCtl.Modified = False
        UpdateSelectionText()
    End Sub

    Private Sub PDCtls_ShapeStarted(ByVal sender As Object, ByVal e As System.EventArgs)
        'When the user chooses to add text to a form page, hide the ruler, browser and edit windows so
        'she can't access them until she either finishes or cancels adding the text
        If m_mode = FPMode.AddText Then
            DisableViewControls(True)
        End If
    End Sub

    Private Sub PDCtls_BeforeShapeAdded(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_BeforeShapeAddedEvent)
        Dim newShape As Shape
        Dim newColor As Color

        'if we added the shape in program, just return
        If e.fProgramatically Then
            Return
        End If

        newColor = New Color
        ' Rendering stays off while the new shape is restyled and is turned back on at the end.
        PDCtl.EnableRendering = False
        newShape = PDCtl.ActivePage.Shapes.ItemFromID(e.lShapeID)

        If newShape.Type = polShapeType.polTextBlock Then
            ' The text block is done, so the view controls disabled in ShapeStarted are given
            ' back.
            DisableViewControls(False)
        End If

        If newShape.Type = polShapeType.polCustomPoly Then
            ' A polygon is being drawn, so the click that follows it is ignored.
            m_bIgnorePolygonClick = True
        End If

        If newShape.Type = polShapeType.polTextBlock Then
            InitPlainText(newShape)
        Else
            'if the user has set the default line width and color, apply them
            With newShape
                ' The preference is scaled by TwipsPerPoint and rounded, e.g. a width of 1.5 gives 30.
                .Line.Width = CInt(TwipsPerPoint * m_form.DPrefs.LineWidth)
                newColor = Color.FromArgb(m_form.DPrefs.LineColorInt)
                ' OLE colors are in BGR order, e.g. red (255, 0, 0) becomes &H0000FF; alpha is
                ' dropped.
                .Line.Color = Convert.ToUInt32(ColorTranslator.ToOle(newColor))
            End With
        End If
        ' Shapes the user draws always start unfilled.
        newShape.IsFilled = False
        PDCtl.EnableRendering = True
    End Sub

    ''' <summary>
    ''' BoundingBoxTool, when activated, identifies the single selected shape
    ''' and creates a bounding box around it.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MBIBoundingBox_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MBIBoundingBox.Activate
        Dim shp As Shape
        Dim r As Rectangle

        ' This works only on exactly one selected shape.
        If PDCtl.ActivePage.Selection.ShapeRange.Count <> 1 Then
            Exit Sub
        End If
        shp = PDCtl.ActivePage.Selection.ShapeRange.Item(1)
        r = Utils.ShapeBoundingBox(shp)

        ' Add takes left, top, right and bottom, not a width and height.
        shp = PDCtl.ActivePage.Shapes.Add(polShapeType.polRt, r.X, r.Y, r.Right, r.Bottom)
        shp.IsFilled = False
    End Sub

    Private Sub UpdateValidationRules(ByVal strOldName As String, ByVal xctl As MFFormControl)
        Dim vr As MFValidationRule
        Dim i As Integer
        Dim cb As MFCheckbox
        For Each vr In m_form.ValidationRules
            vr.ReplaceField(strOldName, ValidationHelper.GenerateValidationField(xctl))
            If TypeOf xctl Is MFCheckboxGroup Then
                i = 0
                For Each cb In DirectCast(xctl, MFCheckboxGroup).Checkboxes
                    ' Checkbox members appear in rules under the group's old name plus "_" and a
                    ' three-digit index in Checkboxes order, e.g. "Q1" gives "Q1_000", "Q1_001";
                    ' each is rewritten to that checkbox's own field.
                    vr.ReplaceField(strOldName & "_" & i.ToString("000"), ValidationHelper.GenerateValidationField(cb))
                    i += 1
                Next
            End If
        Next
    End Sub

    Private Sub UpdateDatapaths(ByVal strOldName As String, ByVal xctl As MFFormControl)
        Dim i As Integer
        Dim cb As MFCheckbox
        Dim dp As MFDatapath
        Dim d As MFDatamap
        Dim p As MFFormPage
        Dim ctl As MFFormControl
        Dim pl As MFPicklist
        Dim plDP As MFDatapath
        Dim plDM As MFDatamap
        If TypeOf xctl Is MFCheckboxGroup Then

            i = 0
            For Each cb In DirectCast(xctl, MFCheckboxGroup).Checkboxes

                ' Each checkbox is renamed through its derived old name, e.g. "Q1_002" for the
                ' third one, before the group's own name is replaced below.
                UpdateDatapaths(strOldName & "_" & i.ToString("000"), cb)
                i += 1

            Next

        End If
        For Each dp In m_form.Datapaths
            For Each d In dp.Datamaps
                If d.MiField = strOldName Then
                    d.MiField = xctl.Name
                End If
            Next
        Next

        'update the picklist datamaps
        For Each p In m_form.Pages
            For Each ctl In p.ControlList
                If TypeOf ctl Is MFPicklist Then
                    pl = CType(ctl, MFPicklist)
                    For Each plDP In pl.Datapaths
                        For Each plDM In plDP.Datamaps
                            If plDM.MiField = strOldName Then
                                plDM.MiField = xctl.Name
                            End If
                        Next
                    Next
                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' Change the properties of a sahe on the page
    ''' </summary>
    ''' <param name="xctl"></param>
    ''' <param name="bChangeShape"></param>
    ''' <param name="bNonInteractive">the user cannot change properties, but the shape may or may
    ''' not need to be repositioned and rerendered</param>
    ''' <remarks></remarks>
    Public Sub ChangeShapeProperties(ByRef xctl As MFFormControl, ByVal bChangeShape As Boolean, Optional ByVal bNonInteractive As Boolean = False, Optional ByVal bLockedPage As Boolean = False)
        Dim strOldName As String
        Dim shpEdited As Shape
        Dim [ctype] As MFForm.ShapeType
        Dim cmd As UndoCtlProp
        Dim zPos As Integer
        Dim i As Integer
        Dim zID As Integer

        shpEdited = Nothing

        'save current control type for purpose of cancel
        [ctype] = xctl.ShapeType
        strOldName = xctl.Name

        'create storage for the undo command
        cmd = New UndoCtlProp

        'create a snapshot of the state of the control going into the commnad
        cmd.Before = xctl.Serialize(m_binFormatter)
        cmd.BeforeID = xctl.ShapeID

        'in RTL mode, the selected shape and the shape being edited might be different, so to handle
        'the general case, we should select the shape we're editing
        If bNonInteractive Then
            PDCtl.ActivePage.Selection.Clear()
            shpEdited = PDCtl.ActivePage.Shapes.ItemFromID(xctl.ShapeID)
            shpEdited.AddToSelection()
        End If

        If bChangeShape Then
            ' bChangeShape needs a selected shape; ShapeRange is 1-based.
            shpEdited = PDCtl.ActivePage.Selection.ShapeRange.Item(1)

            'cache the z value of the shape
            zPos = shpEdited.ZPos
        End If

        Try
            ' Only the two group types rebuild their shape; every other type only edits
            ' properties.
            If [ctype] = MFForm.ShapeType.CheckboxGroup Or [ctype] = MFForm.ShapeType.CTextGroup Then

                Select Case [ctype]

                    Case MFForm.ShapeType.CTextGroup

                        If Not bNonInteractive Then
                            Dim p As New MFCTextGroupProp
                            p.Units = GetRulerUnitsName()
                            p.LoadFormValues(DirectCast(xctl, MFCTextGroup), m_form, Me)
                            ' Without bChangeShape nothing can be re-laid out, so the layout tab
                            ' is removed.
                            If Not bChangeShape Then
                                p.TabControl1.TabPages.Remove(p.TPLayout)
                                p.TabControl1.SelectedTab = p.TPGeneral
                            End If


                            ' On a locked page the dialog still opens for viewing, but its changes
                            ' can't be confirmed.
                            p.BtnOK.Enabled = Not bLockedPage

                            Dim dr As DialogResult
                            dr = p.ShowDialog()
                            ' Cancel returns before anything is changed or recorded for undo.
                            If dr = DialogResult.Cancel Then
                                Exit Sub
                            End If

                            p.SaveFormValues(DirectCast(xctl, MFCTextGroup))
                        End If

                        If bChangeShape Then


                            'get rid of the shape that was there previously
                            'make the scratch bed surface the same size as the main surface
                            'copy and delete it
                            'paste the CTextGroup
                            'remove all the controls from the tablelayout panel
                            'add them to the newly instantiated tablelayout panel
                            'regenerate the managed shapes
                            'make the tablelayoutpanel the managed shape

                            PDCtl.ActivePage.Selection.Clear()
                            shpEdited.AddToSelection()
                            PDCtl.Copy(True)
                            m_scratchPD.ActivePage.Shapes.Delete()
                            m_scratchPD.Paste(True)

                            Try


                                DirectCast(xctl, MFCTextGroup).ReInstantiateManagedObjects(m_scratchPD, Me.CreateGraphics(), shpEdited, m_form.DPrefs)

                            Catch ex As Exception
                                Utils.DumpException(ex)
                            End Try
                        End If


                    Case MFForm.ShapeType.CheckboxGroup
                        Dim cbgProp As MFCheckboxGroupProp
                        cbgProp = Nothing
                        If Not bNonInteractive Then
                            cbgProp = New MFCheckboxGroupProp
                            cbgProp.Units = GetRulerUnitsName()
                            cbgProp.LoadFormValues(DirectCast(xctl, MFCheckboxGroup), m_form, Me)
                            If Not bChangeShape Then
                                cbgProp.TabControl1.TabPages.Remove(cbgProp.TPLayout)
                                cbgProp.TabControl1.SelectedTab = cbgProp.TPGeneral
                            End If

                            cbgProp.BtnOK.Enabled = Not bLockedPage

                            Dim dr As DialogResult
                            dr = cbgProp.ShowDialog()
                            If dr = DialogResult.Cancel Then
                                Exit Sub
                            End If
                            cbgProp.SaveFormValues(DirectCast(xctl, MFCheckboxGroup))
                        End If

                        If bChangeShape Then
                            'get rid of the shape that was there previously
                            'make the scratch bed surface the same size as the main surface
                            'copy and delete it
                            'paste the checkbox group
                            'remove all the controls from the tablelayout panel
                            'add them to the newly instantiated tablelayout panel
                            'regenerate the managed shapes
                            'make the tablelayoutpanel the managed shape

                            PDCtl.ActivePage.Selection.Clear()
                            shpEdited.AddToSelection()
                            PDCtl.Copy(True)
                            m_scratchPD.ActivePage.Shapes.Delete()
                            Dim cols As Integer = 1
                            Dim rows As Integer = 0
                            Dim bDown As Boolean = True
                            ' cbgProp is Nothing when the call is non-interactive; the existing
                            ' shape is then pasted unchanged.
                            If Not cbgProp Is Nothing Then
                                'paste the checkboxgroup contents
                                If cbgProp.CBResetLayout.Checked Then
                                    ' A numeric column count wins over a row count and the other
                                    ' is set to 0; if neither is numeric the defaults of one
                                    ' column, going down first, are kept.
                                    If IsNumeric(cbgProp.TBCols.Text) Then
                                        cols = CInt(cbgProp.TBCols.Text)
                                        rows = 0
                                    Else
                                        If IsNumeric(cbgProp.TBRows.Text) Then
                                            rows = CInt(cbgProp.TBRows.Text)
                                            cols = 0
                                        End If
                                    End If
                                    bDown = cbgProp.CBDownThenAcross.Checked
                                Else
                                    m_scratchPD.Paste(True)
                                End If
                            Else
                                m_scratchPD.Paste(True)
                            End If
                            DirectCast(xctl, MFCheckboxGroup).ReInstantiateManagedObjects(m_scratchPD, Me.CreateGraphics(), shpEdited, m_form.DPrefs, cols, rows, bDown, False)
                        End If

                End Select

            Else    ' if no notification of the change is necessary
                If Not bNonInteractive Then
                    Dim p As MFFormControlProp
                    Select Case [ctype]
                        Case MFForm.ShapeType.Freeform
                            p = New MFFreeformProp()
                        Case MFForm.ShapeType.Picklist
                            p = New MFPicklistProp()
                        Case MFForm.ShapeType.Hidden
                            p = New MFHiddenProp()
                        Case MFForm.ShapeType.GPS
                            p = New MFGPSProp()
                        Case MFForm.ShapeType.Barcode
                            p = New MFBarcodeProp()
                        Case MFForm.ShapeType.Hotspot
                            p = New MFHotspotProp()
                        Case MFForm.ShapeType.InkEdit
                            p = New MFInkEditProp()
                        Case MFForm.ShapeType.DynamicLabel
                            p = New MFDynamicLabelProp()
                        Case MFForm.ShapeType.AudioAnnotation
                            p = New MFAudioAnnotationProp()
                        Case MFForm.ShapeType.ImageAnnotation
                            p = New MFImageAnnotationProp()
                        Case MFForm.ShapeType.Grid
                            p = New MFGridProp()
                        Case MFForm.ShapeType.Region
                            p = New MFRegionProp()
                        Case Else
                            Exit Sub
                    End Select

                    Try
                        p.BtnOK.Enabled = Not bLockedPage

                        p.LoadFormValues(xctl, m_form, Me)

                        Dim dr As DialogResult
                        dr = p.ShowDialog()
                        If dr = DialogResult.Cancel Then
                            Exit Sub
                        End If
                        p.SaveFormValues(xctl)
                    Finally
                        p.Dispose()
                    End Try
                End If
                Dirty = True

            End If
            i = 0

            ' The group shape is rebuilt on the scratch surface, then pasted back to replace the
            ' old shape on the page.
            If bChangeShape And ([ctype] = MFForm.ShapeType.CheckboxGroup Or [ctype] = MFForm.ShapeType.CTextGroup) Then

                If Not bNonInteractive Then

                    PDCtl.EnableRendering = False
                    ' The delete and paste are grouped into one undo step; i is set to 1 so
                    ' AddClientCommand undoes both together.
                    BeginUndoStep()
                    PDCtl.RecordUndo = False

                End If

                shpEdited.Delete()

                zPos = m_scratchPD.ActivePage.Selection.ShapeRange.Count
                shpEdited = m_scratchPD.ActivePage.Selection.ShapeRange.Item(1)
                shpEdited.Managed = False
                m_scratchPD.Copy(True)

                PDCtl.Paste(True)
                shpEdited = PDCtl.ActivePage.Selection.ShapeRange.Item(1)
                ' The pasted copy gets a new shape ID, so the control is moved to that ID in the
                ' shape map.
                shpEdited.Managed = True
                zID = shpEdited.ID
                ReplaceManagedShape(xctl, zID)

                If Not bNonInteractive Then

                    PDCtl.RecordUndo = True
                    FinishUndoStep()
                    PDCtl.EnableRendering = True
                    PDCtl.Render()
                    i = 1
                End If
            End If

            ' Non-interactive edits record no undo command.
            If Not bNonInteractive Then

                'create a snapshot of the control after it has been edited
                cmd.After = xctl.Serialize(m_binFormatter)

                ' After a rebuild the pasted shape has a new ID; otherwise the shape keeps its ID.
                If bChangeShape Then
                    cmd.AfterID = shpEdited.ID
                Else
                    cmd.AfterID = cmd.BeforeID
                End If

                ' The ID returned by the undo buffer is the one POLARDraw passes back when this
                ' command is undone.
                zID = DirectCast(MdiParent, MainForm).UndoBuffer.Add(cmd)

                'register the add as a command with POLARDraw.  Send an argument of 1 if BeginUndoStep/FinishUnddoStep have been executed so 
                'POLARDraw will undo more than one command on one undo action
                PDCtl.AddClientCommand(zID, i)
            End If

            'update the shape hash
            RebuildNameHash()

            'if the name has changed, replace all occurences of the old name from all objects aside from the shape with the new name
            If strOldName <> xctl.Name Then
                ReplaceFieldName(strOldName, xctl.Name)
                UpdateValidationRules(strOldName, xctl)
                UpdateDatapaths(strOldName, xctl)
            End If

        Catch ex As Exception
            Utils.DumpException(ex)
            MFDMsgBox("Error: " & ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Sub

    Private Sub MnuItmEditCopy_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuItmEditCopy.Activate

        CheckForBrokenGroup()

        CopyToClipboard()
        DirectCast(MdiParent, MainForm).UpdateActionMenuItems()
    End Sub

    Private Sub MnuItmEditCut_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuItmEditCut.Activate
        CheckForBrokenGroup()
        CutToClipboard()
        DirectCast(MdiParent, MainForm).UpdateActionMenuItems()
    End Sub

    Private Sub MnuItmEditPaste_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuItmEditPaste.Activate
        CheckForBrokenGroup()
        PasteFromClipboard(True)
        DirectCast(MdiParent, MainForm).UpdateActionMenuItems()

    End Sub

    Private Sub MnuItmEditProp_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuItmEditProp.Activate
        Dim xctl As MFFormControl
        Dim bLockedPage As Boolean
        ' A locked page or a locked control still opens the dialog, but read-only.
        bLockedPage = IsFormPageEditLocked(True)

        If Not bLockedPage Then
            bLockedPage = IsFormControlEditLocked(True)
        End If
        If PDCtl.ActivePage.Selection.ShapeRange.Count <> 1 Then
            Exit Sub
        End If

        xctl = m_shapeToControl.Item(m_form.PageNum).Item(PDCtl.ActivePage.Selection.ShapeRange.Item(1).ID)

        ' The selected shape may not be a form control; Hashtable returns Nothing for a missing
        ' key.
        If xctl Is Nothing Then
            Return
        End If

        ChangeShapeProperties(xctl, True, False, bLockedPage)

    End Sub

    Private Sub MnuItmEditLine_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuItmEditLine.Activate
        If IsFormPageEditLocked(True) Then Exit Sub
        ' Custom colors are loaded before the dialog and saved after it so the user's palette
        ' persists.
        LoadCustomColors()
        PDCtl.LineDlg()
        SaveCustomColors()
    End Sub

    Private Sub MnuItmEditPattern_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuItmEditPattern.Activate
        If IsFormPageEditLocked(True) Then Exit Sub
        LoadCustomColors()
        PDCtl.PatternDlg()
        SaveCustomColors()
    End Sub

    Private Sub MnuItmEditGradient_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuItmEditGradient.Activate
        If IsFormPageEditLocked(True) Then Exit Sub
        LoadCustomColors()
        PDCtl.GradientDlg()
        SaveCustomColors()
    End Sub

End Class
