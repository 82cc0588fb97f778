' Handles mouse work on a form page's drawing canvas. It puts locked fields back after a drag,
' builds the right-click menu with script event entries, places new controls in the add modes, and
' opens quick editing on double-click. It also regroups checkbox groups that were split apart. A
' shape click with key-mask bit 4 passes the group to BreakGroup, and while m_aryBrokenGroup holds
' shape IDs, CheckForBrokenGroup regroups them through UnbreakGroup and records an undo entry.
' Managed shapes are linked to their form controls per page through m_shapeToControl, keyed by
' shape ID, and the positions stored by RecordPositionOfAllShapes are what the locked-form pass in
' the mouse-up handler restores.
Option Strict Off
Option Explicit On
Imports System.Web.HttpUtility
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports TD.SandBar
Imports TalroVel.MiForms.Storage
Imports TalroVel.MiForms.Storage.Thumbnail

Partial Public Class FormView
    Inherits System.Windows.Forms.Form

#Region " Broken Group Recovery "

    ''' <summary>
    ''' Regroups the shapes listed in m_aryBrokenGroup into one group for m_ctlBrokenGroupCtl and
    ''' registers an UndoUnbreakGroup entry for it. Members no longer on the page are skipped, and
    ''' both pending fields are cleared at the early exit and at the normal end.
    ''' </summary>
    Private Sub UnbreakGroup()
        Dim i As Integer
        Dim shpKey As Integer
        Dim iGroupMember As Integer
        Dim shp As POLARDRAW20Lib.Shape = Nothing
        Dim undo As New UndoUnbreakGroup()
        Dim hshShapes As Hashtable

        With PDCtl.ActivePage
            ' The selection is cleared first so that the Group call further down gathers only the
            ' members added in the loop below.
            .Selection.Clear()
            ' The set of IDs now on the page lets missing members be skipped instead of calling
            ' ItemFromID on an ID that is gone. Example: members 5, 7 and 9 with shape 7 deleted
            ' gives a selection of 5 and 9, and nMembersFound is 2.
            hshShapes = New Hashtable()

            For i = 1 To .Shapes.Count
                shp = .Shapes.Item(i)
                hshShapes.Add(shp.ID, 1)
            Next i

            Dim nMembersFound As Integer = 0

            For i = 0 To m_aryBrokenGroup.Count - 1
                iGroupMember = m_aryBrokenGroup(i)

                If hshShapes.Contains(iGroupMember) Then
                    shp = .Shapes.ItemFromID(iGroupMember)
                    shp.Lock.AgainstDeletion = False
                    ' The flag is set before each AddToSelection call, for the selection-change
                    ' handling that reads it.
                    m_bIgnoreSelChange = True
                    shp.AddToSelection()
                    nMembersFound += 1
                    LogLine("[UnbreakGroup] unbreaking shape " & CStr(iGroupMember) & ": " & shp.Name)
                End If
            Next i

            ' nMembersFound counts members still on the page. With none left there is nothing to
            ' regroup, so only the pending state is cleared.
            If nMembersFound = 0 Then
                m_aryBrokenGroup.Clear()
                m_ctlBrokenGroupCtl = Nothing
                Exit Sub
            End If

            undo.ShapeIDs = m_aryBrokenGroup

            ' Inside the BeginUndoStep/FinishUndoStep pair, the control's own undo recording is
            ' off during grouping and flag changes. The undo for this step is the UndoUnbreakGroup
            ' entry registered below.
            BeginUndoStep()
            PDCtl.RecordUndo = False
            shp = .Selection.ShapeRange.Group()
            m_ctlBrokenGroupCtl.ShapeID = shp.ID
            undo.GroupID = shp.ID
            LogLine("[UnbreakGroup] setting ungroupable, managed flags...")
            ' Managed is what makes the other handlers here look the shape up in m_shapeToControl,
            ' so the new group is found under its new ID once it is added to the map below.
            shp.Ungroupable = True
            shp.Lock.AgainstRotation = True
            shp.Managed = True
            PDCtl.RecordUndo = True
            FinishUndoStep()
            LogLine("[UnbreakGroup] new group: " & shp.Name)

            undo.SetFormControl(m_ctlBrokenGroupCtl.Name)
            m_ctlBrokenGroupCtl.ShapeID = shp.ID

            ' make it possible to track the regrouped control
            m_shapeToControl(m_form.PageNum).Add(shp.ID, m_ctlBrokenGroupCtl)
            ' UndoBuffer.Add returns a key, and AddClientCommand places that key in the drawing
            ' control's command history so that undo can reach this entry.
            shpKey = CType(MdiParent, MainForm).UndoBuffer.Add(undo)
            PDCtl.AddClientCommand(shpKey, 1)

            ' Clearing both fields ends the pending state, so HasBrokenGroup turns False and
            ' CheckForBrokenGroup does nothing until another group is broken.
            m_aryBrokenGroup.Clear()
            m_ctlBrokenGroupCtl = Nothing
        End With
    End Sub

    ''' <summary>
    ''' True while m_aryBrokenGroup holds shape IDs that are waiting to be regrouped.
    ''' </summary>
    Public ReadOnly Property HasBrokenGroup() As Boolean
        Get
            If m_aryBrokenGroup.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Rendering is off while UnbreakGroup changes the selection and groups shapes, so those steps
    ''' are not drawn one by one, and the page is rendered once afterwards.
    ''' </summary>
    Public Sub CheckForBrokenGroup()
        If m_aryBrokenGroup.Count > 0 Then
            PDCtl.EnableRendering = False
            UnbreakGroup()
            PDCtl.EnableRendering = True
            PDCtl.Render()
        End If
    End Sub
#End Region

#Region " Events Menu Support "

#End Region

#Region " PolarDraw UI Events "

    ''' <summary>
    ''' In polygon-add mode a click starts polygon building and disables view controls, menus,
    ''' toolbars and the edit context menu. When m_bIgnorePolygonClick is set, one click is
    ''' swallowed instead and the flag is reset.
    ''' </summary>
    Private Sub PDCtls_ClickEvent(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_mode = FPMode.AddPolygon Then
            If m_bIgnorePolygonClick Then
                m_bIgnorePolygonClick = False
            Else
                DisableViewControls(True)
                m_bBuildingPolygon = True
                CType(MdiParent, MainForm).EnableMenusAndToolbars(False)
                CtxMnuEdit.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Activate handler for the event menu items. Each item's Tag holds the ScriptSignature of its
    ''' event, which is passed to EditScript.
    ''' </summary>
    Private Sub EditScriptEvent(ByVal sender As Object, ByVal e As EventArgs)
        Dim siga As ScriptSignature

        siga = CType(CType(sender, MenuButtonItem).Tag, ScriptSignature)

        EditScript(False, siga)
    End Sub

    ''' <summary>
    ''' Order matters here. The locked-form restore runs first, even when edits are locked. The
    ''' handler then returns if page or control editing is locked. Bit 2 of the button mask builds
    ''' and shows the context menu, and any other button converts the point to page units, snaps it,
    ''' records positions and adds a control for the current mode.
    ''' </summary>
    Private Sub PDCtls_MouseUpEvent(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_MouseUpEvent)
        Dim xpos As Integer
        Dim ypos As Integer
        Dim shp As POLARDRAW20Lib.Shape
        Dim i As Integer
        Dim ctl As MFFormControl

        ' Each managed shape whose control locks move and/or resize is put back. Example: locked
        ' position (100,50) with the shape dragged to (130,70) gives Move(-30,-20). With a resize
        ' lock, SetPos keeps the top-left and sets right and bottom from the locked size.
        If m_form.FormLock.IsLocked Then
            PDCtl.EnableRendering = False

            For i = 1 To PDCtl.ActivePage.Shapes.Count
                shp = PDCtl.ActivePage.Shapes.Item(i)

                If shp.Managed Then
                    ctl = m_shapeToControl(m_form.PageNum)(shp.ID)

                    If Not (ctl Is Nothing) Then
                        If ctl.FormLock_LockMove Then
                            shp.Move(ctl.FormLock_LockedPosition.X - shp.Left, _
                             ctl.FormLock_LockedPosition.Y - shp.Top)
                            If ctl.FormLock_LockResize Then
                                shp.SetPos(shp.Left, _
                                 shp.Top, shp.Left + ctl.FormLock_LockedSize.Width, _
                                 shp.Top + ctl.FormLock_LockedSize.Height)
                            End If
                        ElseIf ctl.FormLock_LockResize Then
                            shp.SetPos(shp.Left, _
                             shp.Top, shp.Left + ctl.FormLock_LockedSize.Width, _
                             shp.Top + ctl.FormLock_LockedSize.Height)
                        End If
                    End If
                End If

            Next i

            PDCtl.EnableRendering = True

            PDCtl.Invalidate(True)
        End If

        If IsFormPageEditLocked(True) Then
            Exit Sub
        End If
        If IsFormControlEditLocked(True) Then
            Exit Sub
        End If

        xpos = e.x
        ypos = e.y

        ' Only this bit of the button mask selects the context-menu path; every other button goes
        ' to placement below.
        If (e.button And 2) <> 0 Then
            If PDCtl.ActivePage.Selection.ShapeRange.Count > 0 Then
                MnuItmEditCopy.Enabled = True
                MnuItmEditCut.Enabled = True
            Else
                MnuItmEditCopy.Enabled = False
                MnuItmEditCut.Enabled = False
            End If
            ' Paste is enabled only for bitmap or enhanced-metafile data on the clipboard. A
            ' Nothing result from SafeGetClipboardObject disables it.
            Dim xdata As IDataObject = SafeGetClipboardObject()
            If Not (xdata Is Nothing) Then
                If xdata.GetDataPresent(DataFormats.Bitmap) _
                 Or xdata.GetDataPresent(DataFormats.EnhancedMetafile) Then
                    MnuItmEditPaste.Enabled = True
                Else
                    MnuItmEditPaste.Enabled = False
                End If
            Else
                MnuItmEditPaste.Enabled = False
            End If
            ' The Events submenu is rebuilt on every right-click and stays disabled unless filled
            ' below. With two or more shapes selected it stays empty and disabled.
            MBIEvents.Items.Clear()
            MBIEvents.Enabled = False

            If PDCtl.ActivePage.Selection.ShapeRange.Count = 1 Then
                shp = PDCtl.ActivePage.Selection.ShapeRange.Item(1)
                If shp.Managed Then
                    Dim bAddSeparator As Boolean = False
                    Dim siga As ScriptSignature
                    MnuItmEditProp.Enabled = True

                    ' CheckForHandlers("") is called before the HasHandler checks that set each
                    ' item's check mark.
                    m_form.Script.CheckForHandlers("")

                    ctl = m_shapeToControl(m_form.PageNum)(shp.ID)
                    ' A non-mutex checkbox group gets one submenu per checkbox with that
                    ' checkbox's events, followed by the group's own events. A mutex group lists
                    ' only the group events.
                    If TypeOf ctl Is MFCheckboxGroup Then
                        If Not CType(ctl, MFCheckboxGroup).Mutex Then
                            Dim mbi As MenuButtonItem
                            Dim mbiSub As MenuButtonItem
                            Dim mc As MFCheckbox, sigas As ArrayList

                            For Each mc In CType(ctl, MFCheckboxGroup).Checkboxes()
                                mbi = New MenuButtonItem(mc.Name)
                                sigas = ScriptSignature.GetControlEventSigs(mc, False)
                                For Each siga In sigas
                                    mbiSub = New MenuButtonItem(siga.EventName)
                                    mbiSub.Checked = m_form.Script.HasHandler(siga.AttributeSig)
                                    mbiSub.Tag = siga
                                    AddHandler mbiSub.Activate, AddressOf EditScriptEvent
                                    mbi.Items.Add(mbiSub)
                                Next siga
                                MBIEvents.Items.Add(mbi)
                            Next mc

                            bAddSeparator = True
                        End If
                    End If

                    Dim siga_list As ArrayList
                    Dim mbiItem As MenuButtonItem
                    siga_list = ScriptSignature.GetControlEventSigs(ctl, False)

                    For Each siga In siga_list
                        mbiItem = New MenuButtonItem(siga.EventName)
                        ' bAddSeparator puts a separator before the group's own events when
                        ' per-checkbox submenus come first.
                        If bAddSeparator Then
                            bAddSeparator = False
                            mbiItem.BeginGroup = True
                        End If
                        mbiItem.Checked = m_form.Script.HasHandler(siga.AttributeSig)
                        mbiItem.Tag = siga
                        AddHandler mbiItem.Activate, AddressOf EditScriptEvent
                        MBIEvents.Items.Add(mbiItem)
                    Next siga

                    MBIEvents.Enabled = True
                Else
                    MnuItmEditProp.Enabled = False
                End If
                ' Font editing is enabled only for shape types 136 and 10300.
                Select Case shp.Type
                    Case 136, 10300
                        MnuItmEditFont.Enabled = True
                    Case Else
                        MnuItmEditFont.Enabled = False
                End Select
                ' Text editing needs both the text-change lock and the style lock to be clear. The
                ' style lock alone also disables fill, line and shadow.
                If shp.Lock.AgainstTextChange Or shp.Lock.AgainstStyle Then
                    MnuItmEditText.Enabled = False
                Else
                    MnuItmEditText.Enabled = True
                End If
                If shp.Lock.AgainstStyle Then
                    MnuItmEditFill.Enabled = False
                    MnuItmEditLine.Enabled = False
                    MnuItmShadow.Enabled = False
                Else
                    MnuItmEditFill.Enabled = True
                    MnuItmEditLine.Enabled = True
                    MnuItmShadow.Enabled = True
                End If
                MnuItmCoordinates.Enabled = True
                MnuItmSize.Enabled = True
            Else
                ' With nothing selected, the Events menu offers Form and Page submenus, with page
                ' events taken from the current page m_form.PageNum.
                If PDCtl.ActivePage.Selection.ShapeRange.Count = 0 Then
                    Dim siga As ScriptSignature
                    Dim siga_list As ArrayList
                    Dim mbiSub As MenuButtonItem
                    Dim mbiItem As MenuButtonItem

                    m_form.Script.CheckForHandlers("")

                    mbiItem = New MenuButtonItem(Globals.rm.GetString("Form"))
                    siga_list = ScriptSignature.GetFormEventSigs(False)
                    For Each siga In siga_list
                        mbiSub = New MenuButtonItem(siga.EventName)
                        mbiSub.Checked = m_form.Script.HasHandler(siga.AttributeSig)
                        mbiSub.Tag = siga
                        AddHandler mbiSub.Activate, AddressOf EditScriptEvent
                        mbiItem.Items.Add(mbiSub)
                    Next siga
                    MBIEvents.Items.Add(mbiItem)

                    mbiItem = New MenuButtonItem(Globals.rm.GetString("Page"))
                    siga_list = ScriptSignature.GetPageEventSigs( _
                        m_form.Pages(m_form.PageNum), False)
                    For Each siga In siga_list
                        mbiSub = New MenuButtonItem(siga.EventName)
                        mbiSub.Checked = m_form.Script.HasHandler(siga.AttributeSig)
                        mbiSub.Tag = siga
                        AddHandler mbiSub.Activate, AddressOf EditScriptEvent
                        mbiItem.Items.Add(mbiSub)
                    Next siga
                    MBIEvents.Items.Add(mbiItem)
                    MBIEvents.Enabled = True
                End If

                MnuItmEditProp.Enabled = False

                MnuItmEditFill.Enabled = True
                MnuItmEditLine.Enabled = True
                MnuItmShadow.Enabled = True
                MnuItmEditFont.Enabled = True

                ' With no selection the loop does not run and Edit Text stays enabled. With more
                ' than one shape it is disabled whatever the locks. Example: three selected
                ' shapes, none locked, still give Enabled = False.
                Dim bEnableEditText As Boolean = True
                For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
                    shp = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
                    If shp.Lock.AgainstTextChange Or shp.Lock.AgainstStyle Then
                        bEnableEditText = False
                        Exit For
                    End If
                Next i
                MnuItmEditText.Enabled = bEnableEditText
                If PDCtl.ActivePage.Selection.ShapeRange.Count > 1 Then
                    MnuItmEditText.Enabled = False
                End If

                MnuItmCoordinates.Enabled = False
                MnuItmSize.Enabled = False
            End If

            ' The menu opens at the original pixel position, because unit conversion happens only
            ' in the other branch.
            CtxMnuEdit.Show(PDCtl, New Point(xpos, ypos))
        Else
            ' The lines that follow use xpos and ypos as drawing units, then add the viewport
            ' origin and subtract the page origin to get page coordinates.
            PDCtl.ActiveWindow.PixelsToUnits(xpos, ypos)

            xpos = xpos + PDCtl.ActiveWindow.ViewportOriginX - PDCtl.ActivePage.OriginX
            ypos = ypos + PDCtl.ActiveWindow.ViewportOriginY - PDCtl.ActivePage.OriginY

            Dim point, ptemp As System.Drawing.Point
            point.X = xpos
            point.Y = ypos

            ' The snapped point is used for every placement below. GPS and hidden controls ignore
            ' it and go through AddOffscreenControl.
            ptemp = SnapPoint(point)

            ' This runs on every non-right release after the locked-form restore, so the stored
            ' positions match the shapes as they now stand.
            RecordPositionOfAllShapes()

            ' Each add mode checks the page edit lock again. Every add mode except AddText returns
            ' the main form to selection mode afterwards.
            Select Case m_mode
                Case FPMode.AddCTextGroup
                    If IsFormPageEditLocked(True) Then
                        Exit Sub
                    End If
                    AddCTextGroup(ptemp.X, ptemp.Y, Nothing, False, False, 1)
                    CType(MdiParent, MainForm).SetMode(FPMode.Sel)
                Case FPMode.AddCheckboxGroup
                    If IsFormPageEditLocked(True) Then
                        Exit Sub
                    End If
                    AddCheckboxGroup(ptemp.X, ptemp.Y, Nothing, False, 1, 0, True, False)
                    CType(MdiParent, MainForm).SetMode(FPMode.Sel)
                Case FPMode.AddPicture
                    ' Errors from AddPicture are shown in a message box, and the mode still goes
                    ' back to selection.
                    Try
                        If IsFormPageEditLocked(True) Then
                            Exit Sub
                        End If
                        AddPicture(ptemp.X, ptemp.Y, "")
                    Catch ex As Exception
                        MFDMsgBox(ex.ToString, MsgBoxStyle.OkOnly)
                    End Try
                    CType(MdiParent, MainForm).SetMode(FPMode.Sel)
                Case FPMode.AddGPS
                    If IsFormPageEditLocked(True) Then
                        Exit Sub
                    End If
                    Dim ctlGPS As New MFGPS()
                    ' GPS script code is added only when AddOffscreenControl returns True.
                    If AddOffscreenControl(ctlGPS, Globals.rm.GetString("FN_GPS")) Then
                        AddGPSScriptCode(ctlGPS)
                    End If
                    CType(MdiParent, MainForm).SetMode(FPMode.Sel)
                Case FPMode.AddHidden
                    If IsFormPageEditLocked(True) Then
                        Exit Sub
                    End If
                    AddOffscreenControl(New MFHidden(), _
                     Globals.rm.GetString("FN_Hidden"))
                    CType(MdiParent, MainForm).SetMode(FPMode.Sel)
                Case FPMode.AddText
                    If IsFormPageEditLocked(True) Then
                        Exit Sub
                    End If
                    AddPlainText(ptemp.X, ptemp.Y)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Linear search of the current selection by shape ID. It returns False for an empty selection.
    ''' </summary>
    Private Function IsSelected(ByVal xshape As POLARDRAW20Lib.Shape) As Boolean
        Dim i As Integer

        For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            If PDCtl.ActivePage.Selection.ShapeRange.Item(i).ID = xshape.ID Then
                Return True
            End If
        Next i

        Return False
    End Function

    ''' <summary>
    ''' A right-button click adds the clicked shape to the selection. With key-mask bit 4 set on a
    ''' managed checkbox-group shape, BreakGroup is called only when no broken group is already
    ''' pending, so one group at a time can be broken.
    ''' </summary>
    Private Sub PDCtls_ShapeClicked(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_ShapeClickedEvent)
        Dim shape_id As Integer = CInt(e.lShapeID)

        Dim shp As POLARDRAW20Lib.Shape = PDCtl.ActivePage.Shapes.ItemFromID(shape_id)
        Dim ctl As MFFormControl

        ' Under Option Strict Off, any nonzero result of the mask test counts as True.
        If e.nButton And 2 Then
            shp.AddToSelection()
        End If

        If (e.nMask And 4) <> 0 Then
            If m_aryBrokenGroup.Count = 0 And shp.Managed Then
                ctl = m_shapeToControl(m_form.PageNum)(shape_id)
                If Not ctl Is Nothing Then
                    If ctl.ShapeType = MFForm.ShapeType.CheckboxGroup Then
                        BreakGroup(ctl, shp)
                    End If
                End If
            End If
        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' Acts only when exactly one shape is selected. blnAllowEdit is True when the page lock check
    ''' returns True, or else when the control lock check does. A managed shape opens
    ''' ChangeShapeProperties with that flag. An unmanaged type-136 shape opens plain text editing,
    ''' and otherwise a shape with RTF text opens rich text editing, both only when the flag is
    ''' False.
    ''' </summary>
    Private Sub QuickEdit()
        Dim shpToStyle As POLARDRAW20Lib.Shape
        Dim ctlGroup As MFFormControl
        Dim blnAllowEdit As Boolean

        blnAllowEdit = IsFormPageEditLocked(True)
        If Not blnAllowEdit Then
            blnAllowEdit = IsFormControlEditLocked(True)
        End If

        If PDCtl.ActivePage.Selection.ShapeRange.Count = 1 Then
            shpToStyle = PDCtl.ActivePage.Selection.ShapeRange.Item(1)
            If shpToStyle.Managed Then
                ctlGroup = _
                 m_shapeToControl(m_form.PageNum)(shpToStyle.ID)
                ChangeShapeProperties(ctlGroup, True, False, blnAllowEdit)
            Else
                If shpToStyle.Type = 136 Then
                    If Not blnAllowEdit Then
                        EditPlainText()
                    End If
                ElseIf shpToStyle.Text.RTFText.Length > 0 Then
                    If Not blnAllowEdit Then
                        EditRichText()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub PDCtls_DblClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If m_mode = FPMode.AddPolygon _
         And m_bBuildingPolygon Then
            ' Cancel DblClick if polygon is being constructed
            Exit Sub
        End If

        QuickEdit()
    End Sub

#End Region

    ''' <summary>
    ''' Keeps the position and size of each managed shape on the page in its control, so that a
    ''' locked form can put moved or resized fields back (PDCtls_MouseUpEvent).
    ''' </summary>
    Private Sub RecordPositionOfAllShapes()
        For i As Integer = 1 To PDCtl.ActivePage.Shapes.Count
            RecordPositionOfShape(PDCtl.ActivePage.Shapes.Item(i))
        Next
    End Sub

    ''' <summary>
    ''' Same as RecordPositionOfAllShapes, but limited to the current selection.
    ''' </summary>
    Private Sub RecordPositionOfSelectedShapes()
        For i As Integer = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            RecordPositionOfShape(PDCtl.ActivePage.Selection.ShapeRange.Item(i))
        Next
    End Sub

    ''' <summary>
    ''' Unmanaged shapes and shapes with no mapped control are skipped. The stored left/top and
    ''' width/height are the values the mouse-up handler restores on a locked form.
    ''' </summary>
    Private Sub RecordPositionOfShape(ByVal shp As POLARDRAW20Lib.Shape)
        If Not shp.Managed Then Exit Sub
        Dim ctl As MFFormControl = m_shapeToControl(m_form.PageNum)(shp.ID)
        If ctl Is Nothing Then Exit Sub
        ctl.FormLock_LockedPosition = New Point(shp.Left, shp.Top)
        ctl.FormLock_LockedSize = New Size(shp.Width, shp.Height)
    End Sub
End Class
