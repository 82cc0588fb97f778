Imports System.IO
Imports LorveVel

<Collection("Designer")>
Public Class DocumentTests
    <Fact>
    Public Sub NewFormAsksForItsPropertiesThenSavesAndReopens()
        Dim strFile As String = Path.Combine(Work, "newform.mfd")
        File.Delete(strFile)
        Using mf As MainForm = StartDesigner()
            OnDialog(Of MFFormProp)(Sub(dlg)
                                        dlg.TBName.Text = "Intake"
                                        dlg.TBDescription.Text = "Patient intake"
                                        dlg.BtnOK.PerformClick()
                                    End Sub)
            ClickMenu(mf, "File", "New")
            Dim fv As FormView = ActiveView(mf)
            Assert.Equal("Intake", fv.Form.Name)
            Assert.Equal(1, fv.Form.Pages.Count)

            fv.SaveMFForm(strFile, False)
            Assert.False(fv.Dirty)
            mf.HandleCommand(New String() {strFile})
            Dim fv2 As FormView = ActiveView(mf)
            Assert.NotSame(fv, fv2)
            Assert.Equal("Patient intake", fv2.Form.Description)
        End Using
    End Sub
End Class
