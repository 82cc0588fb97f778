Imports System.IO
Imports System.Data
Imports System.Reflection
Imports LorveVel
Imports AxPOLARDRAW20Lib

''' <summary>
''' Drives the designer's main window from end to end. Fields are placed through the Insert menu and
''' a mouse drag on the canvas. Each result is then checked in three places at once: the form's
''' control list, the canvas shapes and the field list tree.
''' </summary>
<Collection("Designer")>
Public Class CanvasFieldTests

    ' Works the canvas with the mouse as a user does: down, move and up at client pixels.
    Private Shared Sub Mouse(ByVal pd As AxPOLARDraw, ByVal name As String, ByVal x As Integer, ByVal y As Integer, Optional ByVal btn As MouseButtons = MouseButtons.Left)
        ' Calls the control's protected handler of that name, such as OnMouseDown, through
        ' reflection, passing a one-click MouseEventArgs with no wheel delta. The name must match
        ' exactly one non-public instance method that takes a MouseEventArgs. Application.DoEvents
        ' then runs the window messages the handler queued, so the designer's reaction is done
        ' before the caller's next step.
        pd.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pd, New Object() {New MouseEventArgs(btn, 1, x, y, 0)})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Sends one press, one move and one release, with no moves in between. When both points are
    ''' equal, as for the point-placed tools in the placement test, the result is a plain click with
    ''' no extent.
    ''' </summary>
    Private Shared Sub Drag(ByVal pd As AxPOLARDraw, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Mouse(pd, "OnMouseDown", x1, y1)
        Mouse(pd, "OnMouseMove", x2, y2)
        Mouse(pd, "OnMouseUp", x2, y2)
    End Sub

    ' Visits every tab of a field's property dialog, sets its mobile-layout row and presses OK.
    Private Shared Sub Accept(ByVal tc As TabControl, ByVal row As NumericUpDown, ByVal ok As Button)
        ' Each tab page in turn becomes the selected one, with messages pumped after each, so
        ' every page has been shown once before OK is pressed.
        For Each tp As TabPage In tc.TabPages
            tc.SelectedTab = tp
            Application.DoEvents()
        Next
        ' This row is the value the placement test expects on every field (Assert.Equal(3,
        ' ctl.Row)). A value outside the control's Minimum and Maximum would throw
        ' ArgumentOutOfRangeException here.
        row.Value = 3
        ok.PerformClick()
    End Sub

    Private Shared Sub AcceptProp(ByVal d As MFFormControlProp)
        Accept(d.TabControl1, d.rowNumber, d.BtnOK)
    End Sub

    ' The text and checkbox groups ask for their size, template and boxes.
    Private Shared Sub AcceptTextGroup(ByVal d As MFCTextGroupProp)
        ' These values are written into the text boxes before Accept, so OK sees a size and a
        ' template already filled in.
        d.TBSizeX.Text = "0.5"
        d.TBSizeY.Text = "0.6"
        d.TBCustomTemplate.Text = "5A"
        Accept(d.TabControl1, d.rowNumber, d.BtnOK)
    End Sub

    Private Shared Sub AcceptCheckboxGroup(ByVal d As MFCheckboxGroupProp)
        d.TBSizeX.Text = "0.5"
        d.TBSizeY.Text = "0.5"
        ' A SelectedIndex of -1 means no style is chosen yet, so the first one is taken; a style
        ' the dialog already shows is left as it is.
        If d.CBStyle.SelectedIndex < 0 Then d.CBStyle.SelectedIndex = 0
        ' Adds one box to the grid's DataTable, filling its columns in order with "Y" and "Yes".
        ' The undo test reads the drawn line of this box and expects it to start with "True 10 ".
        CType(d.DGCheckboxes.DataSource, DataTable).Rows.Add("Y", "Yes")
        Accept(d.TabControl1, d.rowNumber, d.BtnOK)
    End Sub

    ' A font size that is not a whole number is refused with a message, and the dialog stays.
    Private Shared Sub AcceptInkEdit(ByVal d As MFInkEditProp)
        Dim texts As New List(Of String)
        d.CBTypeSize.Text = "10.5"
        ' The answer is registered before the click that raises the message. Its text is collected
        ' in texts, and Assert.Single then checks that exactly one message was shown.
        OnMessageBox(DialogResult.OK, texts)
        d.BtnOK.PerformClick()
        Assert.Single(texts)
        ' With a whole-number size the same dialog is finished by the ordinary path.
        d.CBTypeSize.Text = "10"
        AcceptProp(d)
    End Sub

    <Fact>
    Public Sub EachFieldToolOpensItsDialogAndPlacesTheField()
        ' Each tuple holds four things: the Insert menu text, the setup of that tool's dialog,
        ' whether the tool is placed by a drag with extent (True) or by a single point (False),
        ' and the control type it must create. The Dynamic Label tool is expected to create an
        ' MFStatic.
        Dim tools As New List(Of Tuple(Of String, Action, Boolean, Type)) From {
            Tuple.Create(Of String, Action, Boolean, Type)("Text Field", Sub() OnDialog(Of MFCTextGroupProp)(AddressOf AcceptTextGroup), False, GetType(MFCTextGroup)),
            Tuple.Create(Of String, Action, Boolean, Type)("Checkbox Group", Sub() OnDialog(Of MFCheckboxGroupProp)(AddressOf AcceptCheckboxGroup), False, GetType(MFCheckboxGroup)),
            Tuple.Create(Of String, Action, Boolean, Type)("Freeform", Sub() OnDialog(Of MFFreeformProp)(AddressOf AcceptProp), True, GetType(MFFreeform)),
            Tuple.Create(Of String, Action, Boolean, Type)("Picklist", Sub() OnDialog(Of MFPicklistProp)(AddressOf AcceptProp), True, GetType(MFPicklist)),
            Tuple.Create(Of String, Action, Boolean, Type)("Ink Edit", Sub() OnDialog(Of MFInkEditProp)(AddressOf AcceptInkEdit), True, GetType(MFInkEdit)),
            Tuple.Create(Of String, Action, Boolean, Type)("GPS", Sub() OnDialog(Of MFGPSProp)(AddressOf AcceptProp), False, GetType(MFGPS)),
            Tuple.Create(Of String, Action, Boolean, Type)("Hidden Field", Sub() OnDialog(Of MFHiddenProp)(AddressOf AcceptProp), False, GetType(MFHidden)),
            Tuple.Create(Of String, Action, Boolean, Type)("Hotspot", Sub() OnDialog(Of MFHotspotProp)(AddressOf AcceptProp), True, GetType(MFHotspot)),
            Tuple.Create(Of String, Action, Boolean, Type)("Barcode", Sub() OnDialog(Of MFBarcodeProp)(AddressOf AcceptProp), True, GetType(MFBarcode)),
            Tuple.Create(Of String, Action, Boolean, Type)("Image Annotation", Sub() OnDialog(Of MFImageAnnotationProp)(AddressOf AcceptProp), True, GetType(MFImageAnnotation)),
            Tuple.Create(Of String, Action, Boolean, Type)("Audio Annotation", Sub() OnDialog(Of MFAudioAnnotationProp)(AddressOf AcceptProp), True, GetType(MFAudioAnnotation)),
            Tuple.Create(Of String, Action, Boolean, Type)("Dynamic Label", Sub() OnDialog(Of MFDynamicLabelProp)(AddressOf AcceptProp), True, GetType(MFStatic)),
            Tuple.Create(Of String, Action, Boolean, Type)("Grid", Sub() OnDialog(Of MFGridProp)(AddressOf AcceptProp), True, GetType(MFGrid)),
            Tuple.Create(Of String, Action, Boolean, Type)("Region", Sub() OnDialog(Of MFRegionProp)(AddressOf AcceptProp), True, GetType(MFRegion))}
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            Dim ctls As ArrayList = fv.Form.Pages(0).ControlList
            ' Each field gets its own strip of the canvas. A drag spans 20 pixels down from y, and
            ' y then grows by 30. The first field starts at 20, and the fourteenth starts at 20 +
            ' 13 * 30 = 410.
            Dim y As Integer = 20
            For Each t In tools
                ' The dialog handler is set up before the menu click and the drag, the same order
                ' every placement in these tests keeps.
                t.Item2.Invoke()
                ClickMenu(mf, "Insert", t.Item1)
                If t.Item3 Then Drag(fv.PDCtl, 40, y, 160, y + 20) Else Drag(fv.PDCtl, 40, y, 40, y)
                y += 30
                ' The last entry of the control list is taken to be the field just placed, so this
                ' relies on new fields being appended at the end. The tool's name is passed as the
                ' assertion message, so a failure names the tool.
                Dim ctl As MFFormControl = ctls.Cast(Of MFFormControl)().LastOrDefault()
                Assert.True(ctl IsNot Nothing AndAlso ctl.GetType() Is t.Item4, t.Item1)
                Assert.Equal(3, ctl.Row)
                ' The new field's shape is found on the active page by its ShapeID and must be
                ' flagged Managed.
                Assert.True(fv.PDCtl.ActivePage.Shapes.ItemFromID(ctl.ShapeID).Managed, t.Item1)
                Assert.Contains(ctl.Name, fv.FieldList.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                ' After each placement the canvas must be back in normal edit mode, so the next
                ' tool starts from a clean state.
                Assert.Equal(POLARDRAW20Lib.polEditMode.polEditModeNormal, fv.PDCtl.CtlEditMode)
            Next
            ' One control per tool and no more, so no placement added two fields or lost an
            ' earlier one.
            Assert.Equal(tools.Count, ctls.Count)
        End Using
    End Sub

    ' The freeform the tests edit, placed with the Freeform tool by a drag from (40, 40) to (200, 80).
    Private Shared Function PlaceFreeform(ByVal mf As MainForm, ByVal fv As FormView) As MFFormControl
        ' The freeform dialog is accepted with its default values. The drag from (40, 40) to (200,
        ' 80) centres the field at (120, 60), which is where DoubleClickFreeform and the other
        ' tests click to select it.
        OnDialog(Of MFFreeformProp)(Sub(d) d.BtnOK.PerformClick())
        ClickMenu(mf, "Insert", "Freeform")
        Drag(fv.PDCtl, 40, 40, 200, 80)
        Return CType(fv.Form.Pages(0).ControlList, ArrayList).Cast(Of MFFormControl)().Last()
    End Function

    ' A click on blank paper drops the selection, a click selects the freeform (or the field at
    ' x, y), a double-click edits it.
    Private Shared Sub DoubleClickFreeform(ByVal fv As FormView, Optional ByVal x As Integer = 120, Optional ByVal y As Integer = 60)
        ' The point (600, 550) lies away from every field these tests place, so a click there
        ' clears any earlier selection.
        Mouse(fv.PDCtl, "OnMouseDown", 600, 550)
        Mouse(fv.PDCtl, "OnMouseUp", 600, 550)
        Mouse(fv.PDCtl, "OnMouseDown", x, y)
        Mouse(fv.PDCtl, "OnMouseUp", x, y)
        ' The double-click is raised directly through OnDoubleClick. Mouse always reports a single
        ' click, so the double-click cannot come from it.
        fv.PDCtl.GetType().GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fv.PDCtl, New Object() {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    Private Shared Sub Rename(ByVal strName As String)
        ' Like the other dialog handlers, this one must be set up before the action that opens the
        ' freeform's dialog.
        OnDialog(Of MFFreeformProp)(Sub(d)
                                         d.MEFieldName.Text = strName
                                         d.BtnOK.PerformClick()
                                     End Sub)
    End Sub

    <Fact>
    Public Sub FieldPropertiesOpenFromCanvasMenuAndListAndARenameFollowsThrough()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            OnDialog(Of MFPicklistProp)(Sub(d) d.BtnOK.PerformClick())
            ClickMenu(mf, "Insert", "Picklist")
            ' The picklist is placed first, so it is entry 0 of the control list, and the freeform
            ' placed after it comes last.
            Drag(fv.PDCtl, 40, 120, 200, 160)
            Dim pl As MFPicklist = fv.Form.Pages(0).ControlList(0)
            Dim ff As MFFormControl = PlaceFreeform(mf, fv)
            Dim strOld As String = ff.Name
            ' A rule, a form datapath, a picklist map and a script handler that name the freeform.
            Dim rule As MFValidationRule = MFValidationRule.NewRequiredRule(ff)
            rule.RuleType = 1
            fv.Form.ValidationRules.Add(rule)
            Dim dp As New MFDatapath With {.Name = "Export"}
            dp.Datamaps.Add(New MFDatamap With {.MiField = strOld, .CustField = "C1"})
            fv.Form.Datapaths.Add(dp)
            CType(pl.Datapaths(0), MFDatapath).Datamaps.Add(New MFDatamap With {.MiField = strOld, .CustField = "C2"})
            fv.Form.Script.Source = "<MiCode(ControlScriptEventType.Click, """ & strOld & """)> Sub A()" & vbLf & "End Sub"

            Rename("Comments")
            ' The rename dialog handler is set up first; the double-click at the freeform's centre
            ' then opens that dialog.
            DoubleClickFreeform(fv)
            Assert.Equal("Comments", ff.Name)
            Assert.Equal("Comments", CType(rule.Exp.SubExps(0), TalroVel.MiForms.Validation.SubExp).Field.Name)
            Assert.Equal("Comments", CType(dp.Datamaps(0), MFDatamap).MiField)
            Assert.Equal("Comments", CType(CType(pl.Datapaths(0), MFDatapath).Datamaps(1), MFDatamap).MiField)
            Assert.Contains("""Comments"")>", fv.Form.Script.Source)
            Assert.Contains("Comments", fv.FieldList.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))

            ' The context menu of a right click.
            Mouse(fv.PDCtl, "OnMouseDown", 120, 60, MouseButtons.Right)
            Mouse(fv.PDCtl, "OnMouseUp", 120, 60, MouseButtons.Right)
            ' Reads the private field "Item" of the toolbar item base class to reach the
            ' ToolStripItem behind the edit-properties menu entry. When that item is enabled and
            ' its owner is visible, the right click has opened the context menu with the entry
            ' available.
            Dim it As ToolStripItem = CType(GetType(TD.SandBar.ToolbarItemBase).GetField("Item", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fv.MnuItmEditProp), ToolStripItem)
            Assert.True(it.Enabled AndAlso it.Owner.Visible)
            Rename("Remarks")
            it.PerformClick()
            Application.DoEvents()
            Assert.Equal("Remarks", ff.Name)

            ' Enter on the field's node in the field list.
            Rename("Notes")
            ' First throws InvalidOperationException if no node is named "Remarks", so this also
            ' checks that the previous rename reached the field list.
            fv.FieldList.SelectedNode = fv.FieldList.Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Remarks")
            ' ChrW(Keys.Enter) is the carriage return character (13). The key press is passed to
            ' the tree's protected OnKeyPress handler, as the user's Enter key would be.
            fv.FieldList.GetType().GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fv.FieldList, New Object() {New KeyPressEventArgs(ChrW(Keys.Enter))})
            Application.DoEvents()
            Assert.Equal("Notes", ff.Name)
            Assert.Contains("""Notes"")>", fv.Form.Script.Source)
            ' A multiselect item's name keeps its brackets in the script.
            fv.Form.Script.Source = "<MiCode(ControlScriptEventType.Click, ""Pick[]"")> Sub B()"
            ' ControlNameChange is called directly, with no dialog. The assertion checks that the
            ' bracketed name is replaced whole and keeps its brackets.
            fv.Form.ControlNameChange("Pick[]", "Choice[]")
            Assert.Contains("""Choice[]"")>", fv.Form.Script.Source)
        End Using
    End Sub
    Private Shared Function Names(ByVal fv As FormView) As String
        ' Builds one fingerprint in the form "control names|field list names|shape count", so a
        ' single Assert.Equal compares the whole designer state. An empty form gives "||0". The
        ' shape count need not match the field count: the copy test expects 3 fields and 5 shapes.
        Return String.Join(",", CType(fv.Form.Pages(0).ControlList, ArrayList).Cast(Of MFFormControl)().Select(Function(c) c.Name)) & "|" &
            String.Join(",", fv.FieldList.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text)) & "|" & fv.PDCtl.ActivePage.Shapes.Count
    End Function

    <Fact>
    Public Sub UndoAndRedoTakeBackPlacingMovingAndAPropertyEdit()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            Dim ff As MFFormControl = PlaceFreeform(mf, fv)
            Dim strPlaced As String = Names(fv)
            ' Undoing the only placement must clear all three parts of the fingerprint, and Redo
            ' must restore the exact string.
            ClickMenu(mf, "Edit", "Undo")
            Assert.Equal("||0", Names(fv))
            ClickMenu(mf, "Edit", "Redo")
            Assert.Equal(strPlaced, Names(fv))

            ' A rename through the property dialog; undone and redone, it follows through a datapath.
            Dim dm As New MFDatamap With {.MiField = ff.Name, .CustField = "C1"}
            fv.Form.Datapaths.Add(New MFDatapath With {.Name = "Export"})
            CType(fv.Form.Datapaths(0), MFDatapath).Datamaps.Add(dm)
            Dim strOld As String = ff.Name
            Rename("Comments")
            DoubleClickFreeform(fv)
            Dim strRenamed As String = Names(fv)
            Assert.Contains("Comments", strRenamed)
            ClickMenu(mf, "Edit", "Undo")
            Assert.Equal(strPlaced, Names(fv))
            Assert.Equal(strOld, dm.MiField)
            ClickMenu(mf, "Edit", "Redo")
            Assert.Equal(strRenamed, Names(fv))
            Assert.Equal("Comments", dm.MiField)

            ' Move the field with the mouse.
            Dim shp As POLARDRAW20Lib.Shape = fv.PDCtl.ActivePage.Shapes.ItemFromID(ff.ShapeID)
            Dim x0 As Integer = shp.Left
            ' The selection is cleared first, then the field is pressed at its centre and dragged
            ' 100 pixels to the right. From here on the field's centre is at (220, 60).
            Mouse(fv.PDCtl, "OnMouseDown", 600, 550)
            Mouse(fv.PDCtl, "OnMouseUp", 600, 550)
            Mouse(fv.PDCtl, "OnMouseDown", 120, 60)
            Mouse(fv.PDCtl, "OnMouseMove", 220, 60)
            Mouse(fv.PDCtl, "OnMouseUp", 220, 60)
            Assert.True(shp.Left > x0)
            ClickMenu(mf, "Edit", "Undo")
            ' After Undo the shape is looked up again by its ID before its position is read.
            Assert.Equal(x0, fv.PDCtl.ActivePage.Shapes.ItemFromID(ff.ShapeID).Left)
            ClickMenu(mf, "Edit", "Redo")
            Assert.True(fv.PDCtl.ActivePage.Shapes.ItemFromID(ff.ShapeID).Left > x0)

            ' Edit > Delete takes the field out of the form; undo brings it back once, and the form saves.
            Mouse(fv.PDCtl, "OnMouseDown", 220, 60)
            Mouse(fv.PDCtl, "OnMouseUp", 220, 60)
            ClickMenu(mf, "Edit", "Delete")
            Dim strDeleted As String = Names(fv)
            ' Only the first two parts are fixed after a delete: no controls and no field list
            ' nodes. The shape count is left open.
            Assert.StartsWith("||", strDeleted)
            ClickMenu(mf, "Edit", "Undo")
            ' Moving the field changes neither names nor shape count, so the state before the
            ' delete compares equal to the fingerprint taken right after the rename.
            Assert.Equal(strRenamed, Names(fv))
            ClickMenu(mf, "Edit", "Redo")
            Assert.Equal(strDeleted, Names(fv))
            ClickMenu(mf, "Edit", "Undo")
            ' The field is restored by the second Undo before the descriptor names it.
            ' OnFileDialog is given the target path before Save As opens its dialog, and the
            ' assertion checks that the file was written.
            fv.Form.Descriptor = "[Comments]"
            Dim strFile As String = Path.Combine(Work, "Deleted.mfd")
            OnFileDialog(strFile)
            ClickMenu(mf, "File", "Save As")
            Assert.True(File.Exists(strFile))

            ' A checkbox group given a box in its dialog keeps each box's line, also through undo and redo.
            OnDialog(Of MFCheckboxGroupProp)(AddressOf AcceptCheckboxGroup)
            ClickMenu(mf, "Insert", "Checkbox Group")
            Drag(fv.PDCtl, 300, 300, 300, 300)
            ' Shapes.Item is read with indexes 1 through Count. Each call of boxes reads the
            ' canvas afresh, so it can be compared before and after the dialog, Undo and Redo.
            Dim boxes As Func(Of String()) = Function() Targets(Enumerable.Range(1, fv.PDCtl.ActivePage.Shapes.Count).Select(Function(i) fv.PDCtl.ActivePage.Shapes.Item(i)))
            Dim strBox As String = boxes()(0), n As Integer = boxes().Length
            ' strBox is the line of the first box, and n is the number of boxes after the first
            ' dialog added "Y". Every later box must show this same line.
            Assert.StartsWith("True 10 ", strBox)
            OnDialog(Of MFCheckboxGroupProp)(Sub(d)
                                                 CType(d.DGCheckboxes.DataSource, DataTable).Rows.Add("N", "No")
                                                 d.BtnOK.PerformClick()
                                             End Sub)
            shp = fv.PDCtl.ActivePage.Shapes.ItemFromID(CType(fv.Form.Pages(0).ControlList, ArrayList).Cast(Of MFFormControl)().Last().ShapeID)
            ' Px is given a point 100 units right of and below the group shape's top-left corner.
            ' The double-click there opens the group's dialog, where a second box, "N", is added.
            Dim pt As Point = Px(fv.PDCtl, shp.Left + 100, shp.Top + 100)
            DoubleClickFreeform(fv, pt.X, pt.Y)
            ' One more box than before, and every one with the same line. Undo removes just that
            ' box, and Redo brings it back.
            Assert.Equal(Enumerable.Repeat(strBox, n + 1), boxes())
            ClickMenu(mf, "Edit", "Undo")
            Assert.Equal(Enumerable.Repeat(strBox, n), boxes())
            ClickMenu(mf, "Edit", "Redo")
            Assert.Equal(Enumerable.Repeat(strBox, n + 1), boxes())

            ' Feedback (on a 4.x form): the only entry deletes, the next one added takes a new name,
            ' and an entry moved up keeps its own name. An empty row gap is refused with a message.
            fv.Form.SystemVersion = MFForm.SystemVersions.Version4_x
            Dim msgs As New List(Of String)
            OnDialog(Of MFCheckboxGroupProp)(Sub(d)
                                                 d.TabControl1.SelectedTab = d.TPFeedback
                                                 With d.UcFeedback1
                                                     .BtnAddNew.PerformClick()
                                                     ' The Yes answer is registered before the delete
                                                     ' click that asks for confirmation.
                                                     OnMessageBox(DialogResult.Yes)
                                                     .BtnDelete.PerformClick()
                                                     .BtnAddNew.PerformClick()
                                                     .TBName.Text = "Alarm"
                                                     .BtnAddNew.PerformClick()
                                                     ' Index 1 is the second entry. BtnUp makes it first,
                                                     ' and the final assertion expects the order
                                                     ' {"Feedback 2", "Alarm"}.
                                                     .LBFeedback.SelectedIndex = 1
                                                     .BtnUp.PerformClick()
                                                 End With
                                                 Dim strGap As String = d.tbRowsGap.Text
                                                 ' An empty row gap makes the first OK fail with a
                                                 ' message, which is answered and collected in msgs.
                                                 ' With the old text put back, the second OK closes
                                                 ' the dialog. The single message is then counted
                                                 ' once the double-click has run this handler.
                                                 d.tbRowsGap.Text = ""
                                                 OnMessageBox(DialogResult.OK, msgs)
                                                 d.BtnOK.PerformClick()
                                                 d.tbRowsGap.Text = strGap
                                                 d.BtnOK.PerformClick()
                                             End Sub)
            DoubleClickFreeform(fv, pt.X, pt.Y)
            Assert.Equal(1, msgs.Count)
            Dim fbs As ArrayList = CType(fv.Form.Pages(0).ControlList, ArrayList).Cast(Of MFFormControl)().Last().Feedback
            Assert.Equal({"Feedback 2", "Alarm"}, fbs.Cast(Of MFFeedback)().Select(Function(f) f.Name).ToArray())
        End Using
    End Sub

    ' "HasLine width colour" of each PrintedTarget box among the shapes, groups searched through.
    Private Shared Function Targets(ByVal shapes As IEnumerable) As String()
        ' m_kids is a private field of IPDShape and holds a shape's children. Shapes whose name
        ' starts with "PrintedTarget" give one entry each. Any other shape is searched through its
        ' children, and a shape with no children (Nothing) adds nothing, which ends the recursion.
        Dim kids As FieldInfo = GetType(POLARDRAW20Lib.IPDShape).GetField("m_kids", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return shapes.Cast(Of POLARDRAW20Lib.Shape)().SelectMany(Function(s) If(s.Name.StartsWith("PrintedTarget"), {s.HasLine & " " & s.Line.Width & " " & s.Line.Color}, Targets(If(CType(kids.GetValue(s), IEnumerable), New Object() {})))).ToArray()
    End Function

    <Fact>
    Public Sub FieldsCopyCutAndPasteWithinAFormAndIntoASecondOneUnderUniqueNames()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            OnDialog(Of MFPicklistProp)(Sub(d) d.BtnOK.PerformClick())
            ClickMenu(mf, "Insert", "Picklist")
            Drag(fv.PDCtl, 40, 120, 200, 160)
            PlaceFreeform(mf, fv)
            ' After a click on blank paper, the freeform is selected at its centre (120, 60). It
            ' is copied and pasted into the same form, and the copy takes the name "Freeform_2".
            Mouse(fv.PDCtl, "OnMouseDown", 600, 550)
            Mouse(fv.PDCtl, "OnMouseUp", 600, 550)
            Mouse(fv.PDCtl, "OnMouseDown", 120, 60)
            Mouse(fv.PDCtl, "OnMouseUp", 120, 60)
            ClickMenu(mf, "Edit", "Copy")
            ClickMenu(mf, "Edit", "Paste")
            Assert.Equal("Picklist,Freeform,Freeform_2|Picklist,Freeform,Freeform_2|5", Names(fv))

            ' Cut the picklist and paste it back: it keeps its name, now free again.
            Mouse(fv.PDCtl, "OnMouseDown", 600, 550)
            Mouse(fv.PDCtl, "OnMouseUp", 600, 550)
            ' The point (120, 140) is the centre of the picklist's drag area, (40, 120) to (200,
            ' 160). Cutting it drops one field and one shape. Pasted back, it is appended at the
            ' end under its old name, because no other field holds that name.
            Mouse(fv.PDCtl, "OnMouseDown", 120, 140)
            Mouse(fv.PDCtl, "OnMouseUp", 120, 140)
            ClickMenu(mf, "Edit", "Cut")
            Assert.Equal("Freeform,Freeform_2|Freeform,Freeform_2|4", Names(fv))
            ClickMenu(mf, "Edit", "Paste")
            Assert.Equal("Freeform,Freeform_2,Picklist|Freeform,Freeform_2,Picklist|5", Names(fv))

            ' Into a second form that has a picklist of that name: the copy is renamed, its own map too.
            Dim fv2 As FormView = NewForm(mf)
            OnDialog(Of MFPicklistProp)(Sub(d) d.BtnOK.PerformClick())
            ClickMenu(mf, "Insert", "Picklist")
            Drag(fv2.PDCtl, 40, 120, 200, 160)
            ' Copy on the first form copies whatever is still selected there, which the paste
            ' shows to be the picklist. In the second form it clashes with the picklist already
            ' present, so it becomes "Picklist_2", and so does the map in its own first datapath.
            fv.Activate()
            ClickMenu(mf, "Edit", "Copy")
            fv2.Activate()
            ClickMenu(mf, "Edit", "Paste")
            Assert.Equal("Picklist,Picklist_2|Picklist,Picklist_2|3", Names(fv2))
            Dim pl As MFPicklist = CType(fv2.Form.Pages(0).ControlList, ArrayList)(1)
            Assert.Equal("Picklist_2", CType(CType(pl.Datapaths(0), MFDatapath).Datamaps(0), MFDatamap).MiField)
            ' The first form still has 5 shapes, so copying into another form leaves the source
            ' unchanged.
            Assert.Equal(5, fv.PDCtl.ActivePage.Shapes.Count)
        End Using
    End Sub
    <Fact>
    Public Sub PicklistRenamedInItsDialogMapsEachFieldOnce()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            PlaceFreeform(mf, fv)
            Dim fields As New List(Of String)
            OnDialog(Of MFPicklistProp)(Sub(d)
                                            d.MEFieldName.Text = "Colour"
                                            ' OnValidating is invoked with a fresh
                                            ' CancelEventArgs. The new name goes through the same
                                            ' check as when focus leaves the box, without moving
                                            ' focus.
                                            d.MEFieldName.GetType().GetMethod("OnValidating", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(d.MEFieldName, New Object() {New System.ComponentModel.CancelEventArgs()})
                                            d.TabControl1.SelectedTab = d.TPDatapath
                                            d.UcDatapath1.TabControl1.SelectedTab = d.UcDatapath1.TPDatamap
                                            ' The fields are added to the datamap in tab order,
                                            ' and the first column of each row is collected.
                                            ' Sorting removes the order from the check, so it
                                            ' tests only that each field appears once: the new
                                            ' name "Colour" and the freeform, with no second entry
                                            ' under the picklist's default name.
                                            d.UcDatapath1.BtnAddAllTabOrder.PerformClick()
                                            fields.AddRange(CType(d.UcDatapath1.DGDatamap.DataSource, DataTable).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))))
                                            d.BtnOK.PerformClick()
                                        End Sub)
            ClickMenu(mf, "Insert", "Picklist")
            Drag(fv.PDCtl, 40, 120, 200, 160)
            Assert.Equal({"Colour", "Freeform"}, fields.OrderBy(Function(x) x).ToArray())
        End Using
    End Sub
    <Fact>
    Public Sub SectionHotspotOffersTheSectionsOfThePage()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            OnDialog(Of MFFreeformProp)(Sub(d)
                                             ' The freeform's web group "Vitals" is the only entry
                                             ' the section list must offer.
                                             d.CBWebGroup.Text = "Vitals"
                                             d.BtnOK.PerformClick()
                                         End Sub)
            ClickMenu(mf, "Insert", "Freeform")
            Drag(fv.PDCtl, 40, 40, 200, 80)
            Dim sections As New List(Of String)
            OnDialog(Of MFHotspotProp)(Sub(d)
                                           d.CBType.SelectedItem = "Section"
                                           ' If the section box stays hidden, nothing is collected
                                           ' and the assertion on sections fails, so this also
                                           ' checks that the box appears for the Section type.
                                           If d.CBSection.Visible Then sections.AddRange(d.CBSection.Items.Cast(Of String)())
                                           d.CBSection.SelectedItem = "Vitals"
                                           d.BtnOK.PerformClick()
                                       End Sub)
            ClickMenu(mf, "Insert", "Hotspot")
            Drag(fv.PDCtl, 40, 120, 200, 160)
            Assert.Equal({"Vitals"}, sections.ToArray())
            ' The hotspot is entry 1 because the freeform was placed first.
            Dim hs As MFHotspot = CType(fv.Form.Pages(0).ControlList, ArrayList)(1)
            Assert.Equal(MFHotspot.HotspotType.Section, hs.Type)
            Assert.Equal("Vitals", hs.Value)

            ' Opened and saved again, a web validations update hotspot keeps its type.
            hs.Type = MFHotspot.HotspotType.WebValidation
            OnDialog(Of MFHotspotProp)(Sub(d) d.BtnOK.PerformClick())
            DoubleClickFreeform(fv, 120, 140)
            Assert.Equal(MFHotspot.HotspotType.WebValidation, hs.Type)
            ' On a 4.x form an annotation stop hotspot keeps the audio annotation it stops.
            fv.Form.SystemVersion = MFForm.SystemVersions.Version4_x
            OnDialog(Of MFAudioAnnotationProp)(AddressOf AcceptProp)
            ClickMenu(mf, "Insert", "Audio Annotation")
            Drag(fv.PDCtl, 40, 200, 200, 240)
            ' The newest control is the audio annotation just placed. The hotspot dialog must list
            ' its name for the AnnotationStop type, and the hotspot then stores that name in
            ' Value.
            Dim strAudio As String = CType(fv.Form.Pages(0).ControlList, ArrayList).Cast(Of MFFormControl)().Last().Name
            OnDialog(Of MFHotspotProp)(Sub(d)
                                           d.CBType.SelectedItem = "AnnotationStop"
                                           d.CBAudioAnnotation.SelectedItem = strAudio
                                           d.BtnOK.PerformClick()
                                       End Sub)
            DoubleClickFreeform(fv, 120, 140)
            Assert.Equal(MFHotspot.HotspotType.AnnotationStop, hs.Type)
            Assert.Equal(strAudio, hs.Value)
        End Using
    End Sub
End Class
