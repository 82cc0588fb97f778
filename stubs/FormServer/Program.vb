' Stand-in for the Mi-Forms form server, the FAS service controller and the MOD5/NOS5 FormManager
' web service, which can't be had here. One HTTP server on 127.0.0.1 answers all three as the
' designer speaks them (TalroVel.MiForms.Server stand-in, HPFAS.vb, FormManager.vb) and keeps what
' it receives under --dir:
'   mfs\<formid>_<major>.mft            Mi-Forms UploadFormTemplate (major grows per form id)
'   sc\<fasid>.pdf, sc\<fasid>.txt       SC installService (licence PDF; fields; pen groups)
'   mod5\<fasid>.mft, mod5\<fasid>.pdf   FormManager.UploadFormAndPDF
'   nos5\<formid>_<VERSION>.mft          FormManager.UploadForm
' Usage: FormServer --port N [--port M ...] --dir FOLDER [--user U] [--password P] [--cid C]
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Module Program
    Private Root As String = "."
    Private User As String = "admin"
    Private Password As String = "admin"
    Private Cid As String = ""  ' empty: any customer id is accepted
    Private ReadOnly Sessions As New HashSet(Of String)
    Private ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)
    Private Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const VendorNs As String = "http://vendor.example/webservices/"

    Function Main(args() As String) As Integer
        Dim ports As New List(Of Integer)
        For i As Integer = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--port" : ports.Add(Integer.Parse(args(i + 1)))
                Case "--dir" : Root = args(i + 1)
                Case "--user" : User = args(i + 1)
                Case "--password" : Password = args(i + 1)
                Case "--cid" : Cid = args(i + 1)
                Case Else : Console.Error.WriteLine("unknown option " & args(i)) : Return 2
            End Select
        Next
        If ports.Count = 0 Then
            Console.Error.WriteLine("usage: FormServer --port N [--port M] --dir FOLDER [--user U] [--password P] [--cid C]")
            Return 2
        End If
        For Each d As String In {"mfs", "sc", "mod5", "nos5"}
            Directory.CreateDirectory(Path.Combine(Root, d))
        Next
        Dim listener As New HttpListener()
        For Each p As Integer In ports
            listener.Prefixes.Add("http://127.0.0.1:" & p & "/")
        Next
        listener.Start()
        Console.WriteLine("FormServer listening on 127.0.0.1:" & String.Join(",", ports) & ", dir " & Path.GetFullPath(Root))
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim line As String
            Try
                line = Handle(ctx)
            Catch ex As Exception
                line = "error " & ex.Message
                Try
                    Answer(ctx, 500, "text/plain", ex.Message)
                Catch
                End Try
            End Try
            Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.Url.PathAndQuery & " -> " & line)
            Console.Out.Flush()
        Loop
    End Function

    Private Function Handle(ctx As HttpListenerContext) As String
        Dim rq As HttpListenerRequest = ctx.Request
        Dim body() As Byte
        Using ms As New MemoryStream()
            rq.InputStream.CopyTo(ms)
            body = ms.ToArray()
        End Using
        Dim p As String = rq.Url.AbsolutePath.ToLowerInvariant()
        If rq.HttpMethod <> "POST" Then
            Answer(ctx, 404, "text/plain", "not found")
            Return "404"
        ElseIf rq.Headers("X-MiForms-Operation") IsNot Nothing Then
            Return MiForms(ctx, rq.Headers("X-MiForms-Operation"), Encoding.UTF8.GetString(body))
        ElseIf p.EndsWith("/sc/login.do") Then
            Return ScLogin(ctx, Encoding.UTF8.GetString(body))
        ElseIf p.EndsWith("/sc/installservice.do") Then
            Return ScInstall(ctx, body)
        ElseIf p.EndsWith("/sc/manageservice.do") Then
            Return ScManage(ctx, Encoding.UTF8.GetString(body))
        ElseIf p.EndsWith("/formmanager.asmx") Then
            Return Soap(ctx, body)
        End If
        Answer(ctx, 404, "text/plain", "not found")
        Return "404"
    End Function

    Private Sub Answer(ctx As HttpListenerContext, status As Integer, type As String, text As String)
        Dim b() As Byte = Encoding.UTF8.GetBytes(text)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = type
        ctx.Response.ContentLength64 = b.Length
        ctx.Response.OutputStream.Write(b, 0, b.Length)
        ctx.Response.OutputStream.Close()
    End Sub

    Private Function Safe(name As String) As String
        Dim s As String = If(name, "")
        For Each c As Char In Path.GetInvalidFileNameChars().Concat({"/"c, "\"c, ":"c})
            s = s.Replace(c, "_"c)
        Next
        Return If(s.Trim() = "" OrElse s.Trim("."c) = "", "_", s)
    End Function

    Private Function Store(folder As String, name As String) As String
        Return Path.Combine(Root, folder, Safe(name))
    End Function

    Private Function FormAttr(xml As String, attr As String) As String
        Dim doc As New XmlDocument()
        doc.LoadXml(xml)
        Return doc.DocumentElement.GetAttribute(attr)
    End Function

    ' ---- Mi-Forms server: POST with X-MiForms-* headers, XML ServerResponse answer ----

    Private Function Reply(ctx As HttpListenerContext, ok As Boolean, Optional data As Integer = 0, Optional code As String = "", Optional msg As String = "") As String
        Dim sb As New StringBuilder()
        Using w As XmlWriter = XmlWriter.Create(sb, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            w.WriteStartElement("ServerResponse")
            w.WriteAttributeString("Success", If(ok, "true", "false"))
            If ok Then
                w.WriteAttributeString("IntegerData", data.ToString())
            Else
                w.WriteAttributeString("Error", code)
                w.WriteAttributeString("Message", msg)
            End If
            w.WriteEndElement()
        End Using
        Answer(ctx, 200, "text/xml; charset=utf-8", sb.ToString())
        Return If(ok, "ok " & data, code & " " & msg)
    End Function

    Private Function DecodePassword(s As String) As String
        Dim key() As Byte = Encoding.UTF8.GetBytes("TalroVel.MiForms")
        Dim b() As Byte = Convert.FromBase64String(If(s, ""))
        For i As Integer = 0 To b.Length - 1
            b(i) = b(i) Xor key(i Mod key.Length)
        Next
        Return Encoding.UTF8.GetString(b)
    End Function

    Private Function MiForms(ctx As HttpListenerContext, op As String, xml As String) As String
        Dim h As NameValueCollection = ctx.Request.Headers
        Dim pw As String = Nothing
        Try
            pw = DecodePassword(h("X-MiForms-Password"))
        Catch
        End Try
        Dim who As String = "UploadFormTemplate user=" & h("X-MiForms-User") & " cid=" & h("X-MiForms-CID") & ": "
        If op <> "UploadFormTemplate" Then Return who & Reply(ctx, False, code:="UnknownOperation", msg:="Unknown operation " & op)
        If Cid <> "" AndAlso h("X-MiForms-CID") <> Cid Then Return who & Reply(ctx, False, code:="CustomerNotFound", msg:="Customer not found")
        If h("X-MiForms-User") <> User OrElse pw <> Password Then Return who & Reply(ctx, False, code:="UsernamePasswordFailure", msg:="Wrong user name or password")
        Dim id As String
        Try
            id = FormAttr(xml, "FORM_ID")
        Catch ex As Exception
            Return who & Reply(ctx, False, code:="InvalidTemplate", msg:="The template is not XML: " & ex.Message)
        End Try
        If id = "" Then Return who & Reply(ctx, False, code:="InvalidTemplate", msg:="The template has no FORM_ID")
        ' The next major version is one more than the highest held for this form id.
        Dim major As Integer = 0, n As Integer
        Dim prefix As String = Safe(id) & "_"
        For Each f As String In Directory.GetFiles(Path.Combine(Root, "mfs"), prefix & "*.mft")
            Dim suffix As String = Path.GetFileNameWithoutExtension(f).Substring(prefix.Length)
            If Regex.IsMatch(suffix, "^[0-9]+$") AndAlso Integer.TryParse(suffix, n) Then major = Math.Max(major, n)
        Next
        major += 1
        File.WriteAllText(Store("mfs", id & "_" & major & ".mft"), xml, New UTF8Encoding(False))
        Return who & "form " & id & " " & Reply(ctx, True, major)
    End Function

    ' ---- FAS service controller: login, install (multipart), manage (pen groups) ----

    Private Function Form(body As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)
        For Each pair As String In body.Split("&"c)
            Dim kv() As String = pair.Split({"="c}, 2)
            If kv(0) <> "" Then d(Unescape(kv(0))) = If(kv.Length > 1, Unescape(kv(1)), "")
        Next
        Return d
    End Function

    Private Function Unescape(s As String) As String
        Return Uri.UnescapeDataString(s.Replace("+", " "))
    End Function

    Private Function Page(ctx As HttpListenerContext, html As String) As Integer
        Answer(ctx, 200, "text/html; charset=utf-8", "<html><body>" & html & "</body></html>")
        Return 200
    End Function

    Private Function LoggedOn(ctx As HttpListenerContext) As Boolean
        Dim m As Match = Regex.Match(If(ctx.Request.Headers("Cookie"), ""), "JSESSIONID=([0-9a-f]+)")
        Return m.Success AndAlso Sessions.Contains(m.Groups(1).Value)
    End Function

    Private Function ScLogin(ctx As HttpListenerContext, body As String) As String
        Dim f As Dictionary(Of String, String) = Form(body)
        Dim u As String = If(f.ContainsKey("login"), f("login"), "")
        If u <> User OrElse Not f.ContainsKey("password") OrElse f("password") <> Password Then
            Page(ctx, "<p>You have entered the wrong username or password.</p>")
            Return "SC login " & u & ": refused"
        End If
        Dim sid As String = Guid.NewGuid().ToString("N")
        Sessions.Add(sid)
        ' HPFAS reads one Set-Cookie by hand: name=value and Path only.
        ctx.Response.AddHeader("Set-Cookie", "JSESSIONID=" & sid & "; Path=/sc")
        Page(ctx, "<p>Welcome " & WebUtility.HtmlEncode(u) & "</p>")
        Return "SC login " & u & ": ok"
    End Function

    Private Function ScInstall(ctx As HttpListenerContext, body() As Byte) As String
        If Not LoggedOn(ctx) Then
            Page(ctx, "<form action=""login.do"">Please log on</form>")
            Return "SC install: not logged on"
        End If
        ' The body is split as Latin-1 so that every byte maps to one char and back.
        Dim m As Match = Regex.Match(If(ctx.Request.ContentType, ""), "boundary=""?([^"";]+)")
        If Not m.Success Then Answer(ctx, 400, "text/plain", "no boundary") : Return "SC install: 400 no boundary"
        Dim fields As New Dictionary(Of String, String)
        Dim pdf() As Byte = Nothing, pdfName As String = ""
        For Each part As String In Latin1.GetString(body).Split({"--" & m.Groups(1).Value}, StringSplitOptions.None)
            Dim cut As Integer = part.IndexOf(vbCrLf & vbCrLf)
            If cut < 0 Then Continue For
            Dim head As String = part.Substring(0, cut)
            Dim data As String = part.Substring(cut + 4)
            If data.EndsWith(vbCrLf) Then data = data.Substring(0, data.Length - 2)
            Dim nm As Match = Regex.Match(head, "name=""([^""]*)""(; filename=""([^""]*)"")?")
            If Not nm.Success Then Continue For
            If nm.Groups(2).Success Then
                pdf = Latin1.GetBytes(data) : pdfName = nm.Groups(3).Value
            Else
                fields(nm.Groups(1).Value) = Encoding.UTF8.GetString(Latin1.GetBytes(data))
            End If
        Next
        Dim dest As String = If(fields.ContainsKey("destination"), fields("destination"), "")
        Dim idm As Match = Regex.Match(dest, "[?&]FormID=([^&]*)")
        Dim fasId As String = If(idm.Success, Unescape(idm.Groups(1).Value), Path.GetFileNameWithoutExtension(pdfName))
        If pdf Is Nothing OrElse fasId = "" Then
            Page(ctx, "<p>A licence file and a destination are required.</p>")
            Return "SC install: no licence file or form id"
        End If
        If File.Exists(Store("sc", fasId & ".pdf")) Then
            Page(ctx, "<p>This form is already published.</p>")
            Return "SC install " & fasId & ": already published"
        End If
        File.WriteAllBytes(Store("sc", fasId & ".pdf"), pdf)
        Dim svc As String = "S" & Directory.GetFiles(Path.Combine(Root, "sc"), "*.pdf").Length.ToString("000000000")
        Dim info As New StringBuilder("serviceIdentifier=" & svc & vbLf)
        For Each kv As KeyValuePair(Of String, String) In fields
            info.Append(kv.Key & "=" & kv.Value.Replace(vbCr, " ").Replace(vbLf, " ") & vbLf)
        Next
        File.WriteAllText(Store("sc", fasId & ".txt"), info.ToString())
        ' HPFAS takes the 10 characters that start 32 after name="serviceIdentifier".
        Page(ctx, "<form action=""manageService.do?action=savepengroups"" method=""post"">" &
             "<input type=""hidden"" name=""serviceIdentifier"" value=""" & svc & """/>" &
             "<input type=""hidden"" name=""formId"" value=""" & WebUtility.HtmlEncode(fasId) & """/></form>")
        Return "SC install " & fasId & ": " & svc & ", pdf " & pdf.Length & " bytes"
    End Function

    Private Function ScManage(ctx As HttpListenerContext, body As String) As String
        If Not LoggedOn(ctx) Then
            Page(ctx, "<form action=""login.do"">Please log on</form>")
            Return "SC manage: not logged on"
        End If
        Dim f As Dictionary(Of String, String) = Form(body)
        Dim svc As String = If(f.ContainsKey("serviceIdentifier"), f("serviceIdentifier"), "")
        For Each txt As String In Directory.GetFiles(Path.Combine(Root, "sc"), "*.txt")
            If svc <> "" AndAlso File.ReadAllText(txt).StartsWith("serviceIdentifier=" & svc & vbLf) Then
                File.AppendAllText(txt, "savepengroups=" & body & vbLf)
                Page(ctx, "<p>Service " & svc & " saved.</p>")
                Return "SC manage " & svc & ": groups " & If(f.ContainsKey("selectedUserGroups"), f("selectedUserGroups"), "")
            End If
        Next
        Answer(ctx, 404, "text/html", "<html><body>No such service</body></html>")
        Return "SC manage " & svc & ": 404 no such service"
    End Function

    ' ---- FormManager SOAP 1.1 (document/literal, wrapped) ----

    Private Function SoapAnswer(ctx As HttpListenerContext, status As Integer, inner As String) As Integer
        Answer(ctx, status, "text/xml; charset=utf-8", "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & SoapNs &
               """ xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns:xsd=""http://www.w3.org/2001/XMLSchema""><soap:Body>" & inner & "</soap:Body></soap:Envelope>")
        Return status
    End Function

    Private Function Fault(ctx As HttpListenerContext, who As String, code As String, msg As String) As String
        SoapAnswer(ctx, 500, "<soap:Fault><faultcode>soap:" & code & "</faultcode><faultstring>" & WebUtility.HtmlEncode(msg) & "</faultstring></soap:Fault>")
        Return who & ": fault " & msg
    End Function

    Private Function Soap(ctx As HttpListenerContext, body() As Byte) As String
        Dim op As XmlElement = Nothing
        Try
            Dim doc As New XmlDocument()
            doc.LoadXml(Encoding.UTF8.GetString(body).TrimStart(ChrW(&HFEFF)))
            Dim nsm As New XmlNamespaceManager(doc.NameTable)
            nsm.AddNamespace("s", SoapNs)
            op = TryCast(doc.SelectSingleNode("/s:Envelope/s:Body/*", nsm), XmlElement)
        Catch ex As Exception
            Return Fault(ctx, "SOAP", "Client", "Bad request: " & ex.Message)
        End Try
        If op Is Nothing OrElse op.NamespaceURI <> VendorNs Then Return Fault(ctx, "SOAP", "Client", "No operation in the SOAP body")
        Dim arg = Function(n As String) If(op(n, VendorNs) IsNot Nothing, op(n, VendorNs).InnerText, If(op(n) IsNot Nothing, op(n).InnerText, ""))
        Dim formId As String = arg("formId")
        Dim who As String = "SOAP " & op.LocalName & " " & formId
        If formId = "" Then Return Fault(ctx, who, "Client", "formId is required")
        Dim mft As String, pdf() As Byte = Nothing
        Try
            mft = Encoding.UTF8.GetString(Convert.FromBase64String(arg("mft64")))
            If op.LocalName = "UploadFormAndPDF" Then pdf = Convert.FromBase64String(arg("pdf64"))
        Catch ex As FormatException
            Return Fault(ctx, who, "Client", "Bad base64 data: " & ex.Message)
        End Try
        Dim result As String
        Select Case op.LocalName
            Case "UploadFormAndPDF"
                File.WriteAllText(Store("mod5", formId & ".mft"), mft, New UTF8Encoding(False))
                File.WriteAllBytes(Store("mod5", formId & ".pdf"), pdf)
                result = "mft " & mft.Length & " chars, pdf " & pdf.Length & " bytes"
            Case "UploadForm"
                Dim ver As String = ""
                Try
                    ver = FormAttr(mft.TrimStart(ChrW(&HFEFF)), "VERSION")
                Catch
                End Try
                File.WriteAllText(Store("nos5", formId & "_" & ver & ".mft"), mft, New UTF8Encoding(False))
                result = "version " & ver & ", mft " & mft.Length & " chars, doPad " & arg("doPad")
            Case Else
                Return Fault(ctx, who, "Client", "Unknown operation " & op.LocalName)
        End Select
        SoapAnswer(ctx, 200, "<" & op.LocalName & "Response xmlns=""" & VendorNs & """><" & op.LocalName & "Result>" &
                   WebUtility.HtmlEncode(result) & "</" & op.LocalName & "Result></" & op.LocalName & "Response>")
        Return who & ": " & result
    End Function

End Module
