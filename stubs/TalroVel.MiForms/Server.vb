' Stand-in for the outside library TalroVel.MiForms (Server client), which can't be had here.
' Upload protocol (a matching server speaks exactly this):
'   POST http(s)://<Server>:<Port>/<URLPrefix>        (http unless SSL; Timeout in seconds)
'   Headers: X-MiForms-Operation: UploadFormTemplate
'            X-MiForms-CID: <CustomerName>   X-MiForms-User: <User>
'            X-MiForms-Password: Encryption.EncryptPassword(<Password>)
'            Content-Type: text/xml; charset=utf-8
'   Body:    the form template (.mft XML), UTF-8.
'   Answer:  HTTP 200 with one XML element, either
'            <ServerResponse Success="true" IntegerData="<new major version>"/> or
'            <ServerResponse Success="false" Error="<code>" Message="<text>"/>, where code is one
'            of NotAuthorized, PasswordExpired, CustomerNotFound, UsernamePasswordFailure,
'            PasswordChangeRequired, AccountLocked, AccountInactive (an authentication error) or
'            any other word (a general error whose text is Message).
'   EncryptPassword: UTF-8 bytes XOR the repeated UTF-8 bytes of "TalroVel.MiForms", in base64.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml

Namespace TalroVel.MiForms.Server.[Error]

    Public Class ServerError
        Public Property Exception As Exception
        Public Sub New(ex As Exception)
            Exception = ex
        End Sub
    End Class

    Public Class AuthenticationError
        Inherits ServerError
        Public Property NotAuthorized As Boolean
        Public Property PasswordExpired As Boolean
        Public Property CustomerNotFound As Boolean
        Public Property UsernamePasswordFailure As Boolean
        Public Property PasswordChangeRequired As Boolean
        Public Property AccountLocked As Boolean
        Public Property AccountInactive As Boolean
        Public Sub New(ex As Exception)
            MyBase.New(ex)
        End Sub
    End Class

End Namespace

Namespace TalroVel.MiForms.Server

    Public Class NetworkSettings
        Public Property Server As String = ""
        Public Property Port As Integer = 80
        Public Property SSL As Boolean
        Public Property URLPrefix As String = ""
        Public Property Timeout As Integer
    End Class

    Public Class Credentials
        Public Property CustomerName As String = ""
        Public Property User As String = ""
        Public Property Password As String = ""
    End Class

    Public Class ServerResponse
        Public Property Success As Boolean
        Public Property IntegerData As Integer
        Public Property [Error] As [Error].ServerError
    End Class

    Public NotInheritable Class Encryption
        Private Shared ReadOnly Key() As Byte = Encoding.UTF8.GetBytes("TalroVel.MiForms")

        Public Shared Function EncryptPassword(password As String) As String
            Dim b() As Byte = Encoding.UTF8.GetBytes(If(password, ""))
            For i As Integer = 0 To b.Length - 1
                b(i) = b(i) Xor Key(i Mod Key.Length)
            Next
            Return Convert.ToBase64String(b)
        End Function
    End Class

    Public Class WebserviceInterfaceEx
        Public ReadOnly Property NetworkSettings As New NetworkSettings
        Public ReadOnly Property Credentials As New Credentials

        Public Function UploadFormTemplate(template As String) As ServerResponse
            Dim result As New ServerResponse
            Try
                Dim ns As NetworkSettings = NetworkSettings
                Dim url As String = If(ns.SSL, "https", "http") & "://" & ns.Server & ":" & ns.Port & "/" & If(ns.URLPrefix, "").Trim("/"c)
                Dim req As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
                req.Method = "POST"
                req.ServicePoint.Expect100Continue = False
                req.ContentType = "text/xml; charset=utf-8"
                If ns.Timeout > 0 Then req.Timeout = ns.Timeout * 1000
                req.Headers("X-MiForms-Operation") = "UploadFormTemplate"
                req.Headers("X-MiForms-CID") = Credentials.CustomerName
                req.Headers("X-MiForms-User") = Credentials.User
                req.Headers("X-MiForms-Password") = Encryption.EncryptPassword(Credentials.Password)
                Dim body() As Byte = Encoding.UTF8.GetBytes(template)
                req.ContentLength = body.Length
                Using s As Stream = req.GetRequestStream()
                    s.Write(body, 0, body.Length)
                End Using
                Dim doc As New XmlDocument()
                Using resp As WebResponse = req.GetResponse(), rs As Stream = resp.GetResponseStream()
                    doc.Load(rs)
                End Using
                Dim el As XmlElement = doc.DocumentElement
                If String.Compare(el.GetAttribute("Success"), "true", True) = 0 Then
                    result.Success = True
                    Integer.TryParse(el.GetAttribute("IntegerData"), result.IntegerData)
                Else
                    Dim code As String = el.GetAttribute("Error")
                    Dim ex As New Exception(If(el.GetAttribute("Message") <> "", el.GetAttribute("Message"), code))
                    Dim auth As New [Error].AuthenticationError(ex)
                    Select Case code
                        Case "NotAuthorized" : auth.NotAuthorized = True
                        Case "PasswordExpired" : auth.PasswordExpired = True
                        Case "CustomerNotFound" : auth.CustomerNotFound = True
                        Case "UsernamePasswordFailure" : auth.UsernamePasswordFailure = True
                        Case "PasswordChangeRequired" : auth.PasswordChangeRequired = True
                        Case "AccountLocked" : auth.AccountLocked = True
                        Case "AccountInactive" : auth.AccountInactive = True
                        Case Else : auth = Nothing
                    End Select
                    result.Error = If(auth, New [Error].ServerError(ex))
                End If
            Catch ex As Exception
                result.Success = False
                result.Error = New [Error].ServerError(ex)
            End Try
            Return result
        End Function
    End Class

End Namespace
