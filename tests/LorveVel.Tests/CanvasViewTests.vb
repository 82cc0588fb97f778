Imports System.IO
Imports System.Reflection
Imports LorveVel
Imports AxPOLARDRAW20Lib
Imports POLARDRAW20Lib

' The canvas jobs: drawing and styling shapes, selection and arrangement, pages, the view, the
' field list and the tab order, run from the main window's menus and with mouse and keys on the page.
<Collection("Designer")>
Public Class CanvasViewTests

    <Fact>
    Public Sub DrawsEachPlainShapeAndStylesIt()
        ' A 96 by 48 pixel bitmap at 96 dpi is one inch by half an inch, so the picture placed
        ' from it is expected to cover 1440 by 720 twips (see the shapes(7) check).
        Dim png As String = Path.Combine(Work, "canvas.png")
        Using bm As New Bitmap(96, 48)
            bm.SetResolution(96, 96)
            bm.Save(png)
        End Using
        ' Inserting the picture goes through a file dialog that stores its folder under OpenImage;
        ' the old value is read now so the Finally block can put it back however the test ends.
        Dim oldDir As String = RegMgr.ReadDir("OpenImage")
        Try
            Using mf As MainForm = StartDesigner()
                Dim fv As FormView = NewForm(mf)
                Dim pd As AxPOLARDraw = fv.PDCtl
                ' y steps by 1440 twips for each tool, so the four shapes stack at tops 1440,
                ' 2880, 4320 and 5760, each 1440 wide and 720 high.
                Dim y As Integer = 1440
                For Each strTool As String In {"Rectangle", "Rounded Rectangle", "Ellipse", "Line"}
                    ClickMenu(mf, "Insert", strTool)
                    Drag(pd, 1440, y, 2880, y + 720)
                    y += 1440
                Next
                ClickMenu(mf, "Insert", "Polygon")
                ' Three single clicks place the polygon's corners, and its bounding box runs 4320
                ' to 5760 across and 1440 to 2880 down, as shapes(4) is checked.
                Click(pd, 4320, 1440) : Click(pd, 5760, 1440) : Click(pd, 5040, 2880)
                ' With nClicks 2 the helper raises DoubleClick instead of Click, and that finishes
                ' the polygon on its third point.
                Click(pd, 5040, 2880, MouseButtons.Left, 2)
                ' The assertion requires the menu bar to be enabled once the polygon is finished.
                Assert.True(mf.MenuBar1.Enabled)
                ' Each dialog handler is set up before the command or click that opens the dialog,
                ' because that dialog is modal and the call does not return until it closes.
                OnDialog(Of FrmPlainText)(Sub(d)
                                              d.EditString = "Name"
                                              d.BtnOK.PerformClick()
                                          End Sub)
                ClickMenu(mf, "Insert", "Plain Text")
                Click(pd, 4320, 4320)
                OnDialog(Of FrmRichText)(Sub(d)
                                             d.SpellCheckRichText1.Text = "Notes"
                                             d.BtnOK.PerformClick()
                                         End Sub)
                ClickMenu(mf, "Insert", "Rich Text")
                Drag(pd, 4320, 5760, 7200, 7200)
                ' The file dialog's answer is armed before the Picture command opens it.
                OnFileDialog(png)
                ClickMenu(mf, "Insert", "Picture")
                Click(pd, 4320, 8640)

                Dim shapes As List(Of Shape) = AllShapes(pd)
                ' The Shapes collection keeps drawing order; plain text reports polShapeText,
                ' while the rich text and the picture both report polRectangle.
                Assert.Equal({polShapeType.polRectangle, polShapeType.polRoundRect, polShapeType.polEllipse, polShapeType.polLine, polShapeType.polCustomPoly, polShapeType.polShapeText, polShapeType.polRectangle, polShapeType.polRectangle}, shapes.Select(Function(s) s.Type).ToArray())
                Near(New Rectangle(1440, 1440, 1440, 720), shapes(0))
                Near(New Rectangle(4320, 1440, 1440, 1440), shapes(4))
                Assert.Equal("Name", shapes(5).Text.Plain)
                Assert.Contains("Notes", shapes(6).Text.RTFText)
                Near(New Rectangle(4320, 8640, 1440, 720), shapes(7))

                ' The rectangle's context menu: line, fill, shadow, coordinates and size.
                ClickMenu(mf, "Insert", "Select")
                ' In Select mode this click lands inside rectangle a (1440 to 2880, 1440 to 2160)
                ' and selects it, and the right click opens the canvas context menu.
                Click(pd, 2160, 1800)
                Click(pd, 2160, 1800, MouseButtons.Right)
                ' The red answer is armed before the Ctx call that opens the line colour dialog.
                OnCommon(Of ColorDialog)(Sub(d) d.Color = Color.Red)
                Ctx(fv.MnuItmEditLine)
                ' The gradient asks for two colours in turn; the inner OnCommon is armed only when
                ' the first dialog's action runs, so its timer catches the second dialog: blue
                ' first, then yellow as the back colour.
                OnCommon(Of ColorDialog)(Sub(d)
                                             d.Color = Color.Blue
                                             OnCommon(Of ColorDialog)(Sub(d2) d2.Color = Color.Yellow)
                                         End Sub)
                Ctx(fv.MnuItmEditGradient)
                OnCommon(Of ColorDialog)(Sub(d) d.Color = Color.Green)
                Ctx(fv.MnuItmShadow)
                ' Values typed here are in the ruler's units: 2 and 3 cm become 1134 and 1701
                ' twips at 567 twips a centimetre, and the 4 by 1 cm size becomes 2268 by 567.
                OnDialog(Of FrmCoordinates)(Sub(d)
                                                d.tbX.Text = "2" : d.tbY.Text = "3"
                                                d.btnOK.PerformClick()
                                            End Sub)
                Ctx(fv.MnuItmCoordinates)
                OnDialog(Of FrmSetSize)(Sub(d)
                                            d.tbWidth.Text = "4" : d.tbHeight.Text = "1"
                                            d.OK_Button.PerformClick()
                                        End Sub)
                Ctx(fv.MnuItmSize)
                ' shapes(0) is the same shape object as before, so its properties show the edits
                ' made through the menus.
                With shapes(0)
                    Assert.Equal(Ole(Color.Red), .Line.Color)
                    Assert.Equal(polFillType.polGradientVert, .Fill.Type)
                    Assert.Equal({Ole(Color.Blue), Ole(Color.Yellow)}, {.Fill.Color, .Fill.BackColor})
                    Assert.True(.HasShadow)
                    Assert.Equal(Ole(Color.Green), .Shadow.Color)
                    ' The units are the ruler's, centimetres for a new form.
                    Assert.Equal(New Rectangle(1134, 1701, 2268, 567), New Rectangle(.Left, .Top, .Width, .Height))
                End With

                ' The plain text's font.
                Click(pd, 4400, 4400)
                ' The plain text sits at 4320, 4320, so a click at 4400 falls inside it.
                Click(pd, 4400, 4400, MouseButtons.Right)
                ' The FontDialog answer is armed before the Edit Font command opens it.
                OnCommon(Of FontDialog)(Sub(d) d.Font = New System.Drawing.Font(FontFamily.GenericSerif, 14, FontStyle.Bold))
                Ctx(fv.MnuItmEditFont)
                Assert.Equal(FontFamily.GenericSerif.Name, shapes(5).Text.Font.Name)
                Assert.Equal(14.0F, shapes(5).Text.Font.Size)
                Assert.True(shapes(5).Text.Font.Bold)
                End Using
        Finally
            Dim dirs As Microsoft.Win32.RegistryKey = RegMgr.OpenOrCreateMFDSubKey("Dirs")
            ' An empty read removes the value rather than writing an empty folder back.
            If oldDir = "" Then dirs.DeleteValue("OpenImage", False) Else dirs.SetValue("OpenImage", oldDir)
            dirs.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SelectsMovesArrangesGroupsAndBreaksACheckboxGroup()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            Dim pd As AxPOLARDraw = fv.PDCtl
            ' The three rectangles differ in left edge, position and size, so align, distribute
            ' and same-size each have something to change.
            For Each r As Rectangle In {New Rectangle(1440, 1440, 1440, 720), New Rectangle(2880, 2880, 720, 360), New Rectangle(2160, 5040, 2160, 1080)}
                ClickMenu(mf, "Insert", "Rectangle")
                Drag(pd, r.Left, r.Top, r.Right, r.Bottom)
            Next
            ClickMenu(mf, "Insert", "Select")
            Dim shapes As List(Of Shape) = AllShapes(pd)
            Dim a As Shape = shapes(0), b As Shape = shapes(1), c As Shape = shapes(2)

            ' A click at a's centre selects it alone.
            Click(pd, 2160, 1800)
            Assert.Equal({a.ID}, SelectedIds(pd))
            Dim l As Integer = a.Left, t As Integer = a.Top
            ' Dragging the selected shape moves it by the mouse's delta, 720 twips each way.
            Drag(pd, 2160, 1800, 2880, 2520)
            Near(New Rectangle(l + 720, t + 720, a.Width, a.Height), a)
            l = a.Left : t = a.Top
            Key(pd, Keys.Right)
            Key(pd, Keys.Down, Keys.Control)
            ' Each arrow press moves the shape 10 twips, with or without Ctrl.
            Assert.Equal({l + 10, t + 10}, {a.Left, a.Top})

            ' A rubber band round all three, then the Edit menu and the group keys.
            Drag(pd, 720, 720, 7200, 7200)
            ' The rubber band from 720 to 7200 encloses all three rectangles.
            Assert.Equal(3, pd.ActivePage.Selection.ShapeRange.Count)
            ClickMenu(mf, "Edit", "Align", "Left")
            Assert.Equal({a.Left, a.Left}, {b.Left, c.Left})
            ClickMenu(mf, "Edit", "Distribute", "Vertically")
            ' b's vertical centre must lie within 2 twips of the midpoint between a's and c's
            ' centres; integer division can lose a twip in each half.
            Assert.InRange(b.Top + b.Height \ 2 - ((a.Top + a.Bottom) \ 2 + (c.Top + c.Bottom) \ 2) \ 2, -2, 2)
            ClickMenu(mf, "Edit", "Make Same Size", "Both")
            ' All three shapes take c's width and height.
            Assert.Equal({c.Width, c.Height, c.Width, c.Height}, {a.Width, a.Height, b.Width, b.Height})
            Key(pd, Keys.G, Keys.Control)
            ' After Ctrl+G the page holds a single top-level shape, the group.
            Assert.Equal(1, pd.ActivePage.Shapes.Count)
            Key(pd, Keys.U, Keys.Control)
            ' Ctrl+U gives back the three shapes in their old order.
            Assert.Equal({a.ID, b.ID, c.ID}, AllShapes(pd).Select(Function(s) s.ID).ToArray())
            ' a and b grouped, that group grouped with c: Ungroup All gives the three back.
            Hold(Keys.Shift) : Click(pd, c.Left + 100, c.Top + 100) : Key(pd, Keys.G, Keys.Control)
            Hold(Keys.Shift) : Click(pd, c.Left + 100, c.Top + 100) : Key(pd, Keys.G, Keys.Control)
            ClickMenu(mf, "Edit", "Ungroup All")
            Assert.Equal({a.ID, b.ID, c.ID}, AllShapes(pd).Select(Function(s) s.ID).ToArray())
            ' A click far outside every shape clears the selection.
            Click(pd, 10000, 10000)
            Click(pd, a.Left + 100, a.Top + 100)
            ' Ctrl+Shift+] sends a to the end of the shape order, and Ctrl+[ then moves it one
            ' step back, leaving b, a, c.
            Key(pd, Keys.OemCloseBrackets, Keys.Control Or Keys.Shift)
            Assert.Equal({b.ID, c.ID, a.ID}, AllShapes(pd).Select(Function(s) s.ID).ToArray())
            Key(pd, Keys.OemOpenBrackets, Keys.Control)
            Assert.Equal({b.ID, a.ID, c.ID}, AllShapes(pd).Select(Function(s) s.ID).ToArray())

            ' A checkbox group breaks on an Alt-click, its boxes move on their own, and selecting
            ' another shape joins the group again under its field.
            Dim cbg As New MFCheckboxGroup With {.Name = "Smoker", .Caption = "Smoker", .SizeX = 360, .SizeY = 360, .Inset = 40, .AutoGap = True}
            cbg.SetForm(fv.Form)
            For Each v As String In {"Y", "N"}
                cbg.Checkboxes.Add(New MFCheckbox With {.Value = v, .Caption = v})
            Next
            ' The group is placed at 7200, 1440, and its shape is found through the ShapeID that
            ' the group records.
            fv.AddCheckboxGroup(7200, 1440, cbg, True)
            Dim g As Shape = pd.ActivePage.Shapes.ItemFromID(cbg.ShapeID)
            ' gl is kept to measure how far the re-formed group moves.
            Dim gl As Integer = g.Left
            Click(pd, 10000, 10000)
            ' Alt is held only for the click and released straight after, because Click does not
            ' touch the modifier state.
            Hold(Keys.Alt)
            Click(pd, g.Left + 200, g.Top + 200)
            Hold(Keys.None)
            Assert.True(fv.HasBrokenGroup)
            ' Breaking the group removes the group shape, leaves the boxes as separate shapes and
            ' selects one of them.
            Assert.DoesNotContain(g.ID, AllShapes(pd).Select(Function(x) x.ID))
            Dim box As Shape = pd.ActivePage.Selection.ShapeRange.Item(1)
            ' The box is dragged from 200 twips inside its left edge to 500 twips outside it, 700
            ' twips to the left, so the re-formed group's left is expected near gl − 700, within
            ' 650 to 750.
            Drag(pd, box.Left + 200, box.Top + 200, box.Left - 500, box.Top + 200)
            Click(pd, c.Left + 100, c.Top + 100)
            Assert.False(fv.HasBrokenGroup)
            ' The group shape is read again by ShapeID, since the earlier one was removed when the
            ' group broke.
            g = pd.ActivePage.Shapes.ItemFromID(cbg.ShapeID)
            Assert.Equal(polShapeType.polGroup, g.Type)
            Assert.True(g.Managed)
            Assert.InRange(g.Left, gl - 750, gl - 650)
        End Using
    End Sub

    <Fact>
    Public Sub InsertsDeletesMovesAndRenamesPages()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            ' After the four inserts the final order is the one asserted below, and the view ends
            ' on page index 1.
            ClickMenu(mf, "Page", "Insert Page Last")
            ClickMenu(mf, "Page", "Insert Page First")
            ClickMenu(mf, "Page", "Insert Page After")
            ClickMenu(mf, "Page", "Insert Page Before")
            Assert.Equal({"Page 1b", "Page 2c", "Page 2b", "Page 1", "Page 2"}, PageNames(fv))
            ' PageNum is zero-based, as the combo's index 4 giving PageNum 4 shows.
            Assert.Equal(1, fv.PageNum)
            ClickMenu(mf, "View", "Next Page")
            Assert.Equal(2, fv.PageNum)
            ClickMenu(mf, "View", "Previous Page")
            Assert.Equal(1, fv.PageNum)
            ' From index 1, two PageDown presses and one PageUp leave the view on index 2.
            Key(fv.PDCtl, Keys.PageDown)
            Key(fv.PDCtl, Keys.PageDown)
            Key(fv.PDCtl, Keys.PageUp)
            Assert.Equal(2, fv.PageNum)
            fv.PageComboBox.SelectedIndex = 4
            ' DoEvents lets the combo box's selection handler switch pages.
            Application.DoEvents()
            Assert.Equal(4, fv.PageNum)

            ' The Yes answer is armed for the confirmation that Delete Page asks for.
            OnMessageBox(DialogResult.Yes)
            ClickMenu(mf, "Page", "Delete Page")
            Assert.Equal({"Page 1b", "Page 2c", "Page 2b", "Page 1"}, PageNames(fv))
            ' The deleted page was the last one (index 4), so the view moves to index 3, now the
            ' last remaining page.
            Assert.Equal(3, fv.PageNum)

            ' Selecting row 0 and pressing Down twice moves "Page 1b" from first to third: Page
            ' 2c, Page 2b, Page 1b, Page 1.
            OnDialog(Of FrmPageOrder)(Sub(d)
                                          d.lbPages.SelectedIndex = 0
                                          d.btnDown.PerformClick()
                                          d.btnDown.PerformClick()
                                          d.BtnOK.PerformClick()
                                      End Sub)
            ClickMenu(mf, "Page", "Page Order")
            Assert.Equal({"Page 2c", "Page 2b", "Page 1b", "Page 1"}, PageNames(fv))

            ' A second click on a page's node edits its name.
            Dim n As TreeNode = fv.FieldList.Nodes(1)
            ' The first click selects the node; the second click on the already selected node
            ' starts the label edit.
            ClickNode(fv.FieldList, n)
            ClickNode(fv.FieldList, n)
            Assert.True(n.IsEditing)
            ' The edited node is the second page, "Page 2b", and its node text joins the page's
            ' position number with its new name.
            EditLabel(fv.FieldList, n, "Cover")
            Assert.Equal("Cover", PageNames(fv)(1))
            Assert.Equal("Page 2 (Cover)", fv.FieldList.Nodes(1).Text)
        End Using
    End Sub

    <Fact>
    Public Sub ZoomsFitsAndSetsGridGuidesSnapAndRulers()
        Dim strFile As String = Path.Combine(Work, "canvasview.mfd")
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            Dim pd As AxPOLARDraw = fv.PDCtl
            ClickMenu(mf, "View", "Zoom In")
            ' Zoom In on a new form gives 75, and an In followed by an Out returns to it.
            Assert.Equal(75, pd.Zoom)
            ClickMenu(mf, "View", "Zoom In")
            ClickMenu(mf, "View", "Zoom Out")
            Assert.Equal(75, pd.Zoom)
            ' Combo index 7 gives 200, and both the control and the view keep that value.
            fv.ZoomComboBox.SelectedIndex = 7
            Assert.Equal({200, 200}, {pd.Zoom, fv.Zoom})
            fv.ZoomComboBox.Text = "130"
            ' Typed text takes effect only once Enter (char 13) is raised as a KeyPress.
            Raise(fv.ZoomComboBox, "KeyPress", New KeyPressEventArgs(ChrW(13)))
            Assert.Equal({130, 130}, {pd.Zoom, fv.Zoom})
            ' Fit Width fills the width (less the margin) with the page, Fit Height the height.
            ClickMenu(mf, "View", "Fit Width")
            ' The test takes 12240 twips as the page width; after Fit Width its span in client
            ' pixels must be the client width less a 30 to 60 pixel margin.
            Assert.InRange(Px(pd, 12240, 0).X - Px(pd, 0, 0).X, pd.ClientSize.Width - 60, pd.ClientSize.Width - 30)
            ClickMenu(mf, "View", "Fit Height")
            ' The same check for Fit Height, with 15840 twips as the page height.
            Assert.InRange(Px(pd, 0, 15840).Y - Px(pd, 0, 0).Y, pd.ClientSize.Height - 60, pd.ClientSize.Height - 30)
            ClickMenu(mf, "View", "Zoom In")
            ClickMenu(mf, "View", "Center")
            ' (6120, 7920) is the centre of a 12240 by 15840 page, so Center must put it within 2
            ' pixels of the client area's horizontal middle.
            Assert.InRange(Px(pd, 6120, 7920).X - pd.ClientSize.Width \ 2, -2, 2)
            ClickMenu(mf, "View", "Fit Window")
            Assert.Equal(fv.Zoom, pd.Zoom)

            ' Each command switches on a setting that a new form has off; Rulers switches on both
            ' rulers.
            For Each strItem As String In {"Grid", "Guidelines", "Snap to Grid", "Rulers"}
                ClickMenu(mf, "View", strItem)
            Next
            Assert.Equal({True, True, True, True, True}, {pd.ShowGrid, pd.ShowGuidelines, pd.SnapToGrid, pd.ShowHorizontalRuler, pd.ShowVerticalRuler})
            Assert.True(mf.MnuItmViewRulers.Checked)

            ' The settings dialog from the menu, and again from a click on a ruler.
            Dim units As Integer = -1
            ' The handler records the units index before changing it (1 on a new form), then picks
            ' inches (2) and spacing entry 5.
            OnDialog(Of GridForm)(Sub(d)
                                      units = d.CBUnits.SelectedIndex
                                      d.CBUnits.SelectedIndex = 2
                                      d.CBSpacing.SelectedIndex = 5
                                      d.BtnOK.PerformClick()
                                  End Sub)
            ClickMenu(mf, "View", "Grid and Ruler Settings")
            Assert.Equal(1, units) ' centimetres
            Assert.Equal({polMeasurementUnits.polInches, polMeasurementUnits.polInches}, {pd.RulerMeasurementUnits, fv.Form.RulerUnits})
            ' Half an inch is 720 twips, and the grid properties are compared at that value times
            ' 10000.
            Assert.Equal({720 * 10000, 720 * 10000}, {pd.HorizontalGrid, pd.VerticalGrid})
            Dim spacing As String = Nothing
            ' This second handler only reads the spacing and cancels, so nothing changes.
            OnDialog(Of GridForm)(Sub(d)
                                      spacing = d.CBSpacing.Text
                                      d.BtnCancel.PerformClick()
                                  End Sub)
            ' A press and release at mid-width, 5 pixels from the top, lands on the horizontal
            ' ruler and opens the same settings dialog.
            Raise(pd, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, pd.ClientSize.Width \ 2, 5, 0))
            Raise(pd, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, pd.ClientSize.Width \ 2, 5, 0))
            Assert.Equal("1/2", spacing)

            ' Shapes drawn snap to the half-inch grid, and the settings go with the form.
            ClickMenu(mf, "Insert", "Rectangle")
            ' With snap on, each corner goes to the nearest half-inch line: 1500 and 1300 become
            ' 1440, and 2100 and 2300 become 2160.
            Drag(pd, 1500, 1300, 2100, 2300)
            Dim s As Shape = pd.ActivePage.Selection.ShapeRange.Item(1)
            Assert.Equal({1440, 1440, 2160, 2160}, {s.Left, s.Top, s.Right, s.Bottom})
            fv.SaveMFForm(strFile, False)
            ' Opening the saved file through HandleCommand gives a new view, so its settings can
            ' only have come from the file.
            mf.HandleCommand(New String() {strFile})
            Dim pd2 As AxPOLARDraw = ActiveView(mf).PDCtl
            Assert.NotSame(pd, pd2)
            Assert.Equal({True, True, True, True}, {pd2.ShowGrid, pd2.ShowGuidelines, pd2.SnapToGrid, pd2.ShowHorizontalRuler})
            Assert.Equal(polMeasurementUnits.polInches, pd2.RulerMeasurementUnits)
            Assert.Equal(720 * 10000, pd2.HorizontalGrid)
        End Using
    End Sub

    <Fact>
    Public Sub FieldListSelectsRenamesAndReordersFields()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            Dim pd As AxPOLARDraw = fv.PDCtl
            ' AddFields names the three fields Field, Field_2 and Field_3, in that order.
            Dim ctls As MFFormControl() = AddFields(fv, 3)
            ' The nodes are expanded and the events pumped so the child nodes have bounds for
            ' ClickNode to aim at.
            fv.FieldList.ExpandAll()
            Application.DoEvents()

            Dim page As TreeNode = fv.FieldList.Nodes(0)
            ' Clicking a field's node selects that field's shape on the canvas.
            ClickNode(fv.FieldList, page.Nodes(1))
            Assert.Equal({ctls(1).ShapeID}, SelectedIds(pd))

            Dim n As TreeNode = page.Nodes(1)
            ' A second click on the node already selected starts the label edit.
            ClickNode(fv.FieldList, n)
            Assert.True(n.IsEditing)
            EditLabel(fv.FieldList, n, "Weight")
            ' Renaming the node renames the control itself.
            Assert.Equal("Weight", ctls(1).Name)
            Assert.Equal("Weight", n.Text)

            ' Dropping the last field on the first puts it before the first; the form is changed.
            fv.SaveMFForm(Path.Combine(Work, "fieldlist.mfd"), False)
            ' A save clears the changed mark from the view's title.
            Assert.DoesNotContain("*", fv.Text)
            ' The DataObject carries the dragged node; DragEventArgs take screen coordinates, so
            ' the drop point, 5 pixels into the first node at half its height, is converted from
            ' the tree's client area.
            Dim data As New DataObject(page.Nodes(2))
            Dim target As Rectangle = page.Nodes(0).Bounds
            Dim p As Point = fv.FieldList.PointToScreen(New Point(target.X + 5, target.Y + target.Height \ 2))
            ' DragEnter, DragOver and DragDrop are raised in the order a real drag sends them; the
            ' drop puts the third field before the first.
            Raise(fv.FieldList, "DragEnter", New DragEventArgs(data, 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.None))
            Raise(fv.FieldList, "DragOver", New DragEventArgs(data, 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.Move))
            Raise(fv.FieldList, "DragDrop", New DragEventArgs(data, 0, p.X, p.Y, DragDropEffects.Move, DragDropEffects.Move))
            Assert.Equal({ctls(2), ctls(0), ctls(1)}, Fields(fv, 0))
            Assert.Equal({"Field_3", "Field", "Weight"}, fv.FieldList.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(x) x.Text).ToArray())
            Assert.EndsWith(" *", fv.Text)

            ' On an edit-locked page no label edit starts, and Delete keeps its shortcut.
            fv.Form.FormLock.IsLocked = True
            ' Both the form lock and the page's edit lock are set.
            CType(fv.Form.Pages(0), MFFormPage).FormLock_LockEdit = True
            fv.FieldList.Nodes(0).Nodes(0).BeginEdit()
            ' DoEvents lets any edit that BeginEdit would start get under way before the shortcut
            ' is checked.
            Application.DoEvents()
            Assert.Equal(Shortcut.Del, mf.MnuItmEditDelete.Shortcut)
        End Using
    End Sub

    <Fact>
    Public Sub TabOrderMovesAndSortsFieldsByPosition()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            Dim ctls As MFFormControl() = AddFields(fv, 3)
            Dim listed As String() = Nothing, moved As String() = Nothing, back As String() = Nothing
            ' The handler takes a copy of the list at three stages, so the effect of each button
            ' can be checked after the dialog closes.
            OnDialog(Of TabOrder)(Sub(d)
                                      Dim lb As ListBox = d.UcTabOrder1.LBControls
                                      listed = lb.Items.Cast(Of String).ToArray()
                                      ' Up twice, then Down twice, moves only the selected row.
                                      lb.SelectedIndex = 2
                                      d.UcTabOrder1.BtnUp.PerformClick()
                                      d.UcTabOrder1.BtnUp.PerformClick()
                                      moved = lb.Items.Cast(Of String).ToArray()
                                      d.UcTabOrder1.BtnDown.PerformClick()
                                      d.UcTabOrder1.BtnDown.PerformClick()
                                      back = lb.Items.Cast(Of String).ToArray()
                                      ' AddFields put field i at top 1440 + (2 − i) × 1000, that
                                      ' is 3440, 2440 and 1440, so sorting top to bottom gives
                                      ' ctls(2), ctls(1), ctls(0).
                                      d.UcTabOrder1.BtnSortByPosition.PerformClick()
                                      d.BtnOK.PerformClick()
                                  End Sub)
            ClickMenu(mf, "Form", "Tab Order")
            Assert.Equal({"Field", "Field_2", "Field_3"}, listed)
            Assert.Equal({"Field_3", "Field", "Field_2"}, moved)
            Assert.Equal(listed, back)
            ' Top to bottom: the last field placed stands highest.
            Assert.Equal({ctls(2), ctls(1), ctls(0)}, Fields(fv, 0))

            ' With a field locked in its place, Sort by Position is off from the start.
            ctls(0).FormLock_LockTabOrder = True
            Dim bSortable As Boolean = True
            OnDialog(Of TabOrder)(Sub(d)
                                      bSortable = d.UcTabOrder1.BtnSortByPosition.Enabled
                                      d.BtnCancel.PerformClick()
                                  End Sub)
            ClickMenu(mf, "Form", "Tab Order")
            Assert.False(bSortable)
        End Using
    End Sub

    <Fact>
    Public Sub PageOrderKeepsEachPageWithItsDrawingAndFields()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            ' Page 1 gets a rectangle and one field, the two shapes counted later.
            ClickMenu(mf, "Insert", "Rectangle")
            Drag(fv.PDCtl, 1440, 1440, 2880, 2880)
            AddFields(fv, 1)
            ClickMenu(mf, "Page", "Insert Page Last")
            ' AddFields returns every field on the current page; on the fresh second page that is
            ' only the new one, b.
            Dim b As MFFormControl = AddFields(fv, 1)(0)
            ClickMenu(mf, "Page", "Insert Page Last")
            ' The first page may not move while the form is locked.
            fv.Form.FormLock.IsLocked = True
            CType(fv.Form.Pages(0), MFFormPage).FormLock_LockPageOrder = True
            Dim listed As String() = Nothing
            OnDialog(Of FrmPageOrder)(Sub(d)
                                          listed = d.lbPages.Items.Cast(Of String).ToArray()
                                          ' Row 2 is Page 3, and Up moves it above Page 2; the
                                          ' locked first page stays where it is.
                                          d.lbPages.SelectedIndex = 2
                                          d.btnUp.PerformClick()
                                          d.BtnOK.PerformClick()
                                      End Sub)
            ClickMenu(mf, "Page", "Page Order")
            Assert.Equal({"Page 1 - locked", "Page 2", "Page 3"}, listed)
            Assert.Equal({"Page 1", "Page 3", "Page 2"}, PageNames(fv))
            ' The view stays on index 0, which still holds the rectangle and the field.
            Assert.Equal(0, fv.PageNum)
            Assert.Equal(2, fv.PDCtl.ActivePage.Shapes.Count)

            ' A field clicked on the moved page is its own in the field list.
            ClickMenu(mf, "View", "Next Page")
            ClickMenu(mf, "View", "Next Page")
            ClickMenu(mf, "Insert", "Select")
            ' The click far away clears the selection; 2000, 1800 falls inside b, which AddFields
            ' placed at 1440 to 2880 across and 1440 to 2160 down.
            Click(fv.PDCtl, 10000, 10000)
            Click(fv.PDCtl, 2000, 1800)
            ' The field list's selected node carries its control in Tag.
            Assert.Same(b, fv.FieldList.SelectedNode?.Tag)
        End Using
    End Sub

#Region "Helpers"
    Private Shared Function AllShapes(ByVal pd As AxPOLARDraw) As List(Of Shape)
        ' The page's Shapes collection is indexed from 1, hence the range starting at 1.
        Return Enumerable.Range(1, pd.ActivePage.Shapes.Count).Select(Function(i) CType(pd.ActivePage.Shapes.Item(i), Shape)).ToList()
    End Function

    Private Shared Function SelectedIds(ByVal pd As AxPOLARDraw) As Integer()
        Dim r As ShapeRange = pd.ActivePage.Selection.ShapeRange
        ' The selection's ShapeRange is likewise indexed from 1.
        Return Enumerable.Range(1, r.Count).Select(Function(i) CType(r.Item(i), Shape).ID).ToArray()
    End Function

    ' Within a pixel or so of where the mouse went.
    Private Shared Sub Near(ByVal r As Rectangle, ByVal s As Shape)
        ' Each edge is compared on its own, so both position and size count, with a tolerance of
        ' 30 twips either way.
        For Each d As Integer In {r.Left - s.Left, r.Top - s.Top, r.Right - s.Right, r.Bottom - s.Bottom}
            Assert.InRange(d, -30, 30)
        Next
    End Sub

    Private Shared Function Ole(ByVal c As Color) As UInteger
        ' ToOle gives an Integer; it is turned into a UInteger to compare with the shapes' colour
        ' properties.
        Return CUInt(ColorTranslator.ToOle(c))
    End Function

    Private Shared Function PageNames(ByVal fv As FormView) As String()
        ' The page names are listed in the form's page order.
        Return fv.Form.Pages.Cast(Of MFFormPage).Select(Function(p) p.Name).ToArray()
    End Function

    Private Shared Function Fields(ByVal fv As FormView, ByVal nPage As Integer) As MFFormControl()
        ' The tests read the page's ControlList order as the tab order and as the field list
        ' order.
        Return CType(fv.Form.Pages(nPage), MFFormPage).ControlList.Cast(Of MFFormControl).ToArray()
    End Function

    ' Freeform fields placed without their dialog (placing fields is another job), on steps
    ' rising from left to right.
    Private Shared Function AddFields(ByVal fv As FormView, ByVal n As Integer) As MFFormControl()
        ' Field i goes at x = 1440 + 2000i and y = 1440 + (n − 1 − i) × 1000, 1440 by 720 twips in
        ' size; for n = 3 the first is at (1440, 3440) and the last at (5440, 1440).
        For i As Integer = 0 To n - 1
            fv.AddBasicShape(New MFFreeform(), "Field", 1440 + i * 2000, 1440 + (n - 1 - i) * 1000, 2880 + i * 2000, 2160 + (n - 1 - i) * 1000, True)
        Next
        ' The result covers every field on the current page, not only the new ones.
        Return Fields(fv, fv.PageNum)
    End Function
#End Region
End Class

' The designer's canvas and lists worked as a user does: mouse and keys go in through the
' controls' own handlers, on the canvas at the client pixels of page positions (twips), with
' modifier keys held in Mono's keyboard state.
Friend Module CanvasInput
    ''' <summary>
    ''' These binding flags reach private instance members through reflection.
    ''' </summary>
    Private ReadOnly NP As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ' A command of a view's own menus (the canvas context menu).
    Friend Sub Ctx(ByVal it As TD.SandBar.ToolbarItemBase)
        ' The SandBar item's private Item field holds the ToolStripItem, and PerformClick runs the
        ' command as a menu click would; DoEvents lets its handlers finish.
        CType(GetType(TD.SandBar.ToolbarItemBase).GetField("Item", NP).GetValue(it), ToolStripItem).PerformClick()
        Application.DoEvents()
    End Sub

    ' Runs the action on the next common dialog of type T that opens (Mono shows it in a form of
    ' its own), then closes it with OK.
    Friend Sub OnCommon(Of T As CommonDialog)(ByVal action As Action(Of T), Optional ByVal bOK As Boolean = True)
        ' The timer polls every 50 ms; its ticks run inside the modal loop of the dialog opened
        ' after it is armed.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim f As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "DialogForm" AndAlso x.Visible)
                                 If f Is Nothing Then Return
                                 ' The private owner field gives the CommonDialog behind the form;
                                 ' a dialog of another type is passed over and polling goes on.
                                 Dim d As T = TryCast(f.GetType().GetField("owner", NP).GetValue(f), T)
                                 If d Is Nothing Then Return
                                 ' The timer stops before the action runs, so each OnCommon serves
                                 ' exactly one dialog, and any OnCommon called inside the action
                                 ' starts a fresh timer for the next one.
                                 tmr.Stop()
                                 tmr.Dispose()
                                 action(d)
                                 ' Setting DialogResult closes the modal form; with bOK False the
                                 ' form is left for the action to close.
                                 If bOK Then f.DialogResult = DialogResult.OK
                             End Sub
        tmr.Start()
    End Sub

    Friend Function Px(ByVal pd As AxPOLARDraw, ByVal x As Integer, ByVal y As Integer) As Point
        ' The control's private ToScreen turns a page position in twips into a PointF in client
        ' pixels, which is then rounded.
        Return Point.Round(CType(GetType(AxPOLARDraw).GetMethod("ToScreen", NP).Invoke(pd, New Object() {x, y}), PointF))
    End Function

    Friend Sub Raise(ByVal c As Control, ByVal strEvent As String, ByVal e As EventArgs)
        ' The protected On<Event> method is found by name and by the argument's runtime type, and
        ' calling it runs the control's own handlers; DoEvents then lets anything they post run.
        c.GetType().GetMethod("On" & strEvent, NP, Nothing, New Type() {e.GetType()}, Nothing).Invoke(c, New Object() {e})
        Application.DoEvents()
    End Sub

    ' A press and release at a page position, as Mono sends them (a second press counts as a
    ' double click).
    Friend Sub Click(ByVal pd As AxPOLARDraw, ByVal x As Integer, ByVal y As Integer, Optional ByVal btn As MouseButtons = MouseButtons.Left, Optional ByVal nClicks As Integer = 1)
        Dim p As Point = Px(pd, x, y)
        Dim e As New MouseEventArgs(btn, nClicks, p.X, p.Y, 0)
        Raise(pd, "MouseDown", e)
        ' When nClicks is over 1, DoubleClick takes the place of Click.
        Raise(pd, If(nClicks > 1, "DoubleClick", "Click"), e)
        Raise(pd, "MouseUp", e)
    End Sub

    Friend Sub Drag(ByVal pd As AxPOLARDraw, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim a As Point = Px(pd, x1, y1), b As Point = Px(pd, x2, y2)
        Raise(pd, "MouseDown", New MouseEventArgs(MouseButtons.Left, 1, a.X, a.Y, 0))
        ' A move to the midpoint comes first, so the handler sees motion before the end point.
        Raise(pd, "MouseMove", New MouseEventArgs(MouseButtons.Left, 0, (a.X + b.X) \ 2, (a.Y + b.Y) \ 2, 0))
        Raise(pd, "MouseMove", New MouseEventArgs(MouseButtons.Left, 0, b.X, b.Y, 0))
        ' Click comes before MouseUp, the same order the Click helper uses.
        Raise(pd, "Click", New MouseEventArgs(MouseButtons.Left, 1, b.X, b.Y, 0))
        Raise(pd, "MouseUp", New MouseEventArgs(MouseButtons.Left, 1, b.X, b.Y, 0))
    End Sub

    ' A key pressed and released on the canvas with the given modifiers held.
    Friend Sub Key(ByVal pd As AxPOLARDraw, ByVal k As Keys, Optional ByVal mods As Keys = Keys.None)
        ' The modifiers are held before the events are raised, so handlers that read
        ' Control.ModifierKeys see them; KeyData carries them as well.
        Hold(mods)
        Try
            Raise(pd, "KeyDown", New KeyEventArgs(k Or mods))
            Raise(pd, "KeyUp", New KeyEventArgs(k Or mods))
        Finally
            ' The Finally releases the modifiers even when a handler throws, so later input is not
            ' sent with them held.
            Hold(Keys.None)
        End Try
    End Sub

    ' Sets Shift, Ctrl and Alt in the key state Mono's X11 keyboard reports as Control.ModifierKeys.
    Friend Sub Hold(ByVal mods As Keys)
        Dim tX11 As Type = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11")
        ' The static Keyboard field of Mono's X11 backend holds the keyboard state.
        Dim kb As Object = tX11.GetField("Keyboard", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim tbl As Byte() = CType(kb.GetType().GetField("key_state_table", NP).GetValue(kb), Byte())
        ' The indices &H10, &H11 and &H12 equal Keys.ShiftKey, Keys.ControlKey and Keys.Menu, and
        ' the high bit &H80 marks a key as down; each call sets all three, so Hold(Keys.None)
        ' releases them all.
        tbl(&H10) = If((mods And Keys.Shift) <> 0, CByte(&H80), CByte(0))
        tbl(&H11) = If((mods And Keys.Control) <> 0, CByte(&H80), CByte(0))
        tbl(&H12) = If((mods And Keys.Alt) <> 0, CByte(&H80), CByte(0))
    End Sub

    ' A left click on a tree node.
    Friend Sub ClickNode(ByVal tv As TreeView, ByVal n As TreeNode)
        ' The point sits 5 pixels into the node's bounds at half its height, in the tree's client
        ' coordinates.
        Dim p As New Point(n.Bounds.X + 5, n.Bounds.Y + n.Bounds.Height \ 2)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)
        ' The events go in the same order as a click on the canvas.
        Raise(tv, "MouseDown", e)
        Raise(tv, "Click", e)
        Raise(tv, "MouseUp", e)
    End Sub

    ' Types a new label into the node's edit box and ends the edit.
    Friend Sub EditLabel(ByVal tv As TreeView, ByVal n As TreeNode, ByVal strText As String)
        ' DoEvents first, so a pending label edit has created its edit box.
        Application.DoEvents()
        CType(GetType(TreeView).GetField("edit_text_box", NP).GetValue(tv), TextBox).Text = strText
        ' EndEdit(False) commits the typed text rather than cancelling it.
        n.EndEdit(False)
        Application.DoEvents()
    End Sub
End Module
