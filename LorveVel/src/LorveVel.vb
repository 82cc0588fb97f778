Imports System.IO
Imports POLARDRAW20Lib
Imports TalroVel.MiForms.Server

Public Class Uploader
    Private m_nMajorVersion As Integer = 0
    Private m_nMinorVersion As Integer = 0

    Public Function SubmitRequest(ByVal userName As String, ByVal password As String, ByVal strMFTFile As String) As Boolean

        Dim strDescriptorXml As String
        ' The whole template file is sent as the descriptor XML, with no parsing or checking
        ' on this side.
        Dim objTextReader As TextReader = File.OpenText(strMFTFile)
        strDescriptorXml = objTextReader.ReadToEnd()
        objTextReader.Close()

        Dim webservice As New WebserviceInterfaceEx
        With webservice
            .NetworkSettings.Server = RegMgr.ReadStrValue("Server", "")
            ' An empty or non-numeric ServerPort setting makes Convert.ToInt32 throw a
            ' FormatException here, before any upload is attempted.
            .NetworkSettings.Port = Convert.ToInt32(RegMgr.ReadStrValue("ServerPort", ""))
            ' The comparison ignores case, so "YES" or "Yes" turns SSL on, and any other
            ' value, including an empty one, turns it off.
            .NetworkSettings.SSL = IIf(String.Compare(RegMgr.ReadStrValue("UseHTTPS", ""), "yes", True) = 0, True, False)
            .NetworkSettings.URLPrefix = RegMgr.ReadStrValue("UploadPath", "")
            .NetworkSettings.Timeout = RegMgr.ReadDwordValue("UploadTimeout", "")
            .Credentials.CustomerName = RegMgr.ReadStrValue("CID", "")
            .Credentials.User = userName
            .Credentials.Password = password
        End With
        Dim response As ServerResponse = webservice.UploadFormTemplate(strDescriptorXml)
        If response.Success Then
            ' Only a successful upload changes the versions, so after a failure the properties
            ' still hold the previous values, or 0 if no upload has succeeded.
            m_nMajorVersion = response.IntegerData
            m_nMinorVersion = 0
            Return True
        Else
            ' The flags are checked in this order and only the first one that is set is shown;
            ' an authentication error with no known flag falls back to the generic upload
            ' message.
            If TypeOf response.Error Is TalroVel.MiForms.Server.Error.AuthenticationError Then
                Dim authError As TalroVel.MiForms.Server.Error.AuthenticationError = response.Error
                If authError.NotAuthorized Then
                    MFDMsgBox(String.Format(rm.GetString("Err_UploadPermissions"), userName), MsgBoxStyle.OkOnly)
                ElseIf authError.PasswordExpired Then
                    MFDMsgBox(rm.GetString("Err_PWExpired"), MsgBoxStyle.OkOnly)
                ElseIf authError.CustomerNotFound Then
                    MFDMsgBox(rm.GetString("Err_CustNotFound"), MsgBoxStyle.OkOnly)
                ElseIf authError.UsernamePasswordFailure Then
                    MFDMsgBox(rm.GetString("Err_InvalidUNorPW"), MsgBoxStyle.OkOnly)
                ElseIf authError.PasswordChangeRequired Then
                    MFDMsgBox(rm.GetString("Err_PWChangeReq"), MsgBoxStyle.OkOnly)
                ElseIf authError.AccountLocked Then
                    MFDMsgBox(rm.GetString("Err_Locked"), MsgBoxStyle.OkOnly)
                ElseIf authError.AccountInactive Then
                    MFDMsgBox(rm.GetString("Err_Inactive"), MsgBoxStyle.OkOnly)
                Else
                    MFDMsgBox(rm.GetString("Err_Upload"), MsgBoxStyle.OkOnly)
                End If
            Else
                ' For errors other than authentication errors, the server's exception text is
                ' added on a new line after the generic message.
                MFDMsgBox(rm.GetString("Err_Upload") & vbLf & response.Error.Exception.Message, MsgBoxStyle.OkOnly)
            End If
            Return False
        End If
    End Function

    Public ReadOnly Property MajorVersion() As Integer
        Get
            Return m_nMajorVersion
        End Get
    End Property

    Public ReadOnly Property MinorVersion() As Integer
        Get
            Return m_nMinorVersion
        End Get
    End Property

End Class

Friend Module Utils

    Public Sub DumpException(ByVal ex As Exception)
        ' Dump out only the parent exception info
        WriteExceptionInfo(ex)
        ' Only one level of inner exception is logged; anything nested deeper is dropped.
        If Not ex.InnerException Is Nothing Then
            ' Dump the inner exception info
            WriteExceptionInfo(ex.InnerException)
        End If
    End Sub

    Public Sub WriteExceptionInfo(ByVal ex As Exception)
        'Writes exception info you often use when normally handling 
        'exceptions to the log.
        Globals.LogLine("----------Exception Data----------")
        Globals.LogLine("Message: " & ex.Message)
        Globals.LogLine("Exception type: " & ex.GetType().FullName)
        Globals.LogLine("Source: " & ex.Source)
        Globals.LogLine("StackTrace: " & ex.StackTrace)
        Globals.LogLine("TargetSite: " & ex.TargetSite?.ToString()) ' none under Mono for exceptions from the runtime itself
    End Sub
    ''' <summary>
    ''' Example: a 100x50 shape at (0,0) rotated 90 degrees has its center at (50,25) and corner
    ''' offsets of +/-50 and +/-25, and it returns a 50x100 box at (25,-25).
    ''' </summary>
    Public Function ShapeBoundingBox(ByVal xshape As Shape) As Rectangle

        ' Returns the axis-parallel bounding rectangle for a shape, taking the
        ' shape's rotation into effect.

        ' This function replicates DHTML Designer's version of
        ' pdShapeBoundingBox(). It simply computes a minimal rectangle.

        Dim rect As New Rectangle(Math.Min(xshape.Left, xshape.Right), Math.Min(xshape.Top, xshape.Bottom), xshape.Width, xshape.Height())

        ' With no rotation the unrotated rectangle is already the answer, so the trigonometry
        ' and its rounding are skipped.
        If xshape.Rotation = 0 Then
            Return rect
        End If

        ' Rotation is not guaranteed to be about the upper left corner
        ' for every kind of shape, so this computation works as follows:

        ' determine the center of the unrotated bounding box
        Dim center As New Point((rect.X + rect.Width / 2), (rect.Y + rect.Height / 2))

        ' Determine the UL and LR corners relative to the center of the unrotated
        ' box. This is done because shape rotation has no translation component,
        ' no matter what the center of rotation is believed to be.
        Dim ulx As Integer = rect.X - center.X
        Dim uly As Integer = rect.Y - center.Y
        Dim lrx As Integer = (rect.X + rect.Width) - center.X
        Dim lry As Integer = (rect.Y + rect.Height) - center.Y

        ' Rotate the four corners by xshape.Rotation degrees about the center
        ' (0; 0) of the bounding box. This is the same as rotating about (rect.X + rect.Width/2,
        ' rect.Y + rect.Height/2) in terms of the original rectangle's (x,y). The resulting
        ' bounding rectangle is mapped back into the original coordinate system 
        ' with the aid of the center offset.

        Dim mtx As Double = xshape.Rotation * Math.PI / 180
        ' These sentinels are replaced by the first corner, so coordinates are expected to
        ' stay well inside +/-1,000,000,000.
        Dim maxx As Integer = -1000000000
        Dim maxy As Integer = -1000000000
        Dim minx As Integer = 1000000000
        Dim miny As Integer = 1000000000

        ' Each corner is rounded to whole units on its own, so the result can differ by one
        ' unit from the exact bounds.
        Dim newX As Integer = CInt((ulx * Math.Cos(mtx)) - (uly * Math.Sin(mtx)))
        Dim newY As Integer = CInt((ulx * Math.Sin(mtx)) + (uly * Math.Cos(mtx)))

        maxx = Math.Max(maxx, newX)
        maxy = Math.Max(maxy, newY)
        minx = Math.Min(minx, newX)
        miny = Math.Min(miny, newY)

        ' Lower-left corner.
        newX = CInt((ulx * Math.Cos(mtx)) - (lry * Math.Sin(mtx)))
        newY = CInt((ulx * Math.Sin(mtx)) + (lry * Math.Cos(mtx)))

        maxx = Math.Max(maxx, newX)
        maxy = Math.Max(maxy, newY)
        minx = Math.Min(minx, newX)
        miny = Math.Min(miny, newY)

        ' Upper-right corner.
        newX = CInt((lrx * Math.Cos(mtx)) - (uly * Math.Sin(mtx)))
        newY = CInt((lrx * Math.Sin(mtx)) + (uly * Math.Cos(mtx)))

        maxx = Math.Max(maxx, newX)
        maxy = Math.Max(maxy, newY)
        minx = Math.Min(minx, newX)
        miny = Math.Min(miny, newY)

        ' Lower-right corner.
        newX = CInt((lrx * Math.Cos(mtx)) - (lry * Math.Sin(mtx)))
        newY = CInt((lrx * Math.Sin(mtx)) + (lry * Math.Cos(mtx)))

        maxx = Math.Max(maxx, newX)
        maxy = Math.Max(maxy, newY)
        minx = Math.Min(minx, newX)
        miny = Math.Min(miny, newY)

        'Move rectangle back to center
        Dim offsetPoint As New Point(minx + center.X, miny + center.Y)

        ' The min and max values are offsets from the center, so the center is added back to
        ' return to shape coordinates.
        rect.Location = offsetPoint
        rect.Width = maxx - minx
        rect.Height = maxy - miny

        Return rect

    End Function

End Module


''' <summary>
''' Ordering uses Coord alone, so shapes with equal Coord compare as equal and their relative
''' order depends on the sort that is used.
''' </summary>
Public Class SortableShape
    Implements IComparable
    Public Shape As Shape
    Public Coord As Integer

    Public Sub New(ByVal xShape As Shape, ByVal nCoord As Integer)
        Shape = xShape
        Coord = nCoord
    End Sub

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is SortableShape Then
            Return Coord.CompareTo(CType(obj, SortableShape).Coord)
        Else
            ' A Nothing argument also reaches this branch and throws.
            Throw New ArgumentException("SortableShape:CompareTo: object is not an SortableShape")
        End If
    End Function

End Class
