Imports TalroVel.MiForms.Designer.Resources

Public Class ResourcesTests
    <Fact>
    Public Sub BrandingMessagesAndPicturesAreReadFromTheResourcesPart()
        ' Branding and Messages share the same lookups; an unknown key gives Nothing instead of
        ' throwing.
        Assert.EndsWith("\", Branding.Get("File_Path"))
        Assert.Contains("form1.mfd", String.Format(Messages.Get("Err_LoadDeserialize"), "form1.mfd"))
        Assert.Null(Messages.Get("No_Such_Key"))
        ' A width above zero shows each image was decoded.
        Using logo = Branding.GetBitmap("product_logo.png"), icon = Messages.GetIcon("appicon.ico")
            Assert.True(logo.Width > 0 AndAlso icon.Width > 0)
        End Using
    End Sub
End Class
