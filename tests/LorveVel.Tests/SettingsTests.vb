Imports System.IO
Imports System.Reflection
Imports LorveVel

<Collection("Designer")>
Public Class SettingsTests
    ' A new form through File > New and its Form Properties dialog.
    Private Shared Function NewForm(ByVal mf As MainForm) As FormView
        OnDialog(Of MFFormProp)(Sub(dlg)
                                    dlg.TBName.Text = "Settings"
                                    dlg.BtnOK.PerformClick()
                                End Sub)
        ClickMenu(mf, "File", "New")
        Return ActiveView(mf)
    End Function

    ' ClickMenu, for a menu bar that also holds the maximized view's window items (no text).
    Private Shared Sub Menu(ByVal mf As MainForm, ByVal ParamArray path() As String)
        Dim items As ToolStripItemCollection = CType(mf.MenuBar1, MenuStrip).Items
        Dim it As ToolStripMenuItem = Nothing
        For Each strText As String In path
            it = items.OfType(Of ToolStripMenuItem)().First(Function(x) If(x.Text, "").Replace("&", "").TrimEnd("."c) = strText)
            it.ShowDropDown()
            items = it.DropDownItems
        Next
        it.HideDropDown()
        it.PerformClick()
        Application.DoEvents()
    End Sub

    ' A mouse drag on the view's canvas, in pixels, as the user makes it.
    Private Shared Sub Drag(ByVal fv As FormView, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim pd As Control = fv.PDCtl
        For Each step1 In {Tuple.Create("OnMouseDown", x1, y1), Tuple.Create("OnMouseMove", x2, y2), Tuple.Create("OnMouseUp", x2, y2)}
            GetType(Control).GetMethod(step1.Item1, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pd, {New MouseEventArgs(MouseButtons.Left, 1, step1.Item2, step1.Item3, 0)})
        Next
        Application.DoEvents()
    End Sub

    ' The designer's key, restored after a test that changes its values.
    Private Shared Function DesignerKey() As Microsoft.Win32.RegistryKey
        Return Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\TalroVel\Mi-Forms\Designer")
    End Function

    ' The fields of every page.
    Private Shared Function Fields(ByVal fv As FormView) As List(Of MFFormControl)
        Return fv.Form.Pages.Cast(Of MFFormPage)().SelectMany(Function(p) p.ControlList.Cast(Of MFFormControl)()).ToList()
    End Function

    Private Shared Function ShapeCount(ByVal fv As FormView) As Integer
        Return fv.PDCtl.ActivePage.Shapes.Count
    End Function

    <Fact>
    Public Sub DrawingPreferencesKeepNamedStylesAndNewAndReappliedShapesUseThem()
        Dim strOld As Object = DesignerKey().GetValue("DrawingStyles5")
        Dim oldStyles As ArrayList = Globals.dstyles
        Globals.dstyles = New ArrayList()
        Try
            Using mf As MainForm = StartDesigner()
                Dim fv As FormView = NewForm(mf)
                Dim strSaved As String = "", strLoaded As String = "", strAfterDelete As String = ""
                OnDialog(Of DrawingPrefsFrm)(Sub(dlg)
                                                 dlg.TBLineWidth.Text = "2.5"
                                                 dlg.CBFontSize.SelectedItem = "20"
                                                 dlg.CBCTGeometry.SelectedItem = "Large"
                                                 dlg.CBCTStyle.SelectedIndex = 1
                                                 OnDialog(Of GenericTBPrompt)(Sub(p)
                                                                                  p.TBPrompt.Text = "Wide lines"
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
                Menu(mf, "Tools", "Drawing Preferences")
                Assert.Contains("<StyleName>Wide lines</StyleName>", strSaved)
                Assert.Equal("2.50", strLoaded)
                Assert.Equal(2.5F, fv.Form.DPrefs.LineWidth)
                Assert.DoesNotContain("Wide lines", strAfterDelete)
                Assert.Equal(0, Globals.dstyles.Count)

                ' A new rectangle and a new text field take the preferences.
                mf.SetMode(FormView.FPMode.AddRectangle)
                Drag(fv, 300, 100, 400, 160)
                Dim rect = fv.PDCtl.ActivePage.Shapes.Item(ShapeCount(fv))
                Assert.Equal(50, CInt(rect.Line.Width))
                Dim strSize As String = "", nStyle As Integer = -1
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
                fv.Form.DPrefs.LineWidth = 1
                Menu(mf, "Form", "Reapply Drawing Preferences to Page")
                Assert.Equal(288.0F, ctg.SizeX)
                Assert.Equal(20, CInt(rect.Line.Width))
                fv.Form.DPrefs.CTGeometry = "Medium"
                Menu(mf, "Page", "Insert Page After")
                Menu(mf, "Form", "Reapply Drawing Preferences to Form")
                Assert.Equal(360.0F, ctg.SizeX)
            End Using
        Finally
            Globals.dstyles = oldStyles
            If strOld Is Nothing Then DesignerKey().DeleteValue("DrawingStyles5", False) Else DesignerKey().SetValue("DrawingStyles5", strOld)
        End Try
    End Sub
End Class
