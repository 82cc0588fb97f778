''' <summary>
''' Subclassing AxHost gives access to its protected shared GetIPictureFromPicture and
''' GetPictureFromIPicture; its constructor requires a CLSID string.
''' </summary>
Public Class ImageConverter
    Inherits System.Windows.Forms.AxHost

    Public Sub New()
        MyBase.New("59EE46BA-677D-4D20-BF10-8D8067CB8B33")
    End Sub

    Public Shared Function ImageToIPicture(Image As System.Drawing.Image) As stdole.StdPicture
        ' The picture wraps the image itself; AxHost's OLE conversion is not there under Mono.
        Return New stdole.StdPicture(Image)
    End Function

    Public Shared Function IPictureToImage(Image As stdole.StdPicture) As System.Drawing.Image
        Return GetPictureFromIPicture(Image)
    End Function
End Class
