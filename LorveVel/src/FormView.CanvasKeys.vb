' Handles keyboard, mouse, selection, undo/redo and copy events raised by the drawing control
' PDCtl for a form page, and runs the text-edit and grid dialogs. Key presses go through
' PDCtls_KeyDownEvent, which switches drawing modes and nudges the selection, and
' PDCtls_KeyUpEvent, which zooms, groups, reorders and turns pages. The field m_nLastKeyDown links
' the two handlers, so a plain key release acts only after a matching press. Shapes map to form
' controls through m_shapeToControl, indexed first by page number and then by shape ID; the
' undo/redo, status-text and copy handlers all read it. The selection handler, the group shortcuts
' and the undo commands share the broken-group state (m_aryBrokenGroup, m_ctlBrokenGroupCtl). Grid
' spacing is stored on the control multiplied by 10000, and Nudge and GridRulerSettings divide or
' multiply by that factor.
Imports System.ComponentModel
Imports System.Text
Imports TalroVel.ElroVel.BizRules
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports TalroVel.ElroVel.ElroVelComponent
Imports TD.SandBar
Imports LorveVel.UReport
Imports AxPOLARDRAW20Lib
Imports POLARDRAW20Lib

Partial Public Class FormView
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " FormView: Class Level Variables "

#End Region
#Region " FormView: Lifetime Events "

    Private Sub EditRichText()
        Dim shp As Shape, strTmp As String, dlg As FrmRichText, i As Integer

        ' Expects at least one selected shape. Only the first shape's RTF seeds the dialog, even
        ' when several shapes are selected.
        shp = CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Item(1)
        strTmp = CType(shp.Text, IPDText).RTFText

        dlg = New FrmRichText(m_form.DPrefs)

        ' An empty RTF string means the shape has no rich text yet, so the dialog starts from the
        ' document's default typeface, size and style.
        If strTmp = "" Then
            dlg.Typeface = m_form.DPrefs.FontTypeface
            dlg.FontSize = m_form.DPrefs.FontSize
            dlg.FontStyle = m_form.DPrefs.FontStyle
            Dim oFont As New Font(m_form.DPrefs.FontTypeface, m_form.DPrefs.FontSize, m_form.DPrefs.FontStyle)
            dlg.SpellCheckRichText1.Font = oFont
            dlg.EditString = strTmp
        Else
            dlg.EditString = strTmp
        End If

        ' An exception from the dialog is logged and not rethrown, so the write-back below still
        ' runs.
        Try
            If dlg.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If
        Catch e As System.Exception
            Utils.DumpException(e)
        End Try

        strTmp = dlg.EditString

        ' Every selected shape gets the same RTF, whatever its type. The selection is re-read on
        ' each pass rather than cached.
        For i = 1 To CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Count
            shp = CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Item(i)
            CType(shp.Text, IPDText).RTFText = strTmp
        Next

        ' Rendering is enabled and a redraw forced, so the edited text shows at once.
        PDCtl.EnableRendering = True
        PDCtl.Render()

    End Sub

    Private Sub EditPlainText()
        Dim shp As Shape, strTmp As String, dlg As FrmPlainText, shps As ArrayList, _
            i As Integer

        ' Only the first selected shape's lock is tested. If that shape is locked against text
        ' changes, no dialog appears and nothing changes.
        shp = CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Item(1)

        If CType(shp.Lock, IPDLock).AgainstTextChange Then
            Exit Sub
        End If
        strTmp = CType(shp.Text, IPDText).Plain

        dlg = New FrmPlainText
        dlg.EditString = strTmp
        ' Cancelling leaves every shape untouched and opens no undo step.
        If dlg.ShowDialog <> DialogResult.OK Then
            Exit Sub
        End If
        strTmp = dlg.EditString

        ' All the text updates below form one undo step, so a single undo restores every changed
        ' shape.
        PDCtl.BeginUndoStep()

        ' Rendering is off during the loop, so the control redraws once after all shapes change
        ' rather than once per shape.
        PDCtl.EnableRendering = False
        shps = New ArrayList
        For i = 1 To CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Count
            shp = CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Item(i)
            ' Only plain text shapes in the selection are updated; other selected shapes keep
            ' their content.
            If shp.Type = polShapeType.polShapeText Then
                CType(shp.Text, IPDText).Plain = strTmp
            End If
        Next

        PDCtl.EnableRendering = True
        PDCtl.Render()

        PDCtl.FinishUndoStep()

    End Sub

    ''' <summary>
    ''' Moves the selection one grid step per press, or 10 units when snapping is off or Ctrl
    ''' is held. The move is bracketed as a single undo step.
    ''' </summary>
    Private Sub Nudge(ByVal dx As Integer, ByVal dy As Integer, ByVal controlKey As Boolean)
        BeginUndoStep()
        ' Snap to grid unless the control key is held.
        If m_bSnapGrid And Not (controlKey) Then
            ' The grid values hold the spacing multiplied by 10000 (see GridRulerSettings), so
            ' dividing gives units per step. For example, a HorizontalGrid of 1440000 with dx = 1
            ' moves 144 units right, and dy = -1 with the same vertical grid moves 144 units up.
            CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Move(CInt(PDCtl.HorizontalGrid * dx / 10000), CInt(PDCtl.VerticalGrid * dy / 10000))
        Else
            ' A free nudge is a fixed 10 units per press: Right moves +10 on X and Up moves -10 on
            ' Y.
            CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Move(10 * dx, 10 * dy)
        End If
        FinishUndoStep()
    End Sub

    Private Sub PDCtls_KeyDownEvent(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_KeyDownEvent)
        Dim ctlKey As Boolean = False

        ' m_bIgnoreKeystrokes silences this handler completely, including the m_nLastKeyDown
        ' tracking that PDCtls_KeyUpEvent relies on.
        If Me.m_bIgnoreKeystrokes Then
            Exit Sub
        End If
        ' Hotkey assignment
        If e.shift = 1 Then
            ' e.shift is a modifier bit mask (1 = Shift, 2 = Ctrl, as also tested in
            ' PDCtls_KeyUpEvent). Shift alone selects a shape-drawing mode; Shift combined with
            ' any other modifier falls to the Else branch.
            Select Case e.keyCode
                Case Keys.L
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddLine)
                Case Keys.R
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddRectangle)
                Case Keys.E
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddEllipse)
                Case Keys.T
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddText)
                Case Keys.H
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddRichText)
                Case Keys.O
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddRoundRectangle)
                Case Keys.P
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddPolygon)
                Case Keys.I
                    If Me.IsFormPageEditLocked(True) = False Then
                        CType(Me.MdiParent, MainForm).AddPicture()
                    End If
            End Select
        Else
            ' Recorded so that PDCtls_KeyUpEvent acts only on a release that matches this press.
            ' Presses with Shift alone never record here.
            m_nLastKeyDown = e.keyCode

            ' Only Ctrl alone (e.shift = 2) gives a free nudge; Ctrl+Shift (3) and other
            ' combinations still snap to the grid.
            If e.shift = 2 Then
                ctlKey = True
            End If

            ' Arrow keys nudge with any modifier except Shift alone, but only when neither the
            ' page nor control movement is locked.
            Select Case e.keyCode
                Case Keys.Up
                    If IsFormPageEditLocked(True) Then Exit Select
                    If IsFormControlMoveLocked(True) Then Exit Select
                    Nudge(0, -1, ctlKey)
                Case Keys.Down
                    If IsFormPageEditLocked(True) Then Exit Select
                    If IsFormControlMoveLocked(True) Then Exit Select
                    Nudge(0, 1, ctlKey)
                Case Keys.Left
                    If IsFormPageEditLocked(True) Then Exit Select
                    If IsFormControlMoveLocked(True) Then Exit Select
                    Nudge(-1, 0, ctlKey)
                Case Keys.Right
                    If IsFormPageEditLocked(True) Then Exit Select
                    If IsFormControlMoveLocked(True) Then Exit Select
                    Nudge(1, 0, ctlKey)
                ' Delete does nothing here beyond the lock checks. PDCtls_KeyUpEvent marks the
                ' document dirty when the key is released.
                Case Keys.Delete
                    If IsFormPageEditLocked(True) Then Exit Sub
                    If IsFormControlDeleteLocked(True) Then Exit Sub
            End Select

            ' Any remaining modifier (Ctrl = 2, Ctrl+Shift = 3 or higher bits) stops here, so the
            ' single-letter mode keys below fire only when no modifier is held.
            If e.shift > 0 Then
                Exit Sub
            End If

            ' Keys listed in Globals.DisabledKeys suppress only the single-letter shortcuts below;
            ' the arrow nudges above have already run.
            If Globals.DisabledKeys.Contains(CInt(e.keyCode)) Then
                Exit Sub
            End If

            ' Without Shift the same letters choose different modes. For example, T chooses
            ' AddCTextGroup here but AddText with Shift.
            Select Case e.keyCode
                Case Keys.Enter
                    QuickEdit()
                Case Keys.S
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.Sel)
                Case Keys.R
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.Rotate)
                Case Keys.T
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddCTextGroup)
                Case Keys.C
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddCheckboxGroup)

                Case Keys.F
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddFreeform)
                Case Keys.P
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddPicklist)
                Case Keys.I
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddInkEdit)
                Case Keys.G
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddGPS)
                Case Keys.H
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddHotspot)
                Case Keys.B
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddBarcode)
                Case Keys.A
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddAudioAnnotation)
                Case Keys.D
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddHidden)
                Case Keys.L
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddDynamicLabel)

                Case Keys.M
                    CType(Me.MdiParent, MainForm).SetMode(FPMode.AddImageAnnotation)

            End Select
        End If
    End Sub

    Private Sub PDCtls_KeyUpEvent(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_KeyUpEvent)

        If Me.m_bIgnoreKeystrokes Then
            Exit Sub
        End If

        ' Any e.shift above 1 is handled here and always exits. Inside, only combinations that
        ' include Ctrl (bit 2) act, so a value such as 4 without bit 2 does nothing.
        If e.shift > 1 Then
            If e.shift And 2 Then
                ' Ctrl with + or - zooms.
                If (e.keyCode = Keys.Oemplus) OrElse (e.keyCode = Keys.Add) Then
                    If e.shift And 2 Then
                        Me.ZoomIn()
                    End If
                ElseIf (e.keyCode = Keys.OemMinus) OrElse (e.keyCode = Keys.Subtract) Then
                    If e.shift And 2 Then
                        Me.ZoomOut()
                    End If
                ElseIf e.keyCode = Keys.U Then
                    ' Grouping is disabled while a group is broken.
                    If HasBrokenGroup() Then
                        Beep()
                        Exit Sub
                    Else
                        UnGroup()
                    End If
                ElseIf e.keyCode = Keys.G Then
                    ' Grouping is disabled while a group is broken.
                    If HasBrokenGroup() Then
                        Beep()
                        Exit Sub
                    End If
                    Group()
                ElseIf e.keyCode = Keys.OemOpenBrackets Then
                    ' CheckForBrokenGroup runs before reordering. With Shift also held (e.shift =
                    ' 3) the selection goes fully to the back; with Ctrl alone it moves back one
                    ' level.
                    CheckForBrokenGroup()
                    If (e.shift And 1) Then
                        CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).ZOrder(polZOrderCmd.polSendToBack)
                    Else
                        CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).ZOrder(polZOrderCmd.polSendBackwardOne)
                    End If
                ElseIf e.keyCode = Keys.OemCloseBrackets Then
                    ' CheckForBrokenGroup runs before reordering. Ctrl+Shift brings the selection
                    ' fully to the front; Ctrl alone moves it forward one level.
                    CheckForBrokenGroup()
                    If (e.shift And 1) Then
                        CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).ZOrder(polZOrderCmd.polBringToFront)
                    Else
                        CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).ZOrder(polZOrderCmd.polBringForwardOne)
                    End If
                End If
            End If
            Exit Sub
        ElseIf e.keyCode <> m_nLastKeyDown Then
            ' A release that does not match the last recorded press only clears the tracking. Page
            ' turns and Delete therefore need a press and a release of the same key.
            m_nLastKeyDown = -1
            Exit Sub
        End If

        ' Tracking is cleared before acting, so each press triggers at most one action. For
        ' example, PageDown pressed then released turns one page, and a second release with no new
        ' press is ignored.
        m_nLastKeyDown = -1
        Select Case e.keyCode
            Case Keys.PageUp
                Me.PrevPage()
            Case Keys.PageDown
                Me.NextPage()
            Case Keys.Delete
                ' Deletion itself does not happen here; a completed Delete press only marks the
                ' document dirty.
                Me.Dirty = True
        End Select


    End Sub


    Private Sub PDCtls_MouseMoveEvent(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_MouseMoveEvent)
        Dim x As Long, y As Long, s As String

        x = e.x
        y = e.y


        ' PixelsToUnits rewrites x and y in place, converting control pixels to drawing units.
        Me.PDCtl.ActiveWindow.PixelsToUnits(x, y)

        ' Adding the viewport origin and subtracting the page origin gives a page-relative
        ' position. For example, x = 500 after conversion, with viewport origin 1000 and page
        ' origin 200, becomes 1300.
        x = x + Me.PDCtl.ActiveWindow.ViewportOriginX - Me.PDCtl.ActivePage.OriginX
        y = y + Me.PDCtl.ActiveWindow.ViewportOriginY - Me.PDCtl.ActivePage.OriginY


        ' ConvertFromTwips turns the twip position into ruler units, shown to two decimals with
        ' the unit name in status panel 3.
        s = "X,Y = (" & Me.ConvertFromTwips(x).ToString("0.00") & " " & GetRulerUnitsName() & ", " & Me.ConvertFromTwips(y).ToString("0.00") & " " & GetRulerUnitsName() & ")"
        StatusBar1.Panels(3).Text = s

    End Sub


#End Region
#Region " Clipboard "

    Private Sub PDCtls_ClientUndo(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_ClientUndoEvent)
        Dim o As AxPOLARDRAW20Lib.AxPOLARDraw = CType(sender, AxPOLARDRAW20Lib.AxPOLARDraw)

        ' e.lUndoID keys the MainForm undo buffer, and its entry must be an UndoCmd. Only the
        ' three command types below do work; any other type just gets the refresh at the end.
        Dim cmd As UndoCmd = CType(CType(Me.MdiParent, MainForm).UndoBuffer(e.lUndoID), UndoCmd)

        Select Case cmd.Type

            Case UndoCmd.UndoCmdType.CtlProp
                Dim ctlprop As UndoCtlProp = CType(cmd, UndoCtlProp)
                ' The current name is read from the control at AfterID before the undo runs, so it
                ' is still available as the old name. When Undo returns True, RenameFollows points
                ' rules and datapaths from that name to the restored control at BeforeID.
                Dim strName As String = CType(m_shapeToControl.Item(m_form.PageNum)(ctlprop.AfterID), MFFormControl).Name
                If ctlprop.Undo(m_shapeToControl.Item(m_form.PageNum), m_formPage.ControlList, m_form) Then
                    RenameFollows(strName, m_shapeToControl.Item(m_form.PageNum)(ctlprop.BeforeID))
                End If

            Case UndoCmd.UndoCmdType.BreakGroup
                Dim bg As UndoBreakGroup = CType(cmd, UndoBreakGroup)
                ' Broken-group commands work directly on the view's broken-group fields, the page
                ' control list and the current page's shape map.
                bg.Undo(m_aryBrokenGroup, m_ctlBrokenGroupCtl, m_formPage.ControlList, m_shapeToControl.Item(m_form.PageNum))
            Case UndoCmd.UndoCmdType.UnbreakGroup
                Dim ubg As UndoUnbreakGroup = CType(cmd, UndoUnbreakGroup)
                ubg.Undo(m_aryBrokenGroup, m_ctlBrokenGroupCtl, m_formPage.ControlList, m_shapeToControl.Item(m_form.PageNum))
        End Select

        ' Every undo, whatever its type, rebuilds the name hash and flags the field list for
        ' refresh.
        Me.RebuildNameHash()
        m_bFieldListDirty = True


    End Sub

    Private Sub PDCtls_ClientRedo(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_ClientRedoEvent)
        Dim o As AxPOLARDRAW20Lib.AxPOLARDraw = CType(sender, AxPOLARDRAW20Lib.AxPOLARDraw)

        Dim cmd As UndoCmd = CType(CType(Me.MdiParent, MainForm).UndoBuffer(e.lUndoID), UndoCmd)

        Select Case cmd.Type

            Case UndoCmd.UndoCmdType.CtlProp
                Dim ctlprop As UndoCtlProp = CType(cmd, UndoCtlProp)
                ' Redo mirrors undo: the name is taken from the control at BeforeID first, and
                ' references then move to the control at AfterID.
                Dim strName As String = CType(m_shapeToControl.Item(m_form.PageNum)(ctlprop.BeforeID), MFFormControl).Name
                If ctlprop.Redo(m_shapeToControl.Item(m_form.PageNum), m_formPage.ControlList, m_form) Then
                    RenameFollows(strName, m_shapeToControl.Item(m_form.PageNum)(ctlprop.AfterID))
                End If

            Case UndoCmd.UndoCmdType.BreakGroup
                Dim bg As UndoBreakGroup = CType(cmd, UndoBreakGroup)
                bg.Redo(m_aryBrokenGroup, m_ctlBrokenGroupCtl, m_formPage.ControlList, m_shapeToControl.Item(m_form.PageNum))

            Case UndoCmd.UndoCmdType.UnbreakGroup
                Dim ubg As UndoUnbreakGroup = CType(cmd, UndoUnbreakGroup)
                ubg.Redo(m_aryBrokenGroup, m_ctlBrokenGroupCtl, m_formPage.ControlList, m_shapeToControl.Item(m_form.PageNum))

        End Select

        Me.RebuildNameHash()
        m_bFieldListDirty = True


    End Sub

    ''' <summary>
    ''' An undone or redone rename reaches the validation rules and datapaths, as the edit did.
    ''' </summary>
    Private Sub RenameFollows(ByVal strOldName As String, ByVal xctl As MFFormControl)
        UpdateValidationRules(strOldName, xctl)
        UpdateDatapaths(strOldName, xctl)
    End Sub

#End Region
#Region " Misc "

    Private Sub UpdateSelectionText()
        Dim sr As ShapeRange, ctl As MFFormControl
        Dim s As String, shp As Shape, x As Single, y As Single, dx As Single, dy As Single
        Dim fmat As String

        sr = CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange
        s = ""
        ' Status panel 4 describes the selection only when exactly one shape is selected; any
        ' other count leaves s empty and clears the panel.
        If CType(sr, IPDShapeRange).Count = 1 Then
            shp = CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Item(1)

            ' Decimals follow the ruler units: one for pixels, two for centimetres and inches, and
            ' none for points, twips or any other unit.
            fmat = "0"
            Select Case PDCtl.RulerMeasurementUnits
                Case polMeasurementUnits.polPixels
                    fmat = "0.0"
                Case polMeasurementUnits.polCentimeters
                    fmat = "0.00"
                Case polMeasurementUnits.polInches
                    fmat = "0.00"
                Case polMeasurementUnits.polPoints
                    fmat = "0"
                Case polMeasurementUnits.polTwips
                    fmat = "0"
            End Select

            x = Me.ConvertFromTwips(CType(shp, IPDShape).Left)
            y = Me.ConvertFromTwips(CType(shp, IPDShape).Top)
            ' Width and height run from the selection range's left and top edges to the shape's
            ' right and bottom edges, then are converted from twips.
            dx = Me.ConvertFromTwips(CType(shp, IPDShape).Right - CType(sr, IPDShapeRange).Left)
            dy = Me.ConvertFromTwips(CType(shp, IPDShape).Bottom - CType(sr, IPDShapeRange).Top)

            ' Managed shapes are named after their form control, found in the current page's shape
            ' map. Hidden and audio-annotation controls clear the panel and return without showing
            ' geometry.
            If CType(shp, IPDShape).Managed Then
                ctl = CType(m_shapeToControl.Item(m_form.PageNum).Item(CType(shp, IPDShape).ID), MFFormControl)
                If ctl IsNot Nothing Then
                    If ctl.ShapeType = MFForm.ShapeType.Hidden OrElse ctl.ShapeType = MFForm.ShapeType.AudioAnnotation Then
                        StatusBar1.Panels.Item(4).Text = ""
                        Exit Sub
                    End If

                    s = ctl.ShapeTypeNameString
                End If
            Else
                ' Unmanaged rectangles are told apart by content: a picture fill takes precedence
                ' over rich text, and a rectangle with neither counts as a plain rectangle.
                If CType(shp, IPDShape).Type = polShapeType.polShapeRectangle Then
                    If CType(CType(shp, IPDShape).Fill, IPDFill).Type = polFillType.polFillPicture Then
                        s = Globals.rm.GetString("pst_Picture")

                    ElseIf CType(CType(shp, IPDShape).Text, IPDText).RTFText <> "" Then
                        s = Globals.rm.GetString("pst_RichText")
                    Else
                        s = Globals.rm.GetString("pst_Rectangle")
                    End If
                ElseIf CType(shp, IPDShape).Type = polShapeType.polShapeRoundedRectangle Then
                    s = Globals.rm.GetString("pst_RoundRectangle")
                ElseIf CType(shp, IPDShape).Type = polShapeType.polShapeOval Then
                    s = Globals.rm.GetString("pst_Ellipse")
                ElseIf CType(shp, IPDShape).Type = polShapeType.polShapeText Then
                    s = Globals.rm.GetString("pst_PlainText")
                ElseIf CType(shp, IPDShape).Type = polShapeType.polShapeLine Then
                    s = Globals.rm.GetString("pst_Line")
                ElseIf CType(shp, IPDShape).Type = polShapeType.polShapeFreeform Then
                    s = Globals.rm.GetString("pst_Freeform")
                End If

            End If

            ' Any shape not matched above, including a managed shape with no mapped control, falls
            ' back to the generic name.
            If s = "" Then
                s = Globals.rm.GetString("Shape")
            End If
            ' The result looks like '<name>: 1.50 x 0.75 at 2.00, 3.00' in inches, giving the size
            ' first and the top-left position second.
            s = s & ": " & dx.ToString(fmat) & " x " & dy.ToString(fmat) _
                & " at " & x.ToString(fmat) & ", " & y.ToString(fmat)

        End If

        StatusBar1.Panels.Item(4).Text = s
    End Sub

    ' Called whenever the selection changes on the page.
    Private Sub PDCtls_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim i As Integer, shp2 As Shape, shp As Shape, ok As Boolean, j As Integer
        Dim hash As New Hashtable   ' Stores the ids in the selection.

        ' m_nFirstSelected is cleared for an empty selection and set for a single shape. With two
        ' or more shapes it keeps its earlier value, so a selection grown one shape at a time
        ' keeps the ID of its first shape.
        If CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange.Count = 0 Then
            m_nFirstSelected = -1
        ElseIf CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange.Count = 1 Then
            m_nFirstSelected = CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Item(1).ID
        End If

        ' While a group is broken, check whether the selection left the broken group.
        If Me.m_bIgnoreSelChange = False And m_aryBrokenGroup.Count > 0 And CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange.Count > 0 Then
            ' The selected IDs are saved first, so the selection can be rebuilt after UnbreakGroup
            ' runs.
            For i = 1 To CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange.Count
                hash.Add(CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Item(i).ID, 1)
            Next

            For i = 1 To CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange.Count
                ' If a selected shape is not in the group
                shp2 = CType(CType(CType(PDCtl.ActivePage, IPDPage).Selection, IPDSelection).ShapeRange, IPDShapeRange).Item(i)
                ok = False
                ' A linear scan of the broken group's IDs; a match jumps to the next selected
                ' shape.
                For j = 0 To m_aryBrokenGroup.Count - 1 Step 1
                    If CType(shp2, IPDShape).ID = m_aryBrokenGroup(j) Then
                        ok = True
                        GoTo NxtShp
                    End If
                Next
                ' Unbreak the group.
                PDCtl.EnableRendering = False
                ' The first selected shape outside the broken group ends the scan. The group is
                ' unbroken once, and rendering stays off until the selection is restored.
                UnbreakGroup()
                GoTo setselset
NxtShp:
            Next i

        End If

        ' m_bIgnoreSelChange suppresses the broken-group check for exactly one selection change
        ' and is cleared here. The unbreak path never reaches this line, because it runs only when
        ' the flag is False.
        If Me.m_bIgnoreSelChange Then
            Me.m_bIgnoreSelChange = False
        End If
        GoTo UpdateSel

setselset:
        ' A shape outside the actively broken group has been clicked: restore the selection.
        CType(Me.PDCtl.ActivePage, IPDPage).Selection.Clear()

        ' Every page shape whose ID was saved before the unbreak is added back, so the user keeps
        ' the same selection.
        For i = 1 To CType(Me.PDCtl.ActivePage, IPDPage).Shapes.Count
            shp = CType(Me.PDCtl.ActivePage, IPDPage).Shapes.Item(i)
            If hash.Contains(CType(shp, IPDShape).ID) = True Then
                CType(shp, IPDShape).AddToSelection()
            End If
        Next

        PDCtl.EnableRendering = True
        PDCtl.Render()

UpdateSel:
        ' All paths end here, refreshing the field list, the status text and the action menus.
        Me.UpdateFieldListSelection()

        Me.UpdateSelectionText()
        CType(Me.MdiParent, MainForm).UpdateActionMenuItems()
    End Sub

    Private Sub PDCtls_ShapeAdded(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_ShapeAddedEvent)
        ' On an edit-locked page the handler returns before any refresh or polygon handling.
        If IsFormPageEditLocked(True) Then Exit Sub

        Me.UpdateFieldListSelection()
        ' An added shape ends polygon building, so the menus, toolbars and edit context menu are
        ' re-enabled.
        If Me.m_bBuildingPolygon Then
            Me.m_bBuildingPolygon = False
            CType(Me.MdiParent, MainForm).EnableMenusAndToolbars(True)
            CtxMnuEdit.Enabled = True
        End If

        CType(Me.MdiParent, MainForm).UpdateActionMenuItems()
    End Sub

    Public Sub GridRulerSettings()
        Dim dlg As New GridForm
        Dim f As Single
        Dim u As polMeasurementUnits

        ' The dialog receives the grid divided by 10000 and rounded by CInt, which removes the
        ' scale stored on the control.
        dlg.LoadFormValues(PDCtl.RulerMeasurementUnits, CInt(PDCtl.HorizontalGrid / 10000))
        ' Any result other than Cancel applies the values.
        If dlg.ShowDialog <> DialogResult.Cancel Then
            dlg.SaveFormValues(u, f)
            PDCtl.EnableRendering = False
            PDCtl.RulerMeasurementUnits = u
            ' The returned spacing f is multiplied by 10000 before ConvertToTwips, so f = 0.25
            ' passes 2500. Nudge later divides the stored grid by 10000 again.
            PDCtl.HorizontalGrid = Me.ConvertToTwips(f * 10000)
            PDCtl.EnableRendering = True
            ' Both grid directions get the same spacing.
            PDCtl.VerticalGrid = Me.ConvertToTwips(f * 10000)

            ' Only the horizontal grid is saved as the form's spacing, which is enough because
            ' both directions were just set equal.
            m_form.RulerUnits = PDCtl.RulerMeasurementUnits
            m_form.GridSpacing = PDCtl.HorizontalGrid
            Me.Dirty = True
        End If
    End Sub

    ' Handle when ruler is clicked.
    Private Sub PDCtls_RulerClicked(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_RulerClickedEvent)
        ' Clicking the ruler opens the grid and ruler dialog.
        Me.GridRulerSettings()
    End Sub

    Private Sub PDCtls_ManagedObjectCopied(ByVal sender As Object, ByVal e As AxPOLARDRAW20Lib._DPOLARDrawEvents_ManagedObjectCopiedEvent)
        Dim Values() As Byte, ctl As MFFormControl

        Dim ClipboardVariable As System.Collections.Hashtable = CType(CType(Me.MdiParent, MainForm).Clipboard, System.Collections.Hashtable)

        ' The copied shape's ID must map to a control on the current page. That control is
        ' serialized to bytes with the shared binary formatter.
        ctl = CType(m_shapeToControl.Item(m_form.PageNum).Item(e.lShapeID), MFFormControl)

        Values = ctl.Serialize(m_binFormatter)

        ' Clipboard entries are keyed by shape ID. Hashtable.Add throws if the ID is already
        ' present, so the clipboard table must not already hold this shape.
        ClipboardVariable.Add(e.lShapeID, Values)

    End Sub

#End Region

End Class
