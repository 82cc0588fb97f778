Imports System.IO
Imports LorveVel
Imports DesignerTestForm

<Collection("Designer")>
Public Class TestRunnerTests
    ' A two-page form with a text field, a picklist filled from a CSV file and a CSV datapath,
    ' saved and exported as a runtime template the way File > Save and File > Export > MFT do.
    Private Shared Function ExportTemplate(ByVal strDir As String) As String
        Dim strMft As String = Path.Combine(strDir, "visit.mft")
        File.WriteAllLines(Path.Combine(strDir, "colours.csv"), {"Code,Colour", "1,Red", "2,Blue", "3,Green"})
        Using mf As MainForm = StartDesigner()
            OnDialog(Of MFFormProp)(Sub(dlg)
                                        dlg.TBName.Text = "Visit"
                                        dlg.BtnOK.PerformClick()
                                    End Sub)
            ClickMenu(mf, "File", "New")
            Dim fv As FormView = ActiveView(mf)
            Dim ctg As New MFCTextGroup With {.Name = "Patient", .Template = "XXXX", .SizeX = 360, .SizeY = 480, .Prefill = "Ann"}
            fv.AddCTextGroup(1440, 1440, ctg, False, False, 1)
            fv.InsertPage(FormView.PageInsertType.Last)
            Dim pl As MFFormControl = New MFPicklist()
            fv.AddBasicShape(pl, "Colour", 1440, 1440, 4320, 1800, True, False)
            Dim dpList As MFDatapath = pl.Datapaths(0)
            dpList.Type = MFDatapath.DPType.CSV
            dpList.DatabaseName = Path.Combine(strDir, "colours.csv")
            dpList.IncludeCSVHeaders = True
            CType(dpList.Datamaps(0), MFDatamap).CustField = "Colour"
            fv.Form.Datapaths.Add(New MFDatapath With {.Name = "Visits", .Type = MFDatapath.DPType.CSV, .DatabaseName = Path.Combine(strDir, "visits.csv"), .IncludeCSVHeaders = True, .IncludeAllFields = True})
            ' The export writes the pages as last stored, so the form is saved first.
            Assert.True(fv.SaveMFForm(Path.ChangeExtension(strMft, ".mfd"), False))
            Assert.True(fv.ExportMFForm(strMft, False))
        End Using
        Return strMft
    End Function

    ' The runner opens the template as DesignerTestForm.exe -mft <file> -w 8.5 -h 11 does, moves to
    ' the second page, shows the script log, refills the picklist from its CSV file and runs the
    ' form's CSV datapath into its file.
    <Fact>
    Public Sub RunsAnExportedTemplateAndItsDatapath()
        Dim strDir As String = Path.Combine(Work, "testrunner")
        Directory.CreateDirectory(strDir)
        File.Delete(Path.Combine(strDir, "visits.csv"))
        Dim strMft As String = ExportTemplate(strDir)
        Using dlg As New TestFormDlg With {.FormToLoad = strMft}
            dlg.SetCanvasSize(8.5F, 11.0F)
            dlg.Show()
            Application.DoEvents()
            Dim lf As TalroVel.MiForms.LoadedForm = dlg.MiFormsComponent1.ActiveForm
            Assert.Equal(2, lf.Form.Pages.Count)
            Assert.Equal("Ann", lf.GetControl("Patient").Value)
            Dim items = Function() CType(lf.GetControl("Colour"), TalroVel.MiForms.Picklist).Items.Cast(Of ArrayList)().Select(Function(r) CStr(r(0))).ToArray()
            Assert.Equal({"Red", "Blue", "Green"}, items())

            Dim tb As ToolStrip = dlg.ToolBar1
            tb.Items.Cast(Of ToolStripItem)().Single(Function(b) b.ToolTipText = "Next Page").PerformClick()
            Assert.Equal(2, lf.CurrentPage)
            Assert.Equal({True, False}, tb.Items.Cast(Of ToolStripItem)().Select(Function(b) b.Enabled))

            ClickMenu(dlg.MenuBar1, "File", "View Script Log")
            Dim log As ScriptLogViewer = Application.OpenForms.OfType(Of ScriptLogViewer)().Single()
            Assert.Contains("Page 2 (Page 2)", log.TextBox1.Text)
            log.Close()

            File.WriteAllLines(Path.Combine(strDir, "colours.csv"), {"Colour,Code", "Teal,4"})
            ClickMenu(dlg.MenuBar1, "File", "Repopulate Picklists")
            Assert.Equal({"Teal"}, items())

            Dim texts As New List(Of String)
            OnMessageBox(DialogResult.OK, texts)
            ClickMenu(dlg.MenuBar1, "File", "Run Datapaths", "Visits")
            Assert.Equal({"The datapaths ran successfully."}, texts)
            Assert.Equal({"Patient,Colour", "Ann,"}, File.ReadAllLines(Path.Combine(strDir, "visits.csv")))
        End Using
    End Sub
End Class
