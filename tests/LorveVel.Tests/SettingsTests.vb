Imports System.IO
Imports System.Reflection
Imports LorveVel
Imports TalroVel.MiForms.Designer.Resources

''' <summary>
''' Tests in one xUnit collection never run in parallel, so tests sharing the designer and its
''' registry key cannot interfere with each other.
''' </summary>
<Collection("Designer")>
Public Class SettingsTests
    ' A mouse drag on the view's canvas, in pixels, as the user makes it.
    Private Shared Sub Drag(ByVal fv As FormView, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ' The mouse handlers are protected, so they are invoked through reflection on Control.
        ' Giving the same point twice makes a click at that spot. DoEvents then runs the messages
        ' the handlers queued.
        Dim pd As Control = fv.PDCtl
        For Each step1 In {Tuple.Create("OnMouseDown", x1, y1), Tuple.Create("OnMouseMove", x2, y2), Tuple.Create("OnMouseUp", x2, y2)}
            GetType(Control).GetMethod(step1.Item1, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pd, {New MouseEventArgs(MouseButtons.Left, 1, step1.Item2, step1.Item3, 0)})
        Next
        Application.DoEvents()
    End Sub

    ' The designer's key, restored after a test that changes its values.
    Private Shared Function DesignerKey() As Microsoft.Win32.RegistryKey
        ' CreateSubKey opens the key with write access, creating it when missing, so reads work on
        ' a clean profile.
        Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\TalroVel\Mi-Forms\Designer")
    End Function

    ' The fields of every page.
    Private Shared Function Fields(ByVal fv As FormView) As List(Of MFFormControl)
        ' Flattens the control lists of all pages, so Single() over it finds a field whatever page
        ' it is on.
        Return fv.Form.Pages.Cast(Of MFFormPage)().SelectMany(Function(p) p.ControlList.Cast(Of MFFormControl)()).ToList()
    End Function

    Private Shared Function ShapeCount(ByVal fv As FormView) As Integer
        ' Used with Shapes.Item to reach the shape just added, so Item takes 1 for the first
        ' shape.
        Return fv.PDCtl.ActivePage.Shapes.Count
    End Function

    ''' <summary>
    ''' The saved styles live in the DrawingStyles5 value and in Globals.dstyles. Both are swapped
    ''' out here and restored in Finally, so no style from another run is counted.
    ''' </summary>
    <Fact>
    Public Sub DrawingPreferencesKeepNamedStylesAndNewAndReappliedShapesUseThem()
        Dim saved = SaveSettings("DrawingStyles5")
        Dim oldStyles As ArrayList = Globals.dstyles
        Globals.dstyles = New ArrayList()
        Try
            Using mf As MainForm = StartDesigner()
                Dim fv As FormView = NewForm(mf)
                Dim strSaved As String = "", strLoaded As String = "", strAfterDelete As String = ""
                ' Save asks for a style name through the prompt registered just before. Load
                ' brings back the 2.5 width over the 1 typed in, shown with two decimals. Delete
                ' removes the style from both the registry and the list.
                OnDialog(Of DrawingPrefsFrm)(Sub(dlg)
                                                 dlg.TBLineWidth.Text = "2.5"
                                                 dlg.CBFontSize.SelectedItem = "20"
                                                 dlg.CBCTGeometry.SelectedItem = "Large"
                                                 dlg.CBCTStyle.SelectedIndex = 1
                                                 OnDialog(Of GenericTBPrompt)(Sub(p)
                                                                                  p.TBPrompt.Text = "Größe"
                                                                                  p.BtnOK.PerformClick()
                                                                              End Sub)
                                                 dlg.BtnSave.PerformClick()
                                                 strSaved = CStr(DesignerKey().GetValue("DrawingStyles5"))
                                                 dlg.TBLineWidth.Text = "1"
                                                 dlg.BtnLoad.PerformClick()
                                                 strLoaded = dlg.TBLineWidth.Text
                                                 dlg.BtnDelete.PerformClick()
                                                 strAfterDelete = CStr(DesignerKey().GetValue("DrawingStyles5"))
                                                 dlg.BtnOK.PerformClick()
                                             End Sub)
                ClickMenu(mf, "Tools", "Drawing Preferences")
                Assert.Contains("<StyleName>Größe</StyleName>", strSaved)
                Assert.Equal("2.50", strLoaded)
                Assert.Equal(2.5F, fv.Form.DPrefs.LineWidth)
                Assert.DoesNotContain("Größe", strAfterDelete)
                Assert.Equal(0, Globals.dstyles.Count)

                ' A new rectangle and a new text field take the preferences.
                mf.SetMode(FormView.FPMode.AddRectangle)
                ' The rectangle's line width comes out 20 times the preference: 2.5 gives 50, and
                ' later 1 gives 20.
                Drag(fv, 300, 100, 400, 160)
                Dim rect = fv.PDCtl.ActivePage.Shapes.Item(ShapeCount(fv))
                Assert.Equal(50, CInt(rect.Line.Width))
                Dim strSize As String = "", nStyle As Integer = -1
                ' The field dialog opens when the field is placed and shows the size and style the
                ' preferences chose: style index 1, and width 432 for the Large geometry.
                OnDialog(Of MFCTextGroupProp)(Sub(dlg)
                                                  strSize = dlg.TBSizeX.Text
                                                  nStyle = dlg.CBStyle.SelectedIndex
                                                  dlg.TBCustomTemplate.Text = "6N"
                                                  dlg.BtnOK.PerformClick()
                                              End Sub)
                mf.SetMode(FormView.FPMode.AddCTextGroup)
                Drag(fv, 100, 300, 100, 300)
                Dim ctg As MFCTextGroup = Fields(fv).OfType(Of MFCTextGroup)().Single()
                Assert.Equal(1, nStyle)
                Assert.Equal(432.0F, ctg.SizeX)

                ' Reapplied with other preferences to the page, then to the form.
                fv.Form.DPrefs.CTGeometry = "Small"
                ' Reapplying to the page changes the existing shapes: the Small geometry gives the
                ' field width 288, and line width 1 gives the rectangle 20.
                fv.Form.DPrefs.LineWidth = 1
                ClickMenu(mf, "Form", "Reapply Drawing Preferences to Page")
                Assert.Equal(288.0F, ctg.SizeX)
                Assert.Equal(20, CInt(rect.Line.Width))
                fv.Form.DPrefs.CTGeometry = "Medium"
                ' A second page is added before the form-wide reapply, which still reaches the
                ' field: Medium gives 360.
                ClickMenu(mf, "Page", "Insert Page After")
                ClickMenu(mf, "Form", "Reapply Drawing Preferences to Form")
                Assert.Equal(360.0F, ctg.SizeX)
            End Using
        Finally
            ' Restored even on failure, since the tests share the process and its globals.
            Globals.dstyles = oldStyles
            RestoreSettings(saved)
        End Try
    End Sub
    ' Raises a protected mouse handler of a control, as a click there does.
    Private Shared Sub Mouse(ByVal ctl As Control, ByVal strHandler As String, ByVal btn As MouseButtons, ByVal pt As Point)
        GetType(Control).GetMethod(strHandler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {New MouseEventArgs(btn, 1, pt.X, pt.Y, 0)})
    End Sub

    <Fact>
    Public Sub RichTextEditorColoursTextAndReplacesAMisspeltWordWithASuggestion()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            Dim suggestions As New List(Of String), strEdited As String = "", strAtEnd As String = ""
            OnDialog(Of FrmRichText)(Sub(dlg)
                                         Dim rt = dlg.SpellCheckRichText1
                                         ' Right-clicks the word at nChar and picks "spelling".
                                         Dim pick = Function(nChar As Integer) As String
                                                        ' The point 2 pixels right of and below the
                                                        ' character lies inside that glyph, so the
                                                        ' right-click lands on the word itself.
                                                        Mouse(rt, "OnMouseUp", MouseButtons.Right, rt.GetPositionFromCharIndex(nChar) + New Size(2, 2))
                                                        Dim items = dlg.CMBISpellSuggestions.Items.OfType(Of TD.SandBar.MenuButtonItem)().ToList()
                                                        suggestions.AddRange(items.Select(Function(x) x.Text))
                                                        ' The suggestion is found by its text, and a private
                                                        ' field named Item is read to get the menu item's
                                                        ' ToolStripItem, whose PerformClick runs the
                                                        ' replacement.
                                                        Dim mi = CType(GetType(TD.SandBar.ToolbarItemBase).GetField("Item", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(items.First(Function(x) x.Text = "spelling")), ToolStripItem)
                                                        mi.PerformClick()
                                                        Return rt.Text
                                                    End Function
                                         ' The last word is replaced without the space after it.
                                         rt.Text = "A test speling "
                                         ' Index 9 falls inside "speling" (characters 7 to 13), so
                                         ' that word is replaced and the trailing space stays.
                                         strAtEnd = pick(9)
                                         rt.Text = "A speling test"
                                         ' Every character is selected before red is chosen
                                         ' through the picker's private Choose method, so the
                                         ' colour is in the text before the word is replaced. The
                                         ' RTF check then finds red 255, green 0, blue 0 in the
                                         ' colour table.
                                         rt.SelectAll()
                                         Dim picker As Control = CType(dlg.CPIColor, TD.SandBar.ControlContainerItem).ContainedControl
                                         picker.GetType().GetMethod("Choose", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(picker, {Color.Red})
                                         ' Index 4 is inside "speling", which starts at 2 in this
                                         ' text.
                                         strEdited = pick(4)
                                         dlg.BtnOK.PerformClick()
                                     End Sub)
            mf.SetMode(FormView.FPMode.AddRichText)
            ' Drawing the rich text shape opens the editor dialog registered above, so every step
            ' inside it runs during this drag.
            Drag(fv, 300, 200, 450, 260)
            Assert.Contains("spelling", suggestions)
            Assert.Equal("A spelling test", strEdited)
            Assert.Equal("A test spelling ", strAtEnd)
            Dim strRtf As String = fv.PDCtl.ActivePage.Shapes.Item(ShapeCount(fv)).Text.RTFText
            Assert.Contains("spelling", strRtf)
            Assert.Contains("\red255\green0\blue0", strRtf)

            ' Form > Spell Check goes through every page and asks about each misspelt word of its
            ' texts: here one is changed to typed text and one ignored.
            OnDialog(Of FrmPlainText)(Sub(d)
                                          ' Two misspelt words in one plain text give the spell
                                          ' check two questions.
                                          d.EditString = "Known allergys, tempreture"
                                          d.BtnOK.PerformClick()
                                      End Sub)
            ClickMenu(mf, "Insert", "Plain Text")
            Click(fv.PDCtl, 1440, 1440)
            Dim shp As POLARDRAW20Lib.Shape = fv.PDCtl.ActivePage.Shapes.Item(ShapeCount(fv))
            ' The new first page puts the text on page 2, so the check must go beyond the first
            ' page to find it.
            ClickMenu(mf, "Page", "Insert Page First")
            Dim asked As New List(Of String)
            Dim answer As Action(Of Polar.MiForms.Tools.SpellChecker.SpellCheckForm) = Nothing
            ' The dialog handler is used once per showing, so before clicking Change it registers
            ' itself again to answer the next word. After Ignore nothing is registered, because no
            ' further question is expected.
            answer = Sub(dlg)
                         asked.Add(dlg.Controls.OfType(Of Label)().First().Text)
                         Dim bChange As Boolean = asked.Last().EndsWith("allergys")
                         If bChange Then dlg.Controls.OfType(Of TextBox)().First().Text = "allergies" : OnDialog(answer)
                         dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = If(bChange, "Change", "Ignore")).PerformClick()
                     End Sub
            OnDialog(answer)
            ' Cleared so the assert below shows that the change made by the spell check marks the
            ' form dirty.
            fv.Dirty = False
            ClickMenu(mf, "Form", "Spell Check")
            Assert.Equal(1, fv.Form.PageNum)
            Assert.Equal({"Not in dictionary: allergys", "Not in dictionary: tempreture"}, asked.ToArray())
            Assert.Equal("Known allergies, tempreture", shp.Text.Plain)
            Assert.True(fv.Dirty)
        End Using
    End Sub
    ''' <summary>
    ''' Seeds the registry, checks that OptionsDlg loads those values, changes settings on several
    ''' tabs, then checks what it wrote and that the spelling and script editor options take effect.
    ''' </summary>
    <Fact>
    Public Sub OptionsLoadAndSaveTheirSettingsAndTheSpellingAndScriptEditorOptionsTakeEffect()
        ' The values OptionsDlg writes, by tab.
        Dim saved = SaveSettings({"BackgroundResolutions", "Debug", "EmptyPDFs", "HTMLFormAction", "EPSPrinter", "AutoSave/AutoSave", "AutoSave/AutoSave_Interval"}.Concat(
            {"Internal", "LineNumbers", "IndentationGuides", "LineEnds", "Spaces", "Tabs", "LineMod", "BracketHighlighting"}.Select(Function(n) "ScriptEditor/" & n)).Concat(
            {"Spell_IgnoreUppercase", "Spell_IgnoreInternet", "Spell_IgnoreNumbers", "AutoCorrect", "AutoCorrect_2Caps", "AutoCorrect_CapFirstLetter", "AutoCorrect_CapsLock", "AutoCorrect_AutoExceptions"}.Select(Function(n) "SpellChecking/" & n)).ToArray())
        Try
            ' Seeds 72 and 300 as resolutions, numbers ignored in spelling, and Internal 0, so the
            ' dialog opens with the other editor chosen and line numbers disabled.
            DesignerKey().SetValue("BackgroundResolutions", "72,300")
            DesignerKey().SetValue("HTMLFormAction", "http://127.0.0.1/post")
            DesignerKey().CreateSubKey("SpellChecking").SetValue("Spell_IgnoreNumbers", True)
            DesignerKey().CreateSubKey("ScriptEditor").SetValue("Internal", 0)
            Using mf As MainForm = StartDesigner()
                Dim loaded As New List(Of Boolean), refusals As New List(Of String), strPrinter As String = Nothing
                ' While numbers are ignored, a word with a digit gets no suggestions, so this
                ' count is 0.
                Dim nBefore As Integer = g_spell.GetSuggestions("w0rd").Count
                OnDialog(Of OptionsDlg)(Sub(dlg)
                                            loaded.AddRange({dlg.CBBGRes72.Checked, dlg.CBBGRes125.Checked, dlg.CBBGRes300.Checked, dlg.TBHTMLFormAction.Text = "http://127.0.0.1/post", dlg.rbVSNet.Checked, dlg.CBLineNumbers.Enabled})
                                            ' No resolution: refused, and the dialog stays.
                                            dlg.CBBGRes72.Checked = False
                                            ' With no resolution ticked, OK shows a refusal and
                                            ' the dialog stays visible, which is the seventh value
                                            ' in loaded.
                                            dlg.CBBGRes300.Checked = False
                                            OnMessageBox(DialogResult.OK, refusals)
                                            dlg.BtnOK.PerformClick()
                                            loaded.Add(dlg.Visible)
                                            dlg.CBBGRes150.Checked = True
                                            dlg.CBBGRes600.Checked = True
                                            dlg.CBDebug.Checked = True
                                            dlg.rbInternal.Checked = True
                                            dlg.CBLineNumbers.Checked = False
                                            dlg.CBIndentationGuides.Checked = True
                                            dlg.CBWSLineEnds.Checked = True
                                            dlg.CBWSSpaces.Checked = True
                                            dlg.CBWSTabs.Checked = True
                                            dlg.CBLineMod.Checked = False
                                            dlg.CBBracketHighlighting.Checked = False
                                            dlg.CBIgnoreNumbers.Checked = False
                                            dlg.tbAutoSaveInterval.Text = "7"
                                            OnDialog(Of EPSSelectorFrm)(Sub(eps)
                                                                            ' Works whether or not a printer is listed. With
                                                                            ' none, OK is refused with a message, recorded as
                                                                            ' the second refusal, and Cancel closes the dialog.
                                                                            If eps.ListBox1.Items.Count > 0 Then eps.ListBox1.SelectedIndex = 0 : strPrinter = CStr(eps.ListBox1.Items(0))
                                                                            If strPrinter Is Nothing Then OnMessageBox(DialogResult.OK, refusals) : eps.BtnOK.PerformClick() : eps.BtnCancel.PerformClick() Else eps.BtnOK.PerformClick()
                                                                        End Sub)
                                            dlg.TabControl1.SelectedTab = dlg.TabPage5
                                            dlg.btnChangePODPrinter.PerformClick()
                                            ' The label must show the chosen printer, or stay
                                            ' empty when there was none.
                                            loaded.Add(dlg.lblPODPrinter.Text = If(strPrinter, ""))
                                            dlg.BtnOK.PerformClick()
                                        End Sub)
                ClickMenu(mf, "Tools", "Options")
                Assert.Equal({True, False, True, True, True, False, True, True}, loaded.ToArray())
                Assert.Equal(Messages.Get("Err_NoBGRes"), refusals(0))
                ' The ticked resolutions are written comma-joined in ascending order, so 150 and
                ' 600 give "150,600".
                Assert.Equal("150,600", DesignerKey().GetValue("BackgroundResolutions"))
                Assert.Equal("1", DesignerKey().GetValue("Debug"))
                Assert.Equal(1, CInt(DesignerKey().OpenSubKey("ScriptEditor").GetValue("Internal")))
                Assert.False(CBool(DesignerKey().OpenSubKey("SpellChecking").GetValue("Spell_IgnoreNumbers")))
                Assert.Equal("7", DesignerKey().OpenSubKey("AutoSave").GetValue("AutoSave_Interval"))
                If strPrinter Is Nothing Then
                    Assert.Equal(Messages.Get("Err_NoPrinterSelected"), refusals(1))
                Else
                    Assert.Equal(strPrinter, DesignerKey().GetValue("EPSPrinter"))
                End If
                ' Words with digits are checked once the option is off.
                Assert.Equal(0, nBefore)
                ' After the option is switched off, the same word with a digit yields "word" as a
                ' suggestion.
                Assert.Contains("word", g_spell.GetSuggestions("w0rd").Cast(Of String)())

                ' The internal script editor opens with the display options just saved.
                NewForm(mf)
                ' Creates a new form so Edit Script has a form to work on. The editor is a private
                ' property, read through reflection.
                Dim shown As Boolean() = Nothing
                OnDialog(Of ScriptEditorActipro)(Sub(dlg)
                                                     Dim ed = CType(dlg.GetType().GetProperty("editor", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg), ActiproSoftware.SyntaxEditor.SyntaxEditor)
                                                     shown = {ed.LineNumberMarginVisible, ed.IndentationGuidesVisible, ed.WhitespaceLineEndsVisible, ed.WhitespaceSpacesVisible, ed.WhitespaceTabsVisible, ed.Document.LineModificationMarkingEnabled, ed.BracketHighlightingVisible}
                                                     dlg.Close()
                                                 End Sub)
                ClickMenu(mf, "Form", "Edit Script")
                ' Matches the checkboxes set above, in order: line numbers off, indentation guides
                ' and the three whitespace marks on, line modification marks and bracket
                ' highlighting off.
                Assert.Equal({False, True, True, True, True, False, False}, shown)
            End Using
        Finally
            RestoreSettings(saved)
            ' Rebuilds the spell checker from the restored settings, so the changed option does
            ' not carry into later tests.
            g_spell.InitializeSpellCheck()
        End Try
    End Sub
    ' Picks an item of a context menu the next command shows (Mono tracks it in a modal loop).
    Private Shared Sub OnMenu(ByVal menu As ContextMenu, ByVal strText As String)
        ' Polls until the menu's private tracker reports active, meaning the menu is shown and its
        ' loop is running. It then stops the timer, ends the tracking and clicks the item by text.
        ' It must be registered before the button that shows the menu.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 Dim tracker As Object = GetType(Menu).GetField("tracker", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(menu)
                                 If tracker Is Nothing OrElse Not CBool(tracker.GetType().GetField("active", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(tracker)) Then Return
                                 tmr.Stop()
                                 tmr.Dispose()
                                 tracker.GetType().GetMethod("Deactivate", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(tracker, Nothing)
                                 menu.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = strText).PerformClick()
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>
    ''' Deleting the three preset files makes the designer create them again from its defaults.
    ''' Finally writes back the earlier contents, or deletes a file that did not exist before.
    ''' </summary>
    <Fact>
    Public Sub PresetsAreCreatedFromTheDefaultsThenPickedAddedAndManaged()
        Dim strDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "TalroVel", "LorveVel")
        Dim files As String() = {"ctexttypes.txt", "ctexttemplates.txt", "checkboxtypes.txt"}
        Dim saved As String() = files.Select(Function(f) If(File.Exists(Path.Combine(strDir, f)), File.ReadAllText(Path.Combine(strDir, f)), Nothing)).ToArray()
        Try
            For Each f As String In files
                File.Delete(Path.Combine(strDir, f))
            Next
            Using mf As MainForm = StartDesigner()
                Dim fv As FormView = NewForm(mf)
                Dim strDateFormat As String = ""
                OnDialog(Of MFCTextGroupProp)(Sub(dlg)
                                                  ' Each OnMenu is registered before the button that
                                                  ' opens that menu, because the menu runs its own
                                                  ' loop inside the click.
                                                  OnMenu(dlg.TypeContextMenu, "Wide")
                                                  dlg.TypeButton.PerformClick()
                                                  OnDialog(Of CTextTypeDialog)(Sub(t)
                                                                                   t.TBTypeName.Text = "Own"
                                                                                   t.BtnOK.PerformClick()
                                                                               End Sub)
                                                  ' Adds the current geometry as a new type, named
                                                  ' "Own" in the prompt above.
                                                  dlg.AddCustomTypeButton.PerformClick()
                                                  OnMenu(dlg.TemplateContextMenu, "Date (MM/dd/yyyy)")
                                                  dlg.BtnTemplate.PerformClick()
                                                  ' The date template from the menu is overwritten
                                                  ' with a custom template and date format, which are
                                                  ' then added as a template named "ISO date".
                                                  dlg.TBCustomTemplate.Text = "NNNN-[01]N-[0-3]N"
                                                  dlg.MEDateFormat.Text = "yyyy-MM-dd"
                                                  OnDialog(Of CTextAddTemplateDialog)(Sub(t)
                                                                                          t.TBName.Text = "ISO date"
                                                                                          t.BtnOK.PerformClick()
                                                                                      End Sub)
                                                  dlg.BtnAddTemplate.PerformClick()
                                                  ' Managed: the new template moves up one place, the new geometry goes.
                                                  OnDialog(Of CTextManageTemplatesDialog)(Sub(m)
                                                                                              ' The last entry is the template just added. Moving
                                                                                              ' it up one place makes it the second-to-last line
                                                                                              ' of ctexttemplates.txt.
                                                                                              m.LBTemplates.SelectedIndex = m.LBTemplates.Items.Count - 1
                                                                                              m.BtnUp.PerformClick()
                                                                                              m.BtnOK.PerformClick()
                                                                                          End Sub)
                                                  OnMenu(dlg.TemplateContextMenu, "Manage Templates...")
                                                  dlg.BtnTemplate.PerformClick()
                                                  OnDialog(Of CTextManageTypesDialog)(Sub(m)
                                                                                          ' Deletes the "Own" type, so no line of
                                                                                          ' ctexttypes.txt starts with it afterwards.
                                                                                          m.LBTypes.SelectedItem = "Own"
                                                                                          m.DeleteButton.PerformClick()
                                                                                          m.BtnOK.PerformClick()
                                                                                      End Sub)
                                                  OnMenu(dlg.TypeContextMenu, "Manage Geometries...")
                                                  dlg.TypeButton.PerformClick()
                                                  ' The template box is emptied, so the template and
                                                  ' the date format checked next can only come from
                                                  ' picking "ISO date" again.
                                                  dlg.TBCustomTemplate.Text = ""
                                                  OnMenu(dlg.TemplateContextMenu, "ISO date")
                                                  dlg.BtnTemplate.PerformClick()
                                                  strDateFormat = dlg.MEDateFormat.Text
                                                  dlg.BtnOK.PerformClick()
                                              End Sub)
                mf.SetMode(FormView.FPMode.AddCTextGroup)
                Drag(fv, 100, 300, 100, 300)
                Dim ctg As MFCTextGroup = Fields(fv).OfType(Of MFCTextGroup)().Single()
                Assert.Equal("NNNN-[01]N-[0-3]N", ctg.Template)
                Assert.Equal("yyyy-MM-dd", strDateFormat)
                Assert.Equal(576.0F, ctg.SizeX)
                Dim lines As String() = File.ReadAllLines(Path.Combine(strDir, "ctexttemplates.txt"))
                ' A template line holds the name, the pattern, the date format and three more
                ' fields, all separated by tabs.
                Assert.Equal("ISO date" & vbTab & "NNNN-[01]N-[0-3]N" & vbTab & "yyyy-MM-dd" & vbTab & "0" & vbTab & "0" & vbTab & "1", lines(lines.Length - 2))
                Assert.DoesNotContain(File.ReadAllLines(Path.Combine(strDir, "ctexttypes.txt")), Function(l) l.StartsWith("Own"))

                ' Checkbox geometries: picked, added, and one of the defaults deleted.
                OnDialog(Of MFCheckboxGroupProp)(Sub(dlg)
                                                     ' Picks Large, adds it as "Own box", deletes the
                                                     ' default "Small", and adds one value and caption
                                                     ' row to the group's box table.
                                                     OnMenu(dlg.TypeContextMenu, "Large")
                                                     dlg.TypeButton.PerformClick()
                                                     OnDialog(Of CheckboxAddTypeDialog)(Sub(t)
                                                                                            t.TBTypeName.Text = "Own box"
                                                                                            t.BtnOK.PerformClick()
                                                                                        End Sub)
                                                     dlg.AddCustomTypeButton.PerformClick()
                                                     OnDialog(Of CheckboxManageTypesDialog)(Sub(m)
                                                                                                m.LBTypes.SelectedItem = "Small"
                                                                                                m.DeleteButton.PerformClick()
                                                                                                m.BtnOK.PerformClick()
                                                                                            End Sub)
                                                     OnMenu(dlg.TypeContextMenu, "Manage Types")
                                                     dlg.TypeButton.PerformClick()
                                                     Dim row As DataRow = dlg.m_dtCheckboxes.NewRow()
                                                     row("Value") = "1"
                                                     row("Caption") = "Yes"
                                                     dlg.m_dtCheckboxes.Rows.Add(row)
                                                     dlg.BtnOK.PerformClick()
                                                 End Sub)
                mf.SetMode(FormView.FPMode.AddCheckboxGroup)
                Drag(fv, 300, 300, 300, 300)
                Assert.Equal(360.0F, Fields(fv).OfType(Of MFCheckboxGroup)().Single().SizeX)
                ' The list that is left keeps its order, with the added geometry last.
                Assert.Equal({"Medium", "Large", "Own box"}, MFCheckboxGroupProp.GetCheckboxGroupGeometryNames().Cast(Of String)().ToArray())
            End Using
        Finally
            For i As Integer = 0 To files.Length - 1
                ' Nothing marks a file that did not exist before the test, so it is deleted rather
                ' than written back.
                If saved(i) Is Nothing Then File.Delete(Path.Combine(strDir, files(i))) Else File.WriteAllText(Path.Combine(strDir, files(i)), saved(i))
            Next
        End Try
    End Sub
    ' A text field placed with a click, named and captioned in its dialog.
    Private Shared Function AddTextField(ByVal mf As MainForm, ByVal fv As FormView, ByVal x As Integer, ByVal y As Integer, ByVal strName As String, ByVal strCaption As String) As MFCTextGroup
        ' A fixed template, no caption label and the Small geometry give every field the same
        ' shape. Single throws if two fields share the name.
        OnDialog(Of MFCTextGroupProp)(Sub(dlg)
                                          dlg.MEFieldName.Text = strName
                                          dlg.TBCaption.Text = strCaption
                                          dlg.TBCustomTemplate.Text = "6N"
                                          dlg.CBCreateCapLabel.Checked = False
                                          OnMenu(dlg.TypeContextMenu, "Small")
                                          dlg.TypeButton.PerformClick()
                                          dlg.BtnOK.PerformClick()
                                      End Sub)
        mf.SetMode(FormView.FPMode.AddCTextGroup)
        Drag(fv, x, y, x, y)
        Return Fields(fv).OfType(Of MFCTextGroup)().Single(Function(c) c.Name = strName)
    End Function

    <Fact>
    Public Sub FormCommandsSetCaptionsSectionsColumnsAndRowsAndConvertRichText()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            ' One field has an empty caption and the other a typed one, so the caption command can
            ' be seen to change only the empty one.
            Dim a As MFCTextGroup = AddTextField(mf, fv, 230, 160, "visit_dateOfBirth", "")
            Dim b As MFCTextGroup = AddTextField(mf, fv, 520, 400, "weight", "Weight (kg)")
            b.WebGroup = "Vitals"

            ClickMenu(mf, "Edit", "Set Captions from Names")
            ' Underscores become spaces and a space goes before each capital letter, while the
            ' caption already typed is kept.
            Assert.Equal("visit date Of Birth", a.Caption)
            Assert.Equal("Weight (kg)", b.Caption)

            ClickMenu(mf, "Form", "Auto Set Sections")
            ' A field with no section gets the name of its page, and a field that has a section
            ' keeps it.
            Assert.Equal(DirectCast(fv.Form.Pages(0), MFFormPage).Name, a.WebGroup)
            Assert.Equal("Vitals", b.WebGroup)

            ClickMenu(mf, "Form", "Auto Set Columns and Rows")
            ' The field higher on the page (y 160) gets row 1 and the lower one (y 400) row 2. The
            ' field further right gets the larger column.
            Assert.Equal({1, 2}, {a.Row, b.Row})
            Assert.True(b.Column > a.Column)

            ' Two lines of rich text, one with mixed fonts, become two plain texts in their place.
            OnDialog(Of FrmRichText)(Sub(dlg)
                                         ' Two paragraphs, the second with a bold run inside it.
                                         dlg.SpellCheckRichText1.Rtf = "{\rtf1 First line\par Second {\b bold}\par}"
                                         dlg.BtnOK.PerformClick()
                                     End Sub)
            mf.SetMode(FormView.FPMode.AddRichText)
            Drag(fv, 420, 600, 600, 660)
            Dim n As Integer = ShapeCount(fv)
            ClickMenu(mf, "Edit", "Convert Rich Text to Plain Text")
            ' Shapes are indexed from 1. Only text shapes are kept, in page order, so the bold run
            ' is merged into its line as "Second bold".
            Dim texts = Enumerable.Range(1, ShapeCount(fv)).Select(Function(i) fv.PDCtl.ActivePage.Shapes.Item(i)).Where(Function(shp) shp.Type = POLARDRAW20Lib.polShapeType.polShapeText).Select(Function(shp) shp.Text.Plain).ToArray()
            Assert.Equal({"First line", "Second bold"}, texts)
            ' One shape more than before: the rich text is replaced by its two lines.
            Assert.Equal(n + 1, ShapeCount(fv))
        End Using
    End Sub
    <Fact>
    Public Sub AboutShowsTheDetailsOfNoLicenceAndRefusesALicenceFile()
        Dim strFile As String = Path.Combine(Work, "licence.xml")
        ' The licence file is made up, so updating from it has to fail.
        File.WriteAllText(strFile, "<License><Licensee>Someone</Licensee><Seats>5</Seats><Expiration>2099-01-01</Expiration><Signature>abcdefgh</Signature></License>")
        ' What mMain holds after its check found no licence.
        Globals._License = New TalroVel.MiForms.License()
        ' Finally clears the licence global so later tests start without one.
        Try
            Using mf As MainForm = StartDesigner()
                Dim shown As New List(Of String), refusals As New List(Of String)
                OnDialog(Of AboutDlg)(Sub(dlg)
                                          ' Five labels are read before the update and the
                                          ' licensee once more after it. The failed update leaves
                                          ' that label empty too, the sixth expected value.
                                          shown.AddRange({dlg.lbLicense.Text, dlg.lbLicensee.Text, dlg.lbNumSeats.Text, dlg.lblPOD.Text, dlg.lblExpires.Text})
                                          OnFileDialog(strFile)
                                          OnMessageBox(DialogResult.OK, refusals)
                                          dlg.btnUpdateLicense.PerformClick()
                                          shown.Add(dlg.lbLicensee.Text)
                                          dlg.BtnOK.PerformClick()
                                      End Sub)
                Dim lic As TalroVel.MiForms.License = Globals._License
                ClickMenu(mf, "Help", "About")
                Assert.Equal({"", "", "0", Messages.Get("No"), Messages.Get("Never_Expires"), ""}, shown.ToArray())
                Assert.Equal({Messages.Get("License_Invalid_Message")}, refusals.ToArray())
                ' A refused file must not replace the licence object or be copied to the licence
                ' folder.
                Assert.Same(lic, Globals._License)
                Assert.False(File.Exists(Path.Combine(TalroVel.MiForms.License.DefaultLicensePath, "licence.xml")))
            End Using
        Finally
            Globals._License = Nothing
        End Try
    End Sub
    <Fact>
    Public Sub AnOldFormIsUpgradedOnOpenWithItsBusinessRulesAsScript()
        Dim strFile As String = Path.Combine(Work, "oldform.mfd")
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            ' One rule belongs to the field and one to the form, so the upgrade has to turn both
            ' kinds into script.
            Dim age As MFCTextGroup = AddTextField(mf, fv, 230, 160, "age", "Age")
            AddTextField(mf, fv, 230, 300, "adult", "Adult")
            age.BusinessRules.Add(New MFBusinessRule With {.Name = "Grown", .Type = MFBusinessRule.BusinessRuleType.Assignment, .Expression = "[age] >= 18", .ResultField = "adult"})
            fv.Form.BusinessRules.Add(New MFBusinessRule With {.Name = "Adult", .Type = MFBusinessRule.BusinessRuleType.Validation, .Expression = "[age] >= 18 && [age] != 99", .Description = "Adults only"})
            fv.Form.SystemVersion = MFForm.SystemVersions.Version4_x
            fv.SaveMFForm(strFile, False)
            ' Switched to a newer system, the form saves again without the script the 4.x save dropped.
            fv.Form.SystemVersion = MFForm.SystemVersions.Version10_0
            ' The form is saved again after the switch; only the 4.x file is opened below.
            Assert.True(fv.SaveMFForm(Path.Combine(Work, "oldform10.mfd"), False))

            Dim questions As New List(Of String)
            OnMessageBox(DialogResult.Yes, questions)
            ' Opening the 4.x file asks one question, answered Yes, and yields a new form upgraded
            ' to 10.0.
            mf.HandleCommand(New String() {strFile})
            Dim upgraded As MFForm = ActiveView(mf).Form
            Assert.NotSame(fv.Form, upgraded)
            Assert.Single(questions)
            Assert.Equal(MFForm.SystemVersions.Version10_0, upgraded.SystemVersion)
            ' Runs of whitespace are collapsed to single spaces, so the checks below do not depend
            ' on line breaks or indentation.
            Dim strScript As String = Text.RegularExpressions.Regex.Replace(upgraded.Script.Source, "\s+", " ")
            ' [age] becomes _age.Value, && becomes AndAlso and != becomes <>. The whole expression
            ' is wrapped in CBool, with the rule name first and the description last.
            Assert.Contains("Me.Validate(""Adult"", CBool(_age.Value >= 18 AndAlso _age.Value <> 99), ""Adults only""", strScript)
            ' An assignment rule becomes an AfterSetData handler of the source field, with a
            ' comment naming the rule, that stores CStr of the expression in the result field.
            Assert.Contains("Ctl_age_AfterSetData(ByVal e As AfterSetDataEventArgs) ' Business rule: Grown _adult.Value = CStr(_age.Value >= 18)", strScript)
        End Using
    End Sub
End Class

Friend Module SettingsHelpers
    ' The key of a setting named "Value" or "Subkey/Value" under the designer's key.
    Friend Function SettingKey(ByVal strName As String) As Microsoft.Win32.RegistryKey
        ' "FAS/Username" gives the subkey Software\TalroVel\Mi-Forms\Designer\FAS. For "Server"
        ' the directory part is empty, so the trailing slash is trimmed off. CreateSubKey makes
        ' any missing key.
        Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey(("Software/TalroVel/Mi-Forms/Designer/" & Path.GetDirectoryName(strName)).TrimEnd("/"c).Replace("/", "\"))
    End Function

    ' The settings' values (Nothing where absent), to put back after a test that changes them.
    Friend Function SaveSettings(ByVal ParamArray names() As String) As Dictionary(Of String, Object)
        ' GetValue returns Nothing for an absent value, and ToDictionary throws if a name is given
        ' twice.
        Return names.ToDictionary(Function(n) n, Function(n) SettingKey(n).GetValue(Path.GetFileName(n)))
    End Function

    Friend Sub RestoreSettings(ByVal saved As Dictionary(Of String, Object))
        For Each kv In saved
            ' An absent value is deleted without error if it is still missing. Otherwise the saved
            ' object is written back, its registry kind following its .NET type.
            If kv.Value Is Nothing Then SettingKey(kv.Key).DeleteValue(Path.GetFileName(kv.Key), False) Else SettingKey(kv.Key).SetValue(Path.GetFileName(kv.Key), kv.Value)
        Next
    End Sub
End Module
