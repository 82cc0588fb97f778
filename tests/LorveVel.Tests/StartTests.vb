Imports TalroVel.MiForms.Designer.Resources
Imports LorveVel

<Collection("Designer")>
Public Class StartTests
    <Fact>
    Public Sub StartWithoutALicenceShowsTheMessageAndExitsWithOne()
        Dim texts As New List(Of String)
        OnMessageBox(DialogResult.OK, texts)
        ' With no arguments and no licence, Main returns 1.
        Assert.Equal(1, mMain.Main(New String() {}))
        ' Exactly one message box appears, showing the NoValidLicense message.
        Assert.Equal(New String() {Messages.Get("NoValidLicense")}, texts.ToArray())
        ' No MainForm is left open afterwards.
        Assert.Equal(0, Application.OpenForms.OfType(Of MainForm)().Count())
    End Sub
End Class
