Public Class FrmUploadStatus

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub FrmMFTExportStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The title uses the branded product family name, replacing the designer text.
        Me.Text = "Uploading Form Template to " & rm.GetBrandedString("ProductFamily") & " Server"

    End Sub
End Class
