Imports TalroVel.MiForms.Designer.Resources

Public Class ResourcesTests
    <Fact>
    Public Sub BrandingMessagesAndPicturesAreReadFromTheResourcesPart()
        Assert.EndsWith("\", Branding.Get("File_Path"))
        Assert.Contains("LorveVel.mfd", String.Format(Messages.Get("Error_Loading"), "LorveVel.mfd", "bad header"))
        Assert.Null(Messages.Get("No_Such_Key"))
        Using logo = Branding.GetBitmap("product_logo.png"), icon = Messages.GetIcon("appicon.ico")
            Assert.True(logo.Width > 0 AndAlso icon.Width > 0)
        End Using
    End Sub
End Class
