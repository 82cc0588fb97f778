Option Strict Off
Option Explicit On
Imports System.ComponentModel
Imports System.Collections.Generic
Imports POLARDRAW20Lib
Partial Public Class FormView

    Inherits System.Windows.Forms.Form

    Public Event OnRefreshJSSynchronization As OnRefreshJSSynchronizationEventHandler

    ' definition of a list used to hold the list of blobs in the form
    ' This hash table will map shapes to controls based on the fact
    ' that each control has a shapeID... this will facilitate proper
    ' display of properties in the control properties sheet

    ' For broken groups, which originally began with one control (checkbox group, radio
    ' button group, rating group), need to associate those broken shapes with new controls.
    ' The following shapeID array holds shapeIDs, but no information of whether the shapeID
    ' corresponds to the group, a sub-box or the text-style.  This information is know ONLY
    ' by the original MFFormControl whose CCXType and Name constitute the new controlType
    ' and name of the touched shape.

    ' Remember palette height when it is closed

#Region "Alignment functions"

    ' Align the selected objects at the left-most shape's left
    Public Sub AlignLeft()
        Dim i As Integer
        Dim hash As Hashtable = New Hashtable
        'Check form level Lock - UberLock
        If IsFormControlMoveLocked(True) Then Return

        'Get the absolute left-most shape's left
        Dim xminAbs As Integer = 1000000000
        ' The first pass only records positions. Every offset is therefore measured from where the
        ' shapes were before any of them moved.
        For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            Dim shp As Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
            Dim bbox As Rectangle = Utils.ShapeBoundingBox(shp)
            ' Entries are keyed by shape ID, so each selected shape needs a distinct ID;
            ' Hashtable.Add throws on a repeated key.
            hash.Add(shp.ID, bbox.Left)
            xminAbs = System.Math.Min(xminAbs, bbox.Left)
        Next i

        ' Rendering is turned off only after the lock check, so an early return never leaves it
        ' disabled. It is turned back on below, after the undo step closes.
        PDCtl.EnableRendering = False
        ' All moves are bracketed in one undo step, so a single undo restores the whole alignment.
        ' With an empty selection the step is still opened and closed, with nothing in it.
        BeginUndoStep()

        For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            Dim shp As Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
            ' For example, lefts 40, 10 and 25 give xminAbs 10 and offsets -30, 0 and -15, so
            ' every shape ends with its left at 10.
            Dim offset As Integer = xminAbs - hash(shp.ID)

            ' Need to move any relevant shape here
            shp.Move(offset, 0)
        Next i

        FinishUndoStep()

        PDCtl.EnableRendering = True
        PDCtl.Render()
    End Sub

    ' Align the selected objects at the top-most shape's top
    Public Sub AlignTop()
        Dim i As Integer
        Dim hash As Hashtable = New Hashtable
        'Check form level Lock - UberLock
        If IsFormControlMoveLocked(True) Then Return


        'Get the absolute top-most shape's top
        Dim yminAbs As Integer = 1000000000
        For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            Dim shp As Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
            Dim bbox As Rectangle = Utils.ShapeBoundingBox(shp)
            hash.Add(shp.ID, bbox.Top)
            yminAbs = Math.Min(yminAbs, bbox.Top)
        Next i

        PDCtl.EnableRendering = False
        BeginUndoStep()

        For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            Dim shp As Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
            Dim offset As Integer = yminAbs - hash(shp.ID)

            ' Need to move any relevant shape here
            shp.Move(0, offset)
        Next i

        FinishUndoStep()

        PDCtl.EnableRendering = True
        PDCtl.Render()
    End Sub

    ' Align the selected objects at the right-most shape's right
    Public Sub AlignRight()
        Dim i As Integer
        Dim hash As Hashtable = New Hashtable
        'Check form level Lock - UberLock
        If IsFormControlMoveLocked(True) Then Return
        'Get the absolute right-most shape's right
        Dim xmaxAbs As Integer = -1000000000
        For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            Dim shp As Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
            Dim bbox As Rectangle = Utils.ShapeBoundingBox(shp)
            hash.Add(shp.ID, bbox.Right)
            xmaxAbs = Math.Max(xmaxAbs, bbox.Right)
        Next i

        PDCtl.EnableRendering = False
        BeginUndoStep()

        For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            Dim shp As Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
            ' Offsets here are zero or positive. Rights 80 and 120 give xmaxAbs 120 and moves of
            ' 40 and 0.
            Dim offset As Integer = xmaxAbs - hash(shp.ID)

            ' Need to move any relevant shape here
            shp.Move(offset, 0)
        Next i

        FinishUndoStep()

        PDCtl.EnableRendering = True
        PDCtl.Render()
    End Sub

    ' Align the selected objects at the bottom-most shape's bottom
    Public Sub AlignBottom()
        Dim i As Integer
        Dim hash As Hashtable = New Hashtable
        'Check form level Lock - UberLock
        If IsFormControlMoveLocked(True) Then Return

        'Get the absolute bottom-most shape's bottom
        Dim ymaxAbs As Integer = -1000000000
        For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            Dim shp As Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
            Dim bbox As Rectangle = Utils.ShapeBoundingBox(shp)
            hash.Add(shp.ID, bbox.Bottom)
            ymaxAbs = Math.Max(ymaxAbs, bbox.Bottom)
        Next i

        PDCtl.EnableRendering = False
        BeginUndoStep()

        For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            Dim shp As Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
            Dim offset As Integer = ymaxAbs - hash(shp.ID)

            ' Need to move any relevant shape here
            shp.Move(0, offset)
        Next i


        FinishUndoStep()

        PDCtl.EnableRendering = True
        PDCtl.Render()
    End Sub

    Public Sub DistributeObjects(bHorizontal As Boolean, bVertical As Boolean, _
                                 xHAlignType As HorizontalAlignmentType, _
                                 xVAlignType As VerticalAlignmentType)
        Dim selRange As ShapeRange = PDCtl.ActivePage.Selection.ShapeRange
        'Check form level Lock - UberLock
        If IsFormControlMoveLocked(True) Then Return

        If Not bHorizontal And Not bVertical Then Exit Sub
        ' With fewer than three shapes there is nothing between the two end shapes to space out,
        ' so nothing happens.
        If selRange.Count < 3 Then Exit Sub

        PDCtl.EnableRendering = False
        BeginUndoStep()

        Dim xminAbs As Integer = 1000000000
        Dim yminAbs As Integer = 1000000000
        Dim xmaxAbs As Integer = -1000000000
        Dim ymaxAbs As Integer = -1000000000
        Dim i As Integer
        Dim alignedHCoord As Integer
        Dim alignedVCoord As Integer
        Dim xint As Integer
        Dim yint As Integer
        Dim xcurr As Integer
        Dim ycurr As Integer

        ' Get left-most/top-most shape's left/top key coordinate
        Dim xoffset As Integer
        Dim yoffset As Integer
        Dim aryX As ArrayList = New ArrayList
        Dim aryY As ArrayList = New ArrayList
        For i = 1 To _
            PDCtl.ActivePage.Selection.ShapeRange.Count
            Dim shp As Shape = PDCtl.ActivePage.Selection.ShapeRange.Item(i)

            Dim bbox As Rectangle = Utils.ShapeBoundingBox(shp)

            Select Case xHAlignType
                Case HorizontalAlignmentType.Left
                    alignedHCoord = bbox.Left
                Case HorizontalAlignmentType.Center
                    ' Assigning the Double from "/" to an Integer rounds to the nearest value,
                    ' with halves going to even. Left 0 and right 5 give 2, while left 0 and right
                    ' 7 give 4.
                    alignedHCoord = (bbox.Left + bbox.Right) / 2
                Case HorizontalAlignmentType.Right
                    alignedHCoord = bbox.Right
            End Select

            Select Case xVAlignType
                Case VerticalAlignmentType.Top
                    alignedVCoord = bbox.Top
                Case VerticalAlignmentType.Middle
                    alignedVCoord = (bbox.Top + bbox.Bottom) / 2
                Case VerticalAlignmentType.Bottom
                    alignedVCoord = bbox.Bottom
            End Select

            aryX.Add(New SortableShape(shp, alignedHCoord))
            aryY.Add(New SortableShape(shp, alignedVCoord))

            xminAbs = System.Math.Min(xminAbs, alignedHCoord)
            xmaxAbs = System.Math.Max(xmaxAbs, alignedHCoord)
            yminAbs = System.Math.Min(yminAbs, alignedVCoord)
            ymaxAbs = System.Math.Max(ymaxAbs, alignedVCoord)
        Next i

        Call LogLine(String.Format("num shapes: {0}", PDCtl.ActivePage.Selection.ShapeRange.Count))
        Call LogLine(String.Format("xmin/xmax: {0}/{1}", xminAbs, xmaxAbs))
        Call LogLine(String.Format("ymin/ymax: {0}/{1}", yminAbs, ymaxAbs))

        ' Account for both start and end shapes
        xint = (xmaxAbs - xminAbs) / (PDCtl.ActivePage.Selection.ShapeRange.Count - 1)
        ' The first and last shapes keep their key coordinate, so n shapes leave n - 1 gaps. For
        ' example, four centres spanning 0 to 90 give an interval of 30 and targets 0, 30, 60 and
        ' 90. The interval is rounded, so targets are the minimum plus whole multiples of it: a
        ' span of 100 over four shapes gives 33 and a last target of 99.
        yint = (ymaxAbs - yminAbs) / (PDCtl.ActivePage.Selection.ShapeRange.Count - 1)
        Call LogLine(String.Format("xint: {0}", xint))
        Call LogLine(String.Format("yint: {0}", yint))

        ' The SortableShape ordering decides which shape takes which slot. Each list is sorted on
        ' its own, so a shape can hold a different rank on each axis.
        aryX.Sort()
        aryY.Sort()
        Dim xhash As New Hashtable
        Dim yhash As Hashtable = New Hashtable
        xcurr = xminAbs
        ycurr = yminAbs
        ' Offsets are kept per axis in hashes keyed by the Shape object itself. When an axis is
        ' off, the offset is 0 but the entry is still added, so the lookups at the move always
        ' find both values.
        For Each s As SortableShape In aryX
            Dim xshape As Shape
            xshape = s.Shape

            If bHorizontal Then
                xoffset = xcurr - s.Coord
            Else
                xoffset = 0
            End If

            xhash.Add(xshape, xoffset)
            xcurr = xcurr + xint
        Next
        For Each s As SortableShape In aryY
            Dim yshape As Shape
            yshape = s.Shape

            If bVertical Then
                yoffset = ycurr - s.Coord
            Else
                yoffset = 0
            End If

            yhash.Add(yshape, yoffset)
            ycurr = ycurr + yint
        Next
        ' Each shape moves only once, with its horizontal and vertical offsets combined. aryX and
        ' aryY hold the same Shape objects, so looking up the object from aryX in yhash finds its
        ' entry.
        For Each s As SortableShape In aryX
            Dim xyshape As Shape
            xyshape = s.Shape
            xyshape.Move(xhash(xyshape), yhash(xyshape))
        Next

        FinishUndoStep()

        PDCtl.EnableRendering = True
        PDCtl.Render()
    End Sub

    ''' <summary>
    ''' Widths and/or heights are matched to the largest or smallest in the selection. Left and top
    ''' edges stay where they are.
    ''' </summary>
    Public Sub MatchObjectSize(ByVal bWidth As Boolean, _
                               ByVal bHeight As Boolean, _
                               ByVal bToLargest As Boolean)
        Dim selRange As ShapeRange
        Dim shp As Shape
        Dim i As Integer
        Dim xmin, ymin As Integer
        Dim xmax, ymax As Integer

        selRange = PDCtl.ActivePage.Selection.ShapeRange
        'Check form level Lock - UberLock
        If IsFormControlMoveLocked(True) Then Return
        ' Resizing counts as both a move and an edit, so either lock stops it.
        If IsFormControlEditLocked(True) Then Return

        If Not bWidth And Not bHeight Then Exit Sub
        If selRange.Count < 2 Then Exit Sub

        PDCtl.EnableRendering = False
        BeginUndoStep()

        xmin = 1000000000
        ymin = 1000000000
        xmax = -1000000000
        ymax = -1000000000
        For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            shp = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
            ' Sizes are compared by magnitude, so a width of -20 counts as 20. For example, widths
            ' 30, 50 and -20 give xmin 20 and xmax 50.
            xmin = System.Math.Min(xmin, Math.Abs(shp.Width))
            xmax = System.Math.Max(xmax, Math.Abs(shp.Width))
            ymin = System.Math.Min(ymin, Math.Abs(shp.Height))
            ymax = System.Math.Max(ymax, Math.Abs(shp.Height))
        Next i

        ' An exception stops the loop but is only logged. Shapes resized before it keep their new
        ' size, and the undo step and rendering are still closed and restored below.
        Try
            For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
                shp = PDCtl.ActivePage.Selection.ShapeRange.Item(i)

                If bWidth Then
                    Console.Write(shp.Name & ", width before = " & shp.Width)
                    If bToLargest Then
                        shp.Right = shp.Left + xmax
                    Else
                        shp.Right = shp.Left + xmin
                    End If
                    Console.WriteLine(", width after = " & shp.Width)
                End If

                If bHeight Then
                    If bToLargest Then
                        shp.Bottom = shp.Top + ymax
                    Else
                        shp.Bottom = shp.Top + ymin
                    End If
                End If
            Next i
        Catch ex As System.Exception
            Utils.DumpException(ex)
        End Try

        FinishUndoStep()

        PDCtl.EnableRendering = True
        PDCtl.Render()
    End Sub

    Public Sub EnumerateShapes()
    End Sub
#End Region


#Region "Internal functions"
    ' shows the JSIDE used for script authoring scoped to this window
    Public Sub DisplayJSIDE()
        Try
            Me.Cursor = Cursors.WaitCursor

            ' The editor is rebuilt when there is none or it is no longer loaded; otherwise the
            ' open one is brought forward. This means the OnIDEClosed handler is only ever
            ' attached to a new instance.
            If _JSIDE Is Nothing OrElse Not _JSIDE.IsLoaded Then
                ' assign the current view as a shell to be used by the JSIDE
                Dim frmJSIDE As New FrmScriptJSEditor(Me)
                _JSIDE = frmJSIDE

                ' enable KB interop
                System.Windows.Forms.Integration.ElementHost.EnableModelessKeyboardInterop(_JSIDE)

                ' add handler for IDE closed notifications
                AddHandler frmJSIDE.OnIDEClosed, AddressOf JSIDEClosed

                ' The editor is seeded with the form's current script before the sync event is
                ' raised and before the window is shown.
                _JSIDE.Script = Form.ScriptJS.Source

                RaiseEvent OnRefreshJSSynchronization(New JSEditorEventArgs(Me))

                Me.Cursor = Cursors.Default

                _JSIDE.Show()
            Else
                _JSIDE.Activate()
                Me.Cursor = Cursors.Default
            End If
        Catch ex As System.Exception
            Utils.DumpException(ex)
        Finally
            ' The cursor is reset here on every path, and any exception while opening the editor
            ' is logged.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ' called when the JSIDE is closing; combines and persists the changes back into the model
    Private Sub JSIDEClosed(ByVal e As JSEditorEventArgs)
        EmitUpdatedCombinedDesignerJSIDEScripts(e.JSIDE.Script)
    End Sub

    ' pass in the JSIDE seeded script; build the designer script from the pinned selectors into function calls
    Friend Function EmitUpdatedCombinedDesignerJSIDEScripts(ByVal JSIDEScript As String) As String
        ' take the buffer from the JSIDE
        Form.ScriptJS.Source = JSIDEScript

        ' extract the auto-generated code from the form's widget model and serialize as string into the appropriate member
        Call Form.ScriptJS.BuildAutoValidateScriptJS(Me.Form)

        ' Source is read after BuildAutoValidateScriptJS has run on the editor's text. Setting
        ' Dirty makes closing the window ask to save.
        Dirty = True
        Return Form.ScriptJS.Source
    End Function
#End Region

#Region "View forms event handlers"
    Private Sub FormView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set up the current size as 80% of the mdi parent 
        Height = MdiParent.ClientSize.Height * 0.8
        ' For example, an MDI client width of 1000 gives a width of 800; the height follows the
        ' same 80% rule.
        Width = MdiParent.ClientSize.Width * 0.8

        ' The position is computed from the window's size after the resize above.
        Me.Left = ((Me.ParentForm.Width - Me.Width) / 2)
        Me.Top = ((Me.ParentForm.Height - Me.Height) / 2)
    End Sub

    Private Sub StatusBar1_PanelClick(ByVal sender As Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles StatusBar1.PanelClick
        UpdateStatusBar()
    End Sub

    ' double-click triggers an in-proc garbage collection, use only
    ' for debugging
    Private Sub StatusBar1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles StatusBar1.DoubleClick
        Dim oldMem As Integer
        Dim p As Process = Process.GetCurrentProcess


        oldMem = p.MinWorkingSet.ToInt32

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Passing generation 2 makes this a full collection of all generations.
        GC.Collect(2)

        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub FormView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If (e.Modifiers And Keys.Control) = 0 Then Return

        Select Case e.KeyCode
            ' Each zoom direction accepts both the numeric keypad key and the main-keyboard key.
            Case Keys.Add, Keys.Oemplus
                ZoomIn()
                e.Handled = True

            Case Keys.Subtract, Keys.OemMinus
                ZoomOut()
                e.Handled = True

        End Select

    End Sub

    Private Sub FormView_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Dirty Then
            Select Case Globals.MFDMsgBox(String.Format(rm.GetString("Ques_SaveChanges"), m_form.Name), _
                                            MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Yes
                    ' A failed save cancels the close, so unsaved changes are not lost.
                    If Not Save() Then
                        e.Cancel = True
                    End If

                Case MsgBoxResult.No
                    ' do nothing

                Case MsgBoxResult.Cancel
                    e.Cancel = True
            End Select
        End If

        If Not e.Cancel Then
            ' The auto-save file is deleted only when the close goes ahead. In VB, a name that is
            ' Nothing also compares equal to "", so no delete is attempted.
            If m_AutoSaveFileName <> "" Then
                IO.File.Delete(m_AutoSaveFileName)
            End If
        End If

        ' The view is removed from the main window only when the close is not cancelled.
        If Not e.Cancel Then
            CType(MdiParent, MainForm).RemoveFormView(Me)
        End If
    End Sub

    Private Sub FormView_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not m_form Is Nothing Then
            Dim i As Integer

            For i = 0 To m_form.PageCount - 1
                Dim eachPD As AxPOLARDRAW20Lib.AxPOLARDraw

                ' Page controls are keyed 0 to PageCount - 1, and a page with no control is
                ' skipped.
                If m_PDCtls.Contains(i) Then
                    eachPD = m_PDCtls(i)
                    eachPD.Dispose()
                    eachPD = Nothing

                    m_PDCtls.Remove(i)
                End If
            Next
        End If

        m_PDCtls = Nothing

        ' The scratch control is not in m_PDCtls, so it is disposed on its own.
        m_scratchPD.Dispose()
        m_scratchPD = Nothing

        m_form = Nothing

        RegMgr.WriteDwordValue("FieldList_Width", FieldList.Width, "")
        RegMgr.WriteDwordValue("Palette_Height", m_nPaletteHeight, "")
    End Sub
#End Region

#Region "Shape functions"
    Private Sub BeginUndoStep()
        PDCtl.BeginUndoStep()
    End Sub

    Private Sub FinishUndoStep()
        PDCtl.FinishUndoStep()
    End Sub

    ' This subroutine is called when a checkboxgroup is clicked on, via a single click,
    ' to its text.  When clicked on, to edit its text, the group is expanded, combining
    ' the subbox(s) to produce the single box.  When finished with editing, that is when
    ' clicked away from the group, the group is then collapsed, making the group a single
    ' click in the PD control. 
    '
    ' The expansion routine does not use our internal classes to perform the break
    ' instead it uses the PD control directly. Hence, the section of code below does not
    ' use the PDCtrl class.  Note, this further implies that PD control must also add
    ' the proper CCX information.
    '
    ' As designed, this routine expands the CB group that w/o the band control and which
    ' displays the text on the top of it.  Therefore, we have this case always when a 
    ' CB group is selected on the form.  Because it doesn't use the band and has a top 
    ' offset then we have only one checkbox shape.
    Private Sub BreakGroup(ByRef xctl As MFFormControl, ByRef xshape As Shape)
        ' [07/20/2004] It could very well happen that the shape that represents a checkbox
        ' or radiobutton group is in fact a single box, indicating the box needs no text
        ' On any UNDO operation we should not touch that single box anymore... BreakGroup
        ' will do a great job of screwing up the single box as this single box seems to be
        ' of no group at all.
        'Check form level Lock - UberLock
        If IsFormControlMoveLocked(True) Then Return
        ' Both locks are checked before rendering is turned off, so returning early never leaves
        ' rendering disabled.
        If IsFormControlEditLocked(True) Then Return

        ' This check comes before any undo step is opened, so skipping the shape leaves no empty
        ' undo entry behind.
        If xshape.Name = "GT0" Then
            Call LogLine("[BreakGroup] can't break single-box, no caption checkboxgroup: " & xshape.Name)
            Exit Sub
        End If

        ' Ungrouping a multi-shape object will cause a shape, multi-shape or single-shape
        ' object separate from the multi-shape object.  In its simplest form, checkbox
        ' group and radio button group consist of multiple boxes.  On ungrouping or
        ' breaking the group it might become a single box.  As long as the ungrouping
        ' doesn't involve the changing of the form, it is persistent in the new group
        ' regardless of the type.
        ' Here, therefore, we depart from the Globals.PDCtl class idiom and maintain
        ' UI elements only that is the shapes, internal to PD.  Do not record the undo 
        ' step for this low-level maintenance of the PDControl.

        ' Make sure the screen isn't changing while we're doing this
        PDCtl.EnableRendering = False

        Call LogLine("[BreakGroup] breaking group: " & xshape.Name)

        Dim undoobj As New UndoBreakGroup
        Dim undoflg As Boolean
        Dim i, idx As Integer
        undoobj.GroupID = xctl.ShapeID
        undoobj.SetFormControl(xctl.Name)


        ' Start a new undo here.  Since we are breaking group, this previous object should be deleted
        ' At this point I reexmaine this routine for the following, there are many things to be deleted
        ' Isa, and original group.  This routine is to expand the group to group and box items so as to 
        ' enable their modification.  Like checkbox group 3 cb only box and text(if exists) can be modified
        ' What I do here is to delete the original group and add these new group and box item shapes to its
        ' property such that it becomes labelguid as the original group.
        BeginUndoStep()

        ' PD's own undo recording is paused for the ungroup, so this break is undone through the
        ' UndoBreakGroup object queued below instead. Recording is switched back on before the
        ' step closes.
        PDCtl.RecordUndo = False

        ' Clearing the selection first makes the ungroup act on this one shape. Afterwards the
        ' selection holds the shapes it produced, and the loop below collects them.
        PDCtl.ActivePage.Selection.Clear()
        xshape.AddToSelection()

        ' turn off the lock on ungroupable otherwise we can't ungroup
        xshape.Ungroupable = False

        ' now strip away the grouping applied to this shape
        PDCtl.ActivePage.Selection.ShapeRange.Ungroup(False)

        ' The same list is reused on every break, so it is emptied before the new IDs are
        ' collected.
        m_aryBrokenGroup.Clear()

        ' Now that we have the entire set of newly produced shapes, we need to do two
        ' things to them:
        ' 1.  Create new MFFormControls for each shape
        ' 2.  Add each shape as a member to the ShapeRange collection in MFFormControl
        For i = 1 To PDCtl.ActivePage.Selection.ShapeRange.Count
            Dim shp As Shape
            shp = PDCtl.ActivePage.Selection.ShapeRange.Item(i)
            m_aryBrokenGroup.Add(shp.ID)
            shp.Lock.AgainstDeletion = True
            Call LogLine("[BreakGroup] new shape: " & shp.Name)
        Next

        undoobj.ShapeIDs = m_aryBrokenGroup

        ' Here we keep the new shapes produced by the Ungroup method to 
        ' this PDShapeRange instance
        PDCtl.RecordUndo = True
        FinishUndoStep()
        ' The undo buffer returns an index, and that index ties the PD client command to undoobj.
        idx = CType(MdiParent, MainForm).UndoBuffer.Add(undoobj)

        undoflg = False
        Try
            ' This command forces PD either to save the shapes that are produced
            ' by unrgrouping the checkbox group or any other action we want to
            ' capture for turning back the PDUndo
            PDCtl.AddClientCommand(idx, 1)
        Catch ex As System.Exception
            Utils.DumpException(ex)
            undoflg = True
        End Try

        ' The part IDs alone do not say which one is the group, a box or the text. Only the
        ' original control carries the type and name the parts will take.
        m_ctlBrokenGroupCtl = xctl
        ' The following remove set of code basically works with the update shapeToControl hashtable
        ' where shapes become associated with controls. That is exactly what we don't want here as
        ' we are breaking the group to produce group sub-shape which consequently no longer need
        ' be only associated with the control whose the shapeID is normally in the collection.
        ' We can treat the shapeID remove here.  And this shapeID normally represents the 
        ' the shape that is passed as agument now... the shape to be deleted! We can very well
        ' assume that.
        ' Uncouple the shape from its control... idea is that we are treating a new collection
        ' of shapes as the result of BreakGroup, so there is no need to link those shapes together
        ' just yet. At the point of deleting the form control which uses this shapeID together 
        ' with other control properties when saving the form, this association is restored. Then
        ' we are dealing with the deleted version of this collection of shapes.  [17 Jul 2004]
        m_shapeToControl(m_form.PageNum).Remove(xshape.ID)

        PDCtl.EnableRendering = True
        ' If the client command could not be added, the break is reversed once rendering is back
        ' on. That way no broken group is left without its undo entry.
        If undoflg Then UnbreakGroup()
        PDCtl.Render()
    End Sub

#End Region


End Class
