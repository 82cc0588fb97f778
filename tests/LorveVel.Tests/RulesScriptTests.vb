Imports System.IO
Imports System.Reflection
Imports LorveVel
Imports TalroVel.MiForms.Validation

' Jobs 16-18: validation rules, the VB script editor and the JavaScript of a form.
<Collection("Designer")>
Public Class RulesScriptTests
    ''' <summary>
    ''' Private and protected members are included, so reflection reaches the dialogs' private
    ''' controls and each control's protected On... raisers. Shared members are not included.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ' Calls a control's protected event raiser (OnDoubleClick, OnMouseDown, ...).
    Private Shared Sub Raise(ByVal c As Control, ByVal strWhat As String, ByVal e As EventArgs)
        ' The parameter list picks the overload that takes e's runtime type, so a MouseEventArgs
        ' selects OnMouseDown(MouseEventArgs). Anything thrown inside the raiser comes back
        ' wrapped in a TargetInvocationException.
        c.GetType().GetMethod(strWhat, Flags, Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    ' A member by name: a field, or the property VB makes of a WithEvents field.
    Private Shared Function Field(Of T)(ByVal o As Object, ByVal strName As String) As T
        ' Fields are tried first. When no field matches, the name is read as a property, and a
        ' missing property throws on the Nothing that GetProperty returns.
        Dim f = o.GetType().GetField(strName, Flags)
        If f IsNot Nothing Then Return CType(f.GetValue(o), T)
        Return CType(o.GetType().GetProperty(strName, Flags).GetValue(o), T)
    End Function

    ' Insert > Hidden Field, a drag on the page, and the field's dialog.
    Private Shared Sub PlaceHidden(ByVal mf As MainForm, ByVal strName As String, ByVal bRequired As Boolean, ByVal y As Integer)
        ClickMenu(mf, "Insert", "Hidden Field")
        ' The handler is armed before the drag, so it is in place whenever the field's dialog
        ' opens. It gives the field the same name and caption, sets the required flag and
        ' confirms.
        OnDialog(Of MFHiddenProp)(Sub(dlg)
                                      dlg.MEFieldName.Text = strName
                                      dlg.TBCaption.Text = strName
                                      dlg.cbRequired.Checked = bRequired
                                      dlg.BtnOK.PerformClick()
                                  End Sub)
        Dim pd As Control = ActiveView(mf).PDCtl
        ' The drag runs from (100, y) to (300, y + 40). With y = 100 it covers x 100..300 and y
        ' 100..140, so callers space their fields 100 apart to keep them from overlapping.
        Raise(pd, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, y, 0))
        Raise(pd, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 1, 300, y + 40, 0))
        Raise(pd, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 300, y + 40, 0))
        ' Queued messages are run so the placed field and its dialog are finished before the
        ' caller goes on.
        Application.DoEvents()
    End Sub

    ' Fills row n of an expression builder: field, the comparison shown as strCmp, and the value.
    Private Shared Sub SetRow(ByVal xb As ExpBuilder.ExpBuilder, ByVal n As Integer, ByVal strField As String, ByVal strCmp As String, ByVal strValue As String)
        ' Combos are taken in the builder's control order, three per row, and the first of each
        ' three is skipped. Row n's field is combo 3n+1 and its comparison is combo 3n+2, so row 0
        ' uses combos 1 and 2. Text box n holds row n's value.
        Dim combos = xb.Controls.OfType(Of ComboBox)().ToList()
        Dim fld = combos(3 * n + 1), cmp = combos(3 * n + 2)
        ' First throws when no item's text matches, so a misspelt field or comparison fails the
        ' test here rather than later.
        fld.SelectedItem = fld.Items.Cast(Of Object)().First(Function(f) f.ToString() = strField)
        cmp.SelectedItem = cmp.Items.Cast(Of Object)().First(Function(c) c.ToString() = strCmp)
        xb.Controls.OfType(Of TextBox)().ToList()(n).Text = strValue
    End Sub

    Private Shared Function Builder(ByVal dlg As FrmValidationRules, ByVal strPart As String) As ExpBuilder.ExpBuilder
        ' Each builder sits in a member named _xBuilder plus the part, so "If" reads _xBuilderIf.
        Return Field(Of ExpBuilder.ExpBuilder)(dlg, "_xBuilder" & strPart)
    End Function

    Private Shared Sub AddRule(ByVal dlg As FrmValidationRules, ByVal strDesc As String)
        ' Add creates and selects a new rule, and the texts typed after it land on that rule. The
        ' long text is the short one plus a period, which the generated ValidationRule call
        ' repeats.
        dlg._btnAdd.PerformClick()
        dlg._tbShortDesc.Text = strDesc
        dlg._tbLongDesc.Text = strDesc & "."
    End Sub

    <Fact>
    Public Sub ValidationRulesDialogRulesSurviveReopenAndReachBothScripts()
        ' The saved form goes in the test's work folder and is reopened from there.
        Dim strFile As String = Path.Combine(Work, "rules.mfd")
        Using mf As MainForm = StartDesigner()
            Dim fv = NewForm(mf, "Rules")
            ' Age is required and Weight is not. Only the required flag yields a rule of its own,
            ' which is why the list holds just "Age is required" when the dialog opens.
            PlaceHidden(mf, "Age", True, 100)
            PlaceHidden(mf, "Weight", False, 200)
            Dim shown As New List(Of String)
            OnDialog(Of FrmValidationRules)(
                Sub(dlg)
                    ' The list is read before any edit, so it shows only the rules the form
                    ' already had.
                    For Each r In dlg._lbRules.Items : shown.Add(r.ToString()) : Next
                    AddRule(dlg, "Weight given")
                    ' The "is not empty" comparison takes no value, hence the empty string.
                    SetRow(Builder(dlg, "Simple"), 0, "Weight", "is not empty", "")
                    AddRule(dlg, "Adult weight")
                    ' Choosing If-Then switches the rule to its If and Then builders, which
                    ' receive the rows below.
                    dlg._rbIfThen.Checked = True
                    SetRow(Builder(dlg, "If"), 0, "Age", ">= (number)", "18")
                    SetRow(Builder(dlg, "Then"), 0, "Weight", "> (number)", "40")
                    AddRule(dlg, "Child weight")
                    dlg._rbIfThenElse.Checked = True
                    SetRow(Builder(dlg, "If"), 0, "Age", "< (number)", "18")
                    SetRow(Builder(dlg, "Then"), 0, "Weight", "is set to (number)", "10")
                    ' The Else value is an expression over another field, which both generators
                    ' turn into a numeric read of Age.
                    SetRow(Builder(dlg, "Else"), 0, "Weight", "is set to (number)", "[Age] * 2")
                    ' At this point the list is Age is required, Weight given, Adult weight, Child
                    ' weight. Up moves the selected newest rule above Adult weight, and index 1
                    ' then picks "Weight given" for deletion. That leaves Age is required, Child
                    ' weight, Adult weight.
                    dlg._btnUp.PerformClick()
                    dlg._lbRules.SelectedIndex = 1
                    ' The Yes answer is queued before Delete so the confirmation prompt is
                    ' accepted.
                    OnMessageBox(DialogResult.Yes)
                    dlg._btnDelete.PerformClick()
                    dlg._btnOK.PerformClick()
                End Sub)
            ' Clicking the menu item opens the dialog, and the handler queued above runs in it.
            ClickMenu(mf, "Form", "Validation Rules")
            Assert.Equal({"Age is required"}, shown)
            Assert.Equal({"Age is required", "Child weight", "Adult weight"}, fv.Form.ValidationRules.Cast(Of MFValidationRule).Select(Function(r) r.ShortDescription))
            Assert.True(fv.Dirty)

            fv.SaveMFForm(strFile, False)
            ' Opening the saved file through HandleCommand gives a new active view. The checks
            ' below therefore read the stored rules, not the ones in memory.
            mf.HandleCommand(New String() {strFile})
            Dim xform As MFForm = ActiveView(mf).Form
            Dim rules = xform.ValidationRules.Cast(Of MFValidationRule).ToList()
            ' Type and order both survive the round trip: Simple for the required rule, then Child
            ' weight as IfThenElse and Adult weight as IfThen.
            Assert.Equal({ValidationRule.RuleTypeEnum.Simple, ValidationRule.RuleTypeEnum.IfThenElse, ValidationRule.RuleTypeEnum.IfThen}, rules.Select(Function(r) r.RuleType).ToArray())
            Assert.Equal("[Age] < (number) 18", rules(1).IfExp.ToString())
            Assert.Equal("[Weight] is set to (number) [Age] * 2", rules(1).ElseExp.ToString())
            ' Saving regenerated both scripts' validation regions; the VB one compiles.
            Dim vb As String = xform.Script.Source.Replace(vbCr, "")
            ' The required check on Age becomes a comparison with the empty string.
            Assert.Contains("bRes = (_Age.Value <> """")", vb)
            Assert.Contains("If ((_Age.NumericValue >= 18)) Then" & vbLf & "                bRes = (_Weight.NumericValue > 40)", vb)
            Assert.Contains("_Weight.Value = CStr(10)" & vbLf & "                Else" & vbLf & "                    _Weight.Value = CStr(_Age.NumericValue * 2)", vb)
            ' Adult weight, now the third rule, is emitted as VR3 with its two texts and both
            ' fields it reads.
            Assert.Contains("Me.ValidationRule(""VR3"", bRes, ""Adult weight"", ""Adult weight."", New String() {""Age"",""Weight""}", vb)
            Dim js As String = xform.ScriptJS.Source.Replace(vbCr, "")
            Assert.Contains("function MFAutoValidate(triggeringField) {", js)
            Assert.Contains("_Form.setValue('Weight',10);" & vbLf & "        } else {" & vbLf & "            _Form.setValue('Weight',_Form.getNumericValue('Age') * 2);", js)
            Assert.Contains("bRes = (_Form.getNumericValue('Weight') > 40);", js)
            Dim strDll As String = ""
            ' Compile returns the built assembly's path through strDll. Its folder is deleted
            ' afterward so repeated runs leave nothing behind.
            Assert.True(xform.Script.Compile(xform, strDll, False))
            Assert.True(File.Exists(strDll))
            Directory.Delete(Path.GetDirectoryName(strDll), True)
        End Using
        ' A rule on an audio annotation's recordings has a JavaScript form too.
        Assert.Equal("_Form.hasRecordings('Memo')", ValidationHelper.GenerateValidationField(New MFAudioAnnotation With {.Name = "Memo"}).RecordingsCalc)
    End Sub

    <Fact>
    Public Sub RuleCopiedInOneFormPastesIntoAnotherAndItsFieldsAreChecked()
        Using mf As MainForm = StartDesigner()
            Dim fvA = NewForm(mf, "A")
            ' Age is not required here, so the rule added below is form A's only rule.
            PlaceHidden(mf, "Age", False, 100)
            OnDialog(Of FrmValidationRules)(Sub(dlg)
                                                AddRule(dlg, "Adult")
                                                SetRow(Builder(dlg, "Simple"), 0, "Age", ">= (number)", "18")
                                                dlg._btnOK.PerformClick()
                                            End Sub)
            ClickMenu(mf, "Form", "Validation Rules")
            Dim fvB = NewForm(mf, "B")
            PlaceHidden(mf, "Weight", False, 100)

            ' Activating a view makes it the form that the Form menu commands act on.
            fvA.Activate()
            OnDialog(Of FrmValidationRules)(Sub(dlg)
                                                dlg._lbRules.SelectedIndex = 0
                                                ' Copy puts the rule on the clipboard as script
                                                ' text. Paste into the same form then adds a
                                                ' separate rule whose name gains the prefix "Copy
                                                ' of".
                                                dlg._btnCopy.PerformClick()
                                                dlg._btnPaste.PerformClick()
                                                dlg._btnOK.PerformClick()
                                            End Sub)
            ClickMenu(mf, "Form", "Validation Rules")
            Assert.Equal({"Adult", "Copy of Adult"}, fvA.Form.ValidationRules.Cast(Of MFValidationRule).Select(Function(r) r.ShortDescription).ToArray())
            Assert.NotSame(fvA.Form.ValidationRules(0), fvA.Form.ValidationRules(1))
            ' The clipboard's second line is the rule's bRes assignment. Splitting on both CRLF
            ' and LF handles either line ending, and dropping "bRes = " leaves the bare condition.
            Assert.Equal("(_Age.NumericValue >= 18)", Clipboard.GetText().Trim().Split({vbCrLf, vbLf}, StringSplitOptions.None)(1).Trim().Substring("bRes = ".Length))

            ' Form B has no field Age: OK names the missing field and the rule, and leaves the form's rules as they were.
            fvB.Activate()
            Dim texts As New List(Of String)
            Dim nPasted As Integer
            OnDialog(Of FrmValidationRules)(Sub(dlg)
                                                ' Paste adds the rule to the list even though form B
                                                ' has no Age field; the check comes only at OK.
                                                dlg._btnPaste.PerformClick()
                                                nPasted = dlg._lbRules.Items.Count
                                                ' OK is queued for the expected message box, and
                                                ' texts collects its message.
                                                OnMessageBox(DialogResult.OK, texts)
                                                dlg._btnOK.PerformClick()
                                                ' Once OK has been refused, Cancel closes the dialog
                                                ' without storing the pasted rule.
                                                dlg._btnCancel.PerformClick()
                                            End Sub)
            ClickMenu(mf, "Form", "Validation Rules")
            Assert.Equal(1, nPasted)
            Assert.Equal({"The field 'Age' used by the validation rule 'Adult' does not exist."}, texts)
            Assert.Empty(fvB.Form.ValidationRules)
        End Using
    End Sub

    Private Shared Function Nodes(ByVal nc As TreeNodeCollection) As IEnumerable(Of TreeNode)
        ' Each node comes before its children, so a search by text covers the whole tree at any
        ' depth.
        Return nc.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(Nodes(n.Nodes)))
    End Function

    ' The line (1-based) of the editor's selection start.
    Private Shared Function SelectedLine(ByVal ed As ActiproSoftware.SyntaxEditor.SyntaxEditor) As Integer
        ' OffsetToPosition counts lines from zero, hence the +1.
        Return ed.Document.OffsetToPosition(ed.SelectedView.Selection.StartOffset).Line + 1
    End Function

    ' Answers the next open-file dialog (Mono's form of it) with a file.
    Private Shared Sub OnOpenFile(ByVal strFile As String)
        ' The file dialog blocks while it is open, so a 50 ms timer polls the open forms from the
        ' message loop until the dialog shows.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim dlg = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().Name.Contains("DialogForm"))
                                 If dlg Is Nothing Then Return
                                 ' The timer is stopped at the first match, so each call answers
                                 ' exactly one dialog.
                                 tmr.Stop()
                                 tmr.Dispose()
                                 Dim all = AllControls(dlg).ToList()
                                 ' The last plain ComboBox in control order is taken as the
                                 ' file-name box; the exact type test skips derived combo types.
                                 all.Last(Function(c) c.GetType() Is GetType(ComboBox)).Text = strFile
                                 ' Mnemonic ampersands are removed before comparing, so "&Open"
                                 ' matches.
                                 all.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                             End Sub
        tmr.Start()
    End Sub

    Private Shared Function AllControls(ByVal c As Control) As IEnumerable(Of Control)
        ' Walks the same way as Nodes, a control before its children, so controls nested in panels
        ' are found.
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    <Fact>
    Public Sub ScriptEditorAddsAndRemovesReferencesFindsGoesToLineAndPreviews()
        ' A library of the user's, outside the program's folder, used by the script.
        Dim strDll As String = Path.Combine(Work, "refs", "SchemaLib.dll")
        Directory.CreateDirectory(Path.GetDirectoryName(strDll))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TalroVel.MiForms.Schema.dll"), strDll, True)
        Using mf As MainForm = StartDesigner()
            Dim fv = NewForm(mf, "Refs")
            Dim log As New List(Of String)
            OnDialog(Of ScriptEditorActipro)(
                Sub(dlg)
                    Dim ed = Field(Of ActiproSoftware.SyntaxEditor.SyntaxEditor)(dlg, "editor")
                    Dim refs = dlg.lstViewReferences
                    Dim lv = Field(Of ListView)(dlg, "errorsListView")
                    ' A field of the Schema type makes the script need that library. The error
                    ' list then shows 0 entries while the reference is present and 1 after it is
                    ' removed.
                    ed.Document.Text = ed.Document.Text.Replace("    Inherits FormScript", "    Inherits FormScript" & vbCrLf & "    Private m_xType As New TalroVel.MiForms.Schema.SimpleType()")
                    OnDialog(Of AssemblyPicker)(Sub(picker)
                                                    ' The file answer must be armed before Browse opens
                                                    ' the dialog.
                                                    OnOpenFile(strDll)
                                                    picker.BtnBrowse.PerformClick()
                                                    ' The picker lists the assembly's name, not the
                                                    ' copied file name SchemaLib.dll.
                                                    log.Add("picked " & String.Join(",", picker.ListView1.SelectedItems.Cast(Of ListViewItem).Select(Function(i) i.Text)))
                                                    picker.BtnAdd.PerformClick()
                                                End Sub)
                    Field(Of ToolStripItem)(dlg.MnuBtnAddReference, "Item").PerformClick()
                    log.Add("listed " & refs.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = "TalroVel.MiForms.Schema") & " " & lv.Items.Count)
                    Dim tp = CType(refs.Parent, TabPage)
                    ' The references tab is brought forward and messages are run so the list is
                    ' showing before an item is selected in it.
                    CType(tp.Parent, TabControl).SelectedTab = tp
                    Application.DoEvents()
                    refs.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "TalroVel.MiForms.Schema").Selected = True
                    Field(Of ToolStripItem)(dlg.MnuBtnDelReference, "Item").PerformClick()
                    log.Add("listed " & refs.Items.Cast(Of ListViewItem).Any(Function(i) i.Text = "TalroVel.MiForms.Schema") & " " & lv.Items.Count)

                    ' Search > Find finds the text; Go To Line moves the caret.
                    Field(Of MenuItem)(dlg, "searchFindMenuItem").PerformClick()
                    ' Single requires exactly one Find form to be open.
                    Dim frm = Application.OpenForms.OfType(Of FindReplaceForm)().Single()
                    AllControls(frm).OfType(Of TextBox)().First().Text = "Inherits FormScript"
                    AllControls(frm).OfType(Of Button)().First(Function(b) b.Text = "&Find Next").PerformClick()
                    log.Add("found " & ed.SelectedView.SelectedText)
                    ' The form is hidden rather than closed.
                    frm.Hide()
                    OnDialog(Of GoToLineForm)(Sub(g)
                                                  ' Setting DialogResult, with no button clicked,
                                                  ' closes the modal form as if OK had been pressed.
                                                  AllControls(g).OfType(Of NumericUpDown)().Single().Value = 3
                                                  g.DialogResult = DialogResult.OK
                                              End Sub)
                    Field(Of MenuItem)(dlg, "searchGoToLineMenuItem").PerformClick()
                    log.Add("line " & SelectedLine(ed))
                    OnDialog(Of PrintPreviewDialog)(Sub(pp)
                                                        log.Add("preview " & (pp.Document IsNot Nothing))
                                                        pp.Close()
                                                    End Sub)
                    Field(Of MenuItem)(dlg, "filePrintPreviewMenuItem").PerformClick()
                    dlg.Close()
                End Sub)
            ClickMenu(mf, "Form", "Edit Script")
            Assert.Equal({"picked TalroVel.MiForms.Schema", "listed True 0", "listed False 1", "found Inherits FormScript", "line 3", "preview True"}, log)
        End Using
    End Sub

    <Fact>
    Public Sub FieldEventsMenuOpensTheEditorOnItsNewHandler()
        Using mf As MainForm = StartDesigner()
            Dim fv = NewForm(mf, "Events")
            PlaceHidden(mf, "Age", False, 100)
            ' A right click on the field builds its Events menu.
            Dim pd As Control = fv.PDCtl
            ' Shapes is indexed from 1 to Count, and the first shape whose Managed flag is set is
            ' taken.
            Dim shp = Enumerable.Range(1, fv.PDCtl.ActivePage.Shapes.Count).Select(Function(i) fv.PDCtl.ActivePage.Shapes.Item(i)).First(Function(x) x.Managed)
            ' ToScreen maps the shape's centre to control coordinates. Integer division rounds
            ' down, so left 100 and right 301 give 200.
            Dim pt = CType(pd.GetType().GetMethod("ToScreen", Flags).Invoke(pd, {(shp.Left + shp.Right) \ 2, (shp.Top + shp.Bottom) \ 2}), PointF)
            ' A left click at (400, 400) lies outside the field's drag of x 100..300 and y
            ' 100..140, and comes before the right click on the field's centre.
            Raise(pd, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 400, 400, 0))
            Raise(pd, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 400, 400, 0))
            Raise(pd, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, CInt(pt.X), CInt(pt.Y), 0))
            Raise(pd, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, CInt(pt.X), CInt(pt.Y), 0))
            Application.DoEvents()
            Dim item = fv.MBIEvents.Items.Cast(Of TD.SandBar.MenuButtonItem)().First(Function(m) m.Text = "AfterSetData")
            ' Unchecked means the event has no handler yet.
            Assert.False(item.Checked)
            Dim strSig = "Public Sub Ctl_Age_AfterSetData(ByVal e As AfterSetDataEventArgs)"
            Dim bInserted As Boolean
            OnDialog(Of ScriptEditorActipro)(Sub(dlg)
                                                 Dim ed = Field(Of ActiproSoftware.SyntaxEditor.SyntaxEditor)(dlg, "editor")
                                                 Dim t0 = Date.Now
                                                 ' The stub may appear only after the editor opens,
                                                 ' so the text is polled for up to 5 seconds, with
                                                 ' messages run every 20 ms.
                                                 While Not ed.Document.Text.Contains(strSig) AndAlso (Date.Now - t0).TotalSeconds < 5
                                                     Application.DoEvents()
                                                     Threading.Thread.Sleep(20)
                                                 End While
                                                 bInserted = ed.Document.Text.Contains(strSig)
                                                 dlg.Close()
                                             End Sub)
            ' Clicking the menu entry opens the editor, and the handler queued above runs in it.
            Field(Of ToolStripItem)(item, "Item").PerformClick()
            Assert.True(bInserted)
            ' The attribute line, ending in a " _ " continuation, comes directly before the
            ' handler's signature.
            Assert.Contains("<MiCode(ControlScriptEventType.AfterSetData, ""Age"")> _ " & vbCrLf & "    " & strSig, fv.Form.Script.Source)
            Assert.True(fv.Dirty)
        End Using
    End Sub

    <Fact>
    Public Sub MobileWebScriptEditsTheJavaScriptAndOlderWireupIsUpgraded()
        Using mf As MainForm = StartDesigner()
            Dim fv = NewForm(mf, "Web")
            ' Dirty is cleared first so the check at the end shows the dialog set it.
            fv.Dirty = False
            Dim strOld As String = fv.Form.ScriptJS.Source
            Dim strShown As String = Nothing
            OnDialog(Of FrmScriptJS)(Sub(dlg)
                                         strShown = dlg.tbScript.Text
                                         dlg.tbScript.AppendText(vbCrLf & "function mine() { }")
                                         dlg.btnOK.PerformClick()
                                     End Sub)
            ClickMenu(mf, "Form", "Mobile Web Script")
            ' The text box and the stored source may differ in line endings, so CRs are dropped
            ' before comparing.
            Assert.Equal(strOld.Replace(vbCr, ""), strShown.Replace(vbCr, ""))
            Assert.EndsWith(vbLf & "function mine() { }", fv.Form.ScriptJS.Source)
            Assert.True(fv.Dirty)
        End Using

        ' A 9.x script's "setForm: setForm, ..." block becomes the marked wire-up block the JS IDE rewrites.
        Dim strNew As String = ""
        ' The converted text comes back through strNew, and the return value reports success.
        Assert.True(MFForm.TryConvertJSScript9xTo10x(MFScript.GetLegacyJSSkeleton(), strNew))
        strNew = strNew.Replace(vbCr, "")
        Assert.DoesNotContain("setForm: setForm," & vbLf & "    autoValidate", strNew)
        Assert.Contains("return {" & vbLf & "///!BEGIN_AUTO_EVENTS" & vbLf & "// autoValidate: MFAutoValidate,", strNew)
        Assert.Contains("// beforeDiscard: MFBeforeDiscard" & vbLf & "///!END_AUTO_EVENTS" & vbLf & "};", strNew)
        ' A begin marker with no end marker after it leaves the script as it was.
        Dim strOpen As String = "return {" & vbLf & "///!BEGIN_AUTO_EVENTS" & vbLf & "};"
        Assert.Equal(strOpen, MiJSBuiltInFunctions.ReplaceEventWireup(strOpen, "///!BEGIN_AUTO_EVENTS" & vbLf & "///!END_AUTO_EVENTS"))
    End Sub

    <Fact>
    Public Sub ScriptEditorInsertsHandlersCompilesWithErrorLinesAndKeepsEdits()
        Using mf As MainForm = StartDesigner()
            Dim fv = NewForm(mf, "Script")
            PlaceHidden(mf, "Age", True, 100)
            fv.Dirty = False
            Dim log As New List(Of String)
            OnDialog(Of ScriptEditorActipro)(
                Sub(dlg)
                    Dim ed = Field(Of ActiproSoftware.SyntaxEditor.SyntaxEditor)(dlg, "editor")
                    Dim tree = dlg.TreeView1
                    Dim node = Nodes(tree.Nodes).First(Function(n) n.Text = "AfterOpen")
                    log.Add("marked " & node.NodeFont.Bold)
                    tree.SelectedNode = node
                    ' The first double click inserts the stub. The second must not add another
                    ' one, which the "stubs 1" entry checks.
                    Raise(tree, "OnDoubleClick", EventArgs.Empty)
                    Raise(tree, "OnDoubleClick", EventArgs.Empty)
                    log.Add("marked " & node.NodeFont.Bold)
                    Dim strSig = "Public Sub Form_AfterOpen(ByVal e As AfterOpenEventArgs)"
                    ' Splitting on the signature yields one more piece than it has occurrences.
                    log.Add("stubs " & (ed.Document.Text.Split({strSig}, StringSplitOptions.None).Length - 1))
                    log.Add("at body " & (SelectedLine(ed) = ed.Document.Text.Substring(0, ed.Document.Text.IndexOf(strSig)).Split(CChar(vbLf)).Length + 1))

                    ed.Document.Text = ed.Document.Text.Replace(strSig, strSig & vbCrLf & "        Dim n As Integer = Undefined")
                    ' Counting the pieces before "Undefined" gives its 1-based line, the number
                    ' the error row should show.
                    Dim nLine = ed.Document.Text.Substring(0, ed.Document.Text.IndexOf("Undefined")).Split(CChar(vbLf)).Length
                    Dim miCompile = dlg.miCompile
                    miCompile.PerformClick()
                    Dim lv = Field(Of ListView)(dlg, "errorsListView")
                    Dim err = lv.Items.Cast(Of ListViewItem)().Single()
                    ' The row's text is the error's line number, and sub-item 2 holds its message.
                    log.Add("error " & (err.Text = nLine.ToString()) & " " & err.SubItems(2).Text.Contains("Undefined"))
                    ' The user brings the Errors tab forward (Mono shows it only once chosen).
                    Dim tp = CType(lv.Parent, TabPage), tc = CType(tp.Parent, TabControl)
                    tc.SelectedIndex = 1
                    tc.SelectedTab = tp
                    Application.DoEvents()
                    err.Selected = True
                    ' A double click on the selected error moves the caret to that error's line.
                    Raise(lv, "OnDoubleClick", EventArgs.Empty)
                    log.Add("goes " & (SelectedLine(ed) = nLine))

                    ed.Document.Text = ed.Document.Text.Replace("Undefined", "1")
                    miCompile.PerformClick()
                    ' Once the name is replaced with 1 the script compiles, and the list is left
                    ' with no rows.
                    log.Add("clean " & lv.Items.Count)

                    ' With the class renamed no stub can be placed, and the text is left as it is.
                    ed.Document.Text = ed.Document.Text.Replace("FormBehavior_", "MyForm_")
                    Dim strRenamed = ed.Document.Text
                    tree.SelectedNode = Nodes(tree.Nodes).First(Function(n) n.Text = "BeforeSave")
                    ' The double click may either leave the text as it was or throw. A throw comes
                    ' wrapped in a TargetInvocationException, and its inner message is logged;
                    ' only the unchanged text gives the expected "renamed True".
                    Try
                        Raise(tree, "OnDoubleClick", EventArgs.Empty)
                        log.Add("renamed " & (ed.Document.Text = strRenamed))
                    Catch ex As TargetInvocationException
                        log.Add("renamed " & ex.InnerException.Message)
                    End Try
                    ' The class name is restored before closing, so the kept script still has the
                    ' name the later checks rely on.
                    ed.Document.Text = ed.Document.Text.Replace("MyForm_", "FormBehavior_")
                    dlg.Close()
                End Sub)
            ClickMenu(mf, "Form", "Edit Script")
            ' Reopened, the editor marks the handled event.
            OnDialog(Of ScriptEditorActipro)(Sub(dlg)
                                                 Dim all = Nodes(dlg.TreeView1.Nodes).ToList()
                                                 ' AfterOpen is bold because it now has a handler.
                                                 ' BeforeSave is not, since no stub was placed for
                                                 ' it.
                                                 log.Add("reopened " & all.First(Function(n) n.Text = "AfterOpen").NodeFont.Bold & " " & all.First(Function(n) n.Text = "BeforeSave").NodeFont.Bold)
                                                 dlg.Close()
                                             End Sub)
            ClickMenu(mf, "Form", "Edit Script")
            Assert.Equal({"marked False", "marked True", "stubs 1", "at body True", "error True True", "goes True", "clean 0", "renamed True", "reopened True False"}, log)
            ' The edit made in the editor is kept in the form's script after the dialog closes.
            Assert.Contains("Public Sub Form_AfterOpen(ByVal e As AfterOpenEventArgs)" & vbCrLf & "        Dim n As Integer = 1", fv.Form.Script.Source)
            Assert.True(fv.Dirty)
        End Using
    End Sub

    <Fact>
    Public Sub WindowsMobileScriptEditorOpensAndCompilesItsScript()
        Using mf As MainForm = StartDesigner()
            Dim fv = NewForm(mf, "Device")
            Dim log As New List(Of String)
            OnDialog(Of ScriptEditorActipro)(
                Sub(dlg)
                    ' A fresh form's Windows Mobile script is compiled. The joined messages are
                    ' empty when the list has no rows, giving "errors ".
                    dlg.miCompile.PerformClick()
                    Dim lv = Field(Of ListView)(dlg, "errorsListView")
                    log.Add("errors " & String.Join("|", lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(2).Text)))
                    dlg.Close()
                End Sub)
            ClickMenu(mf, "Form", "Edit Windows Mobile Script")
            Assert.Equal({"errors "}, log)
            Assert.Contains("FormBehavior_", fv.Form.ScriptWM.Source)
        End Using
    End Sub
End Class
