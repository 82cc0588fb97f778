Option Strict Off
Imports System.Net

''' <summary>
''' Prepares form files for publishing: it rewrites a form ID embedded in a file, adds or copies DLD
''' annotations into an Acrobat document, and uploads the results to remote servers over HTTP or
''' through FormManager.
''' </summary>
Public Class HPFAS
    ''' <summary>
    ''' Annotation counter for the page currently being processed. It is reset from GetNumAnnots at
    ''' the start of each page, and the caller bumps it after every add, so that the helpers can
    ''' insert at index m_nNumAnnot - 1.
    ''' </summary>
    Private m_nNumAnnot As Integer = 0

    ''' <summary>
    ''' Builds the published form ID by joining the form ID and the version with dots turned into
    ''' underscores. For example, "Invoice" and "2.1" give "Invoice_2_1". The upload URLs, the PDF
    ''' filename, AdjustFormID and the annotation text all call this, so they stay in agreement.
    ''' </summary>
    Private Function GetFASFormID(ByVal strFormID As String, ByVal strVersion As String) As String
        Dim strFASFormID As String
        strVersion = Replace(strVersion, ".", "_")
        strFASFormID = strFormID & "_" & strVersion
        GetFASFormID = strFASFormID
    End Function

    ''' <summary>
    ''' Reads a whole file as UTF-8 text. Any exception while opening or reading returns an empty
    ''' string instead of throwing.
    ''' </summary>
    Private Function ReadFileString(ByVal strFilename As String) As String
        Dim xfs As IO.FileStream
        Dim xsr As IO.StreamReader
        Dim strBuf As String
        Try
            xfs = New IO.FileStream(strFilename, IO.FileMode.Open)
            xsr = New IO.StreamReader(xfs, System.Text.Encoding.UTF8)
            strBuf = xsr.ReadToEnd
            xsr.Close()
            xfs.Close()
        Catch ex As Exception
            Return ""
        End Try
        ReadFileString = strBuf
    End Function

    ''' <summary>
    ''' Reads a whole file into a byte array. Any exception returns Nothing rather than throwing.
    ''' </summary>
    Private Function ReadFile(ByVal strFilename As String) As Byte()
        Dim xfs As IO.FileStream
        Dim bBuf() As Byte
        Try
            xfs = New IO.FileStream(strFilename, IO.FileMode.Open)
            ' In VB, ReDim takes the upper bound, so Length - 1 yields exactly Length elements.
            ReDim bBuf(xfs.Length - 1)
            xfs.Read(bBuf, 0, xfs.Length)
            xfs.Close()
        Catch ex As Exception
            Return Nothing
        End Try
        ReadFile = bBuf
    End Function

    ''' <summary>
    ''' Upper-cases the matched text. It is used with the pattern %[0-9a-f][0-9a-f], so that escapes
    ''' produced by UrlEncode, such as "%2f", become "%2F". The '+' signs that stand for spaces are
    ''' left untouched.
    ''' </summary>
    Private Function MatchEval(ByVal m As System.Text.RegularExpressions.Match) As String
        MatchEval = m.ToString().ToUpper()
    End Function

    ''' <summary>
    ''' Publishes a PDF as a service in four steps: a form login, cookie capture, a multipart
    ''' install request, and a second form post that assigns user groups. Returns 0 on a login
    ''' problem, an already published form, or a transport error during install. Returns 1 when no
    ''' service identifier is found or the group save fails. Returns 100 on success.
    ''' </summary>
    Public Function UploadtoSC(ByVal strSCServer As String, ByVal strSCServerPort As String, ByVal strUser As String, ByVal strPassword As String, ByVal strPDF As String, ByVal strFormID As String, ByVal strVersion As String, ByVal strDescription As String, ByVal strASHServer As String, ByVal strASHServerPort As String, ByVal bVerification As Boolean) As Integer
        Dim i As Integer
        Dim strBuf As String
        Dim strFASFormID As String
        Dim strCmp As String
        Dim bytPart() As Byte
        Dim bytPdf() As Byte
        Dim bytGroups() As Byte
        Dim strFields As String
        Dim strBody As String
        Dim strDestinationURL As String
        Dim strBoundary As String
        Dim strStatus As String
        Dim bw As System.IO.BinaryWriter
        Dim strServerRsp As String
        Dim strSCServiceIdentifier As String
        Dim ck As System.Net.Cookie
        Dim bytLogin() As Byte

        Dim reqLogin As HttpWebRequest
        Dim req As HttpWebRequest
        Dim reqASH As HttpWebRequest
        Dim rsp As HttpWebResponse
        Dim rspLogin As HttpWebResponse
        Dim rspGroups As HttpWebResponse
        Dim rdr As System.IO.StreamReader

        reqLogin = CType(System.Net.HttpWebRequest.Create("http://" & strSCServer & ":" & strSCServerPort & "/sc/login.do"), System.Net.HttpWebRequest)
        reqLogin.Method = "POST"
        reqLogin.ContentType = "application/x-www-form-urlencoded"
        ' The credentials are URL-encoded for the form body, and "Log+on" is the already encoded
        ' value of the submit button.
        strFields = "login=" & System.Web.HttpUtility.UrlEncode(strUser) & "&password=" & System.Web.HttpUtility.UrlEncode(strPassword) & "&submit=Log+on"
        ' ContentLength must be the UTF-8 byte count rather than the character count, because
        ' non-ASCII credentials take several bytes. It must also be set before GetRequestStream is
        ' called.
        reqLogin.ContentLength = System.Text.Encoding.UTF8.GetBytes(strFields).Length
        Try
            bw = New System.IO.BinaryWriter(reqLogin.GetRequestStream)
            bytLogin = System.Text.Encoding.UTF8.GetBytes(strFields)
            bw.Write(bytLogin, 0, bytLogin.Length)
        Catch exp As Exception
            Globals.MFDMsgBox(Globals.rm.GetString("FASErr_LoginProblem"), MsgBoxStyle.Exclamation)
            Return 0
        End Try
        ' Closing the writer closes the request stream, which completes the body before
        ' GetResponse is called.
        bw.Close()

        rspLogin = CType(reqLogin.GetResponse, System.Net.HttpWebResponse)
        rdr = New System.IO.StreamReader(rspLogin.GetResponseStream)
        strServerRsp = rdr.ReadToEnd
        ' A rejected login is detected by text in the returned page, not by the HTTP status.
        If strServerRsp.IndexOf("You have entered the wrong username") <> -1 Then
            Globals.MFDMsgBox(Globals.rm.GetString("FASErr_InvalidLogin"), MsgBoxStyle.Exclamation)
            Return 0
        End If
        Dim headers As System.Net.WebHeaderCollection
        headers = rspLogin.Headers

        Dim strSetCookie As String = ""

        i = 0
        ck = Nothing
        Dim myContainer As New System.Net.CookieContainer()

        ' Looks for the Set-Cookie header with an exact, case-sensitive key comparison. If none is
        ' found, the login is treated as failed.
        While i <= headers.Count - 1
            strCmp = headers.Keys(i)
            If strCmp = "Set-Cookie" Then
                strSetCookie = headers(i)
            End If
            i = i + 1
        End While
        If strSetCookie = "" Then
            Globals.MFDMsgBox(Globals.rm.GetString("FASErr_LoginProblem"), MsgBoxStyle.Exclamation)
            Return 0
        End If

        ' Splits the cookie header on ';', trims leading spaces, and splits each piece on '='. A
        ' "Path" piece sets the path of the current cookie, and any other name creates a new
        ' cookie. Only the last cookie created is added to the container. For example, "sid=abc;
        ' Path=/sc" gives cookie sid=abc with path /sc. Because ck starts as Nothing, the code
        ' relies on a name=value pair coming before Path.
        Dim strc() As String = strSetCookie.Split(";")
        Dim m As Integer
        m = 0
        Dim strv() As String
        While m <= strc.Length - 1
            strSetCookie = strc(m)
            While strSetCookie.StartsWith(" ")
                strSetCookie = strSetCookie.Substring(1, strSetCookie.Length - 1)
            End While
            strv = strSetCookie.Split("=")
            If strv(0) = "Path" Then
                ck.Path = strv(1)
            Else
                ck = New Cookie(strv(0), strv(1))
            End If
            ' Setting the domain to the server host lets the container send the cookie back on the
            ' install and group requests to that host.
            ck.Domain = strSCServer
            m = m + 1
        End While
        myContainer.Add(ck)

        ' The header carries the bare boundary. Body lines use it with a "--" prefix, and the
        ' closing line also gets a "--" suffix, as the multipart format requires.
        strBoundary = "-----------------------------225721648624323"
        req = CType(System.Net.WebRequest.Create("http://" & strSCServer & ":" & strSCServerPort & "/sc/installService.do?action=install"), System.Net.HttpWebRequest)
        req.CookieContainer = myContainer
        req.Method = "POST"
        req.ContentType = "multipart/form-data; boundary=" & strBoundary
        strBoundary = "--" & strBoundary
        ' The body is sent as three pieces in order: the text part headers, the raw PDF bytes,
        ' then the trailing fields. This keeps the PDF bytes out of any string encoding.
        strBody = ""
        strBody &= strBoundary & vbCrLf
        strBody &= "Content-Disposition: form-data; name=""description""" & vbCrLf & vbCrLf
        strBody &= strDescription & vbCrLf
        strBody &= strBoundary & vbCrLf
        strBody &= "Content-Disposition: form-data; name=""destination""" & vbCrLf & vbCrLf
        strFASFormID = GetFASFormID(strFormID, strVersion)
        strDestinationURL = "http://" & strASHServer & ":" & strASHServerPort & "/MOD/MiFormsAsh?FormID=" & strFASFormID
        If bVerification Then
            strDestinationURL = strDestinationURL & "&Verification=1"
        End If
        strBody &= strDestinationURL
        strBody &= vbCrLf
        strBody &= strBoundary & vbCrLf

        ' The PDF goes in the part named licenseFile, with a filename built from the composed form
        ' ID.
        strBody &= "Content-Disposition: form-data; name=""licenseFile""; filename=""" & strFASFormID & ".pdf""" & vbCrLf
        strBody &= "Content-Type: application/pdf" & vbCrLf
        strBody &= vbCrLf
        bytPdf = ReadFile(strPDF)
        ' Now add the PDF bytes after this 

        strFields = vbCrLf
        ' The trailing fields send security level 0, an empty public key and the Publish button,
        ' followed by the closing boundary.
        strFields &= strBoundary & vbCrLf
        strFields &= "Content-Disposition: form-data; name=""securityLevel""" & vbCrLf & vbCrLf
        strFields &= "0" & vbCrLf
        strFields &= strBoundary & vbCrLf
        strFields &= "Content-Disposition: form-data; name=""publicKey""" & vbCrLf & vbCrLf
        strFields &= vbCrLf
        strFields &= strBoundary & vbCrLf
        strFields &= "Content-Disposition: form-data; name=""submit""" & vbCrLf & vbCrLf
        strFields &= "Publish" & vbCrLf
        strFields &= strBoundary & "--" & vbCrLf

        ' The declared length is the sum of the UTF-8 bytes of both text parts plus the PDF byte
        ' count, so it must match exactly the three writes below.
        req.ContentLength = System.Text.Encoding.UTF8.GetBytes(strBody).Length + System.Text.Encoding.UTF8.GetBytes(strFields).Length + bytPdf.Length
        Try
            bw = New System.IO.BinaryWriter(req.GetRequestStream)
            bytPart = System.Text.Encoding.UTF8.GetBytes(strBody)
            bw.Write(bytPart, 0, bytPart.Length)
            bw.Write(bytPdf, 0, bytPdf.Length)
            bytPart = System.Text.Encoding.UTF8.GetBytes(strFields)
            bw.Write(bytPart, 0, bytPart.Length)
            bw.Close()
            rsp = CType(req.GetResponse, System.Net.HttpWebResponse)
            rdr = New System.IO.StreamReader(rsp.GetResponseStream)
            strBuf = rdr.ReadToEnd()
            ' The server replies with HTML, so an already published form is detected by searching
            ' the text.
            If strBuf.IndexOf("This form is already published") <> -1 Then
                Globals.MFDMsgBox(Globals.rm.GetString("FASErr_AlreadyPublished"), MsgBoxStyle.Exclamation)
                Return 0
            End If
            Dim u As Integer

            ' Scrapes the service identifier from the HTML. It takes 10 characters at a fixed
            ' offset past the start of the attribute name, then drops characters from the end
            ' while any quote remains. For example, the slice 4711" /><b is reduced to 4711.
            u = strBuf.IndexOf("name=""serviceIdentifier""")
            If u <> -1 Then
                strSCServiceIdentifier = strBuf.Substring(u + 32, 10)

                ' Get rid of the rest of the string
                While strSCServiceIdentifier.IndexOf("""") <> -1
                    strSCServiceIdentifier = strSCServiceIdentifier.Substring(0, strSCServiceIdentifier.Length - 1)
                End While
            Else
                Globals.MFDMsgBox(String.Format(Globals.rm.GetString("FASErr_FASSCUploadFailed"), MsgBoxStyle.Exclamation), vbOKOnly)
                Return 1
            End If
            rdr.Close()
        Catch exf As System.Net.WebException
            If exf.Response IsNot Nothing Then
                rdr = New System.IO.StreamReader(exf.Response.GetResponseStream)
                strServerRsp = rdr.ReadToEnd()
            End If
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("FASErr_FASSCUploadFailed"), MsgBoxStyle.Exclamation), vbOKOnly)
            Return 0
        End Try

        ' Reusing the same cookie container keeps this request in the session that was logged in
        ' above.
        reqASH = CType(System.Net.WebRequest.Create("http://" & strSCServer & ":" & strSCServerPort & "/sc/manageService.do?action=savepengroups"), System.Net.HttpWebRequest)
        reqASH.CookieContainer = myContainer
        reqASH.Method = "POST"
        reqASH.ContentType = "application/x-www-form-urlencoded"
        strFields = "serviceIdentifier=" & strSCServiceIdentifier
        strBuf = System.Web.HttpUtility.UrlEncode(strDescription)
        strBuf = System.Text.RegularExpressions.Regex.Replace(strBuf, "%[0-9a-f][0-9a-f]", New System.Text.RegularExpressions.MatchEvaluator(AddressOf MatchEval))
        strFields &= "&description=" & strBuf
        strBuf = System.Web.HttpUtility.UrlEncode(strDestinationURL)
        strBuf = System.Text.RegularExpressions.Regex.Replace(strBuf, "%[0-9a-f][0-9a-f]", New System.Text.RegularExpressions.MatchEvaluator(AddressOf MatchEval))
        strFields &= "&destination=" & strBuf
        ' The form ID and the service identifier are appended without encoding. "ALL" selects
        ' every user group.
        strFields &= "&formId=" & strFASFormID
        strFields &= "&selectedUserGroups=ALL"
        Try
            ' The length is taken from the same byte array that is written, so the header and the
            ' body agree.
            bytGroups = System.Text.Encoding.UTF8.GetBytes(strFields)
            reqASH.ContentLength = bytGroups.Length
            bw = New System.IO.BinaryWriter(reqASH.GetRequestStream)
            bw.Write(bytGroups, 0, bytGroups.Length)
            bw.Close()

            rspGroups = CType(reqASH.GetResponse, System.Net.HttpWebResponse)
            rdr = New System.IO.StreamReader(rspGroups.GetResponseStream)
            strStatus = rdr.ReadToEnd()
            rdr.Close()
        Catch exash As System.Net.WebException
            If exash.Response IsNot Nothing Then
                rdr = New System.IO.StreamReader(exash.Response.GetResponseStream)
                strStatus = rdr.ReadToEnd()
            End If
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("FASErr_FASSCUploadFailed"), MsgBoxStyle.Exclamation), vbOKOnly)
            Return 1
        End Try
        ' 100 signals that both the install and the group assignment finished.
        Return 100
    End Function

    ''' <summary>
    ''' Finds an ID enclosed in parentheses after a marker in raw bytes. It returns "fdk_blank" when
    ''' nothing lies between the parentheses.
    ''' </summary>
    Public Function findFormId(ByVal xary() As Byte, ByVal nBytes As Integer, ByVal strMarker As String) As String
        Dim i As Integer
        Dim j As Integer
        Dim ch As Char
        Dim bOK As Boolean
        Dim s As String
        Dim nFirst As Integer
        s = ""
        nFirst = 0
        i = nFirst
        ' Each successfully compared character advances i. After a full match of "FORMID", i
        ' therefore points at the '(' that follows. A partial match also consumes its characters
        ' before the outer i + 1.
        Do While (i <= nBytes - 8)
            bOK = False
            j = 0
            Do While j <= Len(strMarker) - 1
                If (xary(i) <> Asc(strMarker.Chars(j))) Then
                    Exit Do
                End If
                i = i + 1
                If j = Len(strMarker) - 1 Then
                    bOK = True
                End If
                j = j + 1
            Loop
            If bOK Then
                Exit Do
            End If
            i = i + 1
        Loop
        ' Skips the '(' and collects bytes up to ')' (byte 41). For example, ...FORMID(Inv_1)...
        ' yields "Inv_1".
        i = i + 1
        Do While ((xary(i) <> 41) And (i < nBytes))
            ch = Chr(xary(i))
            s = s & ch
            i = i + 1
        Loop
        If (s = "") Then
            findFormId = "fdk_blank"
        Else
            findFormId = s
        End If
    End Function

    ''' <summary>
    ''' Replaces the first occurrence of a marker in a byte array, using the same scan as
    ''' findFormId. If the marker is not found, the original array is returned unchanged.
    ''' </summary>
    Public Function replaceString(ByVal xary() As Byte, ByVal strMarker As String, ByVal strReplacement As String) As Byte()
        Dim bOK As Boolean
        Dim nFirst As Integer
        Dim xstrm As New System.IO.MemoryStream

        bOK = False
        Dim i As Integer
        Dim j As Integer
        Do While i <= xary.Length - Len(strMarker)
            ' nFirst is recorded at the start of every attempt, so after a match it holds the
            ' offset where the marker begins.
            nFirst = i
            j = 0
            Do While j <= Len(strMarker) - 1
                If (xary(i) <> Asc(strMarker.Chars(j))) Then
                    Exit Do
                End If
                i = i + 1
                If j = Len(strMarker) - 1 Then
                    bOK = True
                End If
                j = j + 1
            Loop
            If bOK Then
                Exit Do
            End If
            i = i + 1
        Loop

        If (bOK = False) Then
            replaceString = xary
            Exit Function
        End If

        ' Writes the prefix, then the replacement bytes, then everything after the marker. For
        ' example, "aFORMID(x)b" with the marker FORMID(x) and the replacement FORMID(y_1) becomes
        ' "aFORMID(y_1)b".
        xstrm.Write(xary, 0, nFirst)
        xstrm.Write(System.Text.Encoding.UTF8.GetBytes(strReplacement), 0, strReplacement.Length)
        xstrm.Write(xary, nFirst + strMarker.Length, xary.Length - (nFirst + strMarker.Length))

        replaceString = xstrm.ToArray
    End Function

    ''' <summary>
    ''' Rewrites the form ID stored in a file, in place. The whole file is read into memory, then
    ''' reopened with Create, which truncates it. From that point until the write, the content
    ''' exists only in the buffer.
    ''' </summary>
    Public Sub AdjustFormID(ByVal xfilename As String, ByVal strFormID As String, ByVal strVersion As String)
        Dim strBuf As String
        Dim bytesToWrite As Byte()
        strBuf = ""
        Dim xfs As IO.FileStream
        Dim nLen As Integer
        xfs = IO.File.Open(xfilename, IO.FileMode.Open, IO.FileAccess.Read)
        nLen = xfs.Length
        ReDim bytesToWrite(nLen)
        xfs.Read(bytesToWrite, 0, nLen)
        xfs.Close()
        Try
            ' If the file cannot be reopened for writing, the method exits quietly and leaves the
            ' file untouched.
            xfs = IO.File.Open(xfilename, IO.FileMode.Create, IO.FileAccess.Write)
        Catch ex As Exception
            Exit Sub
        End Try
        Try
            Dim strOld As String
            strOld = findFormId(bytesToWrite, nLen, "FORMID")
            ' Both patterns are built from the same old ID, so the FORMID(...) text and the
            ' form_id value attribute end up holding the same new ID.
            bytesToWrite = replaceString(bytesToWrite, "FORMID(" & strOld & ")", "FORMID(" & GetFASFormID(strFormID, strVersion) & ")")
            bytesToWrite = replaceString(bytesToWrite, """form_id"" value=""" & strOld & """/>", """form_id"" value=""" & GetFASFormID(strFormID, strVersion) & """/>")
            xfs.Write(bytesToWrite, 0, bytesToWrite.Length)
        Catch ex As Exception
            ' Errors during replacement or writing are logged, and the file is still closed.
            Utils.DumpException(ex)
        End Try
        xfs.Close()
    End Sub

    ' =============================================================================================================================
    Public Sub CopyDLDAnnotations(ByRef xdoc As Acrobat.CAcroPDDoc, ByRef xform As MFForm)
        Dim i As Integer, j As Integer
        Dim xaxAnnot As Acrobat.CAcroPDAnnot
        Dim xaxPageOverlay As Acrobat.CAcroPDPage
        Dim xaxPage As Acrobat.CAcroPDPage
        Dim strContents As String

        ' Assumes the document holds each form page twice. For every page i, page i + PageCount is
        ' the overlay whose annotations are copied onto page i. In DLD annotations, the
        ' "fdk_blank" placeholder is replaced with the composed form ID. The overlay pages are not
        ' removed here.
        For i = 0 To xform.PageCount - 1
            xaxPageOverlay = xdoc.AcquirePage(i + xform.PageCount)
            xaxPage = xdoc.AcquirePage(i)
            ' The counter starts at the page's existing annotation count and grows by one per
            ' copy, so each copied annotation is inserted at index m_nNumAnnot - 1.
            m_nNumAnnot = xaxPage.GetNumAnnots
            For j = 0 To xaxPageOverlay.GetNumAnnots - 1
                xaxAnnot = xaxPageOverlay.GetAnnot(j)
                If (xaxAnnot.GetSubtype = "HWEP_DLDAnnot") Then
                    strContents = xaxAnnot.GetContents
                    strContents = strContents.Replace("fdk_blank", GetFASFormID(xform.FormID, xform.Version))
                    xaxAnnot.SetContents(strContents)
                End If
                Globals.LogLine("page " & i & ", annotation " & j & " (" & xaxAnnot.GetSubtype & ") " & xaxAnnot.GetTitle)
                xaxPage.AddAnnot(m_nNumAnnot - 1, xaxAnnot)
                m_nNumAnnot = m_nNumAnnot + 1
            Next
        Next
    End Sub

    '=============================================================================================================================
    Public Sub AddDLDAnnotations(ByRef xdoc As Acrobat.CAcroPDDoc, ByRef xform As MFForm)
        Dim i As Integer
        Dim xaxPage As Acrobat.CAcroPDPage
        ' Adds annotations page by page: print info on the first page, a traceability code on
        ' every page, a magic box on the last page, and a drawing area on every page. For example,
        ' with 2 pages, page 0 gets print info, traceability and a drawing area, while page 1 gets
        ' traceability, a magic box and a drawing area. The counter is bumped after each add to
        ' keep the insertion index in step.
        For i = 0 To xdoc.GetNumPages - 1
            xaxPage = xdoc.AcquirePage(i)
            m_nNumAnnot = xaxPage.GetNumAnnots
            If (i = 0) Then
                ' put the print info on page 1
                AddDLDPrintInfo(xaxPage, xform.PageCount, xform.FormID, xform.Version)
                m_nNumAnnot = m_nNumAnnot + 1
            End If
            ' put the traceability code on each page
            AddTraceabilityCode(xaxPage)
            m_nNumAnnot = m_nNumAnnot + 1
            If (i = xdoc.GetNumPages - 1) Then
                ' put the magic box code on the last page
                AddMagicBox(xaxPage)
                m_nNumAnnot = m_nNumAnnot + 1
            End If
            AddDrawingArea(xaxPage, i)
            m_nNumAnnot = m_nNumAnnot + 1
        Next
        Return
    End Sub

    '=============================================================================================================================
    Private Sub AddDLDPrintInfo(ByRef xpage As Acrobat.CAcroPDPage, ByVal nPages As Integer, ByVal strFormID As String, ByVal strVersion As String)
        Dim i As Integer, ann As Acrobat.CAcroPDAnnot
        Dim strContents As String
        ' Builds an XML-like description between start and end markers, with one FormPage per form
        ' page. The last page gets two DrawingArea entries, and the others get one. For example,
        ' nPages = 2 yields two FormPage elements, the second holding two DrawingArea entries.
        strContents = "[HP-POD-PRINTINFO-START]"
        strContents &= "<Document DLDVersionNumber=""0"" "
        strContents &= "DLDSubVersionNumber=""1"" "
        strContents &= "DLDPrintableVersionNumber=""0.1"" "
        strContents &= "NumberOfForms=""1"">"
        strContents &= "<Form numberOfPages="""
        ' With &, the integer is appended as its decimal text.
        strContents &= nPages
        strContents &= """ formID=""" & GetFASFormID(strFormID, strVersion) & """ userdata=""NotUsed"" "
        strContents &= "formInstanceID="""" templateID=""POD Template V1"" local=""0"" standardSize=""Letter"" "
        strContents &= "pagesizeheight=""0"" pagesizewidth=""0"">"
        For i = 0 To nPages - 1
            strContents &= "<FormPage pageOrientation=""Portrait"" tcX=""0"" tcY=""573"" initialXMargin=""0"" initialYMargin=""0"">"
            If i = nPages - 1 Then
                strContents &= "<DrawingArea patternX=""1402"" patternY=""1165"" pageX=""621"" pageY=""837"" width=""82"" height=""82"" layer=""1"" IsaMagicBox=""0""/>"
                strContents &= "<DrawingArea patternX=""784"" patternY=""331"" pageX=""3"" pageY=""3"" width=""726"" height=""942"" layer=""1"" IsaMagicBox=""0""/>"
            Else
                strContents &= "<DrawingArea patternX=""35"" patternY=""35"" pageX=""3"" pageY=""3"" width=""726"" height=""942"" layer=""1"" IsaMagicBox=""0""/>"
            End If
            strContents &= "</FormPage>"
        Next i
        strContents &= "</Form></Document>"
        strContents &= "[HP-POD-PRINTINFO-END]"
        Dim xaxRect As Acrobat.CAcroRect
        ' The rectangle is created through the Acrobat COM ProgID, and its coordinates are in PDF
        ' points.
        xaxRect = CreateObject("AcroExch.Rect")
        xaxRect.Left = 583
        xaxRect.bottom = 311
        xaxRect.right = 585
        xaxRect.Top = 396

        ' Index -1 is used here instead of the counter. The caller still increments m_nNumAnnot
        ' afterwards.
        ann = xpage.AddNewAnnot(-1, "FreeText", xaxRect)
        ann.SetTitle("DPPPrintInfo")
        ann.SetContents(strContents)

        Return
    End Sub

    '=============================================================================================================================
    Private Sub AddDrawingArea(ByRef xpage As Acrobat.CAcroPDPage, ByVal nPageNum As Integer)
        Dim strContents As String
        Dim ann As Acrobat.CAcroPDAnnot
        Dim xaxRect As Acrobat.CAcroRect
        xaxRect = CreateObject("AcroExch.Rect")

        xaxRect.Left = 0
        xaxRect.bottom = 0
        ' The rectangle covers a full 612×792-point page, which is the US Letter size named in the
        ' print info.
        xaxRect.right = 612
        xaxRect.Top = 792
        ann = xpage.AddNewAnnot(m_nNumAnnot - 1, "HWEP_DLDAnnot", xaxRect)
        ' The title records the zero-based page number, for example "p0" on the first page.
        ann.SetTitle("p" & nPageNum)
        strContents = ""
        ann.SetContents(strContents)
    End Sub

    '=============================================================================================================================
    Private Sub AddTraceabilityCode(ByRef xpage As Acrobat.CAcroPDPage)
        Dim strContents As String
        Dim ann As Acrobat.CAcroPDAnnot
        Dim xaxRect As Acrobat.CAcroRect
        xaxRect = CreateObject("AcroExch.Rect")
        ' Uses the same rectangle as the print info annotation, but with the DLD subtype and no
        ' title.
        xaxRect.Left = 583
        xaxRect.bottom = 311
        xaxRect.right = 585
        xaxRect.Top = 396
        ann = xpage.AddNewAnnot(m_nNumAnnot - 1, "HWEP_DLDAnnot", xaxRect)
        strContents = ""
        ann.SetContents(strContents)
    End Sub

    '=============================================================================================================================
    Private Sub AddMagicBox(ByRef xpage As Acrobat.CAcroPDPage)
        Dim strContents As String
        Dim ann As Acrobat.CAcroPDAnnot
        Dim xaxRect As Acrobat.CAcroRect
        xaxRect = CreateObject("AcroExch.Rect")

        ' A 28×28-point square near the bottom-right corner of the last page.
        xaxRect.Left = 542
        xaxRect.bottom = 42
        xaxRect.right = 570
        xaxRect.Top = 70
        ann = xpage.AddNewAnnot(m_nNumAnnot - 1, "HWEP_DLDAnnot", xaxRect)
        strContents = ""
        ann.SetContents(strContents)
    End Sub


    ' ===================================================================================================================
    Public Function UploadToMOD5(ByVal strMFServer As String, ByVal strMFServerPort As String, ByVal strMFT As String, ByVal strPDF As String, ByVal strFormID As String, ByVal strVersion As String) As Boolean
        Dim strFASFormID As String
        Dim mf As New FormManager(strMFServer, strMFServerPort)
        Dim bPDF() As Byte
        Dim bMFT() As Byte
        Dim base64EncodedPDF As String
        Dim base64EncodedMFT As String

        ' The composed ID is the key under which both the PDF and the template are uploaded.
        strFASFormID = GetFASFormID(strFormID, strVersion)

        bPDF = ReadFile(strPDF)
        bMFT = ReadFile(strMFT)

        'Convert to base64 encoded string
        base64EncodedPDF = Convert.ToBase64String(bPDF)
        base64EncodedMFT = Convert.ToBase64String(bMFT)

        Try
            'Upload form to HP Form Services Gateway Server
            mf.UploadFormAndPDF(strFASFormID, base64EncodedPDF, base64EncodedMFT)
        Catch exp As System.Net.WebException
            Dim myStreamReader As System.IO.StreamReader
            Utils.DumpException(exp)
            If exp.Response IsNot Nothing Then
                myStreamReader = New System.IO.StreamReader(exp.Response.GetResponseStream)
                Dim strMyMessage As String = myStreamReader.ReadToEnd
            End If
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("FASErr_FASUploadFailed"), Globals.rm.GetBrandedString("ProductFamily"), "", exp.Message), MsgBoxStyle.OkOnly)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Uploads only the template file, sending the form ID exactly as passed rather than the
    ''' composed form. Every caught exception ends in a message and a False result.
    ''' </summary>
    Public Function UploadToNOS5(ByVal strMFServer As String, ByVal strMFServerPort As String, ByVal strMFT As String, ByVal strFormID As String, ByVal strVersion As String) As Boolean
        Dim mf As New FormManager(strMFServer, strMFServerPort)
        Dim bMFT() As Byte
        Dim base64EncodedMFT As String

        bMFT = ReadFile(strMFT)

        'Convert to base64 encoded string
        base64EncodedMFT = Convert.ToBase64String(bMFT)

        Try
            'Upload form to HP Form Services Gateway Server
            mf.UploadForm(strFormID, base64EncodedMFT, True)
        Catch exp As System.Net.WebException
            Dim myStreamReader As System.IO.StreamReader
            Utils.DumpException(exp)
            ' Assigning the WebResponse straight to an HttpWebResponse compiles because Option
            ' Strict is Off, which allows implicit narrowing.
            Dim resp As HttpWebResponse = exp.Response()
            If Not resp Is Nothing Then
                ' For a status of OK, the error body is read and control falls through to the
                ' common message below. Any other status shows the message and returns at once.
                If resp.StatusCode = HttpStatusCode.OK Then
                    If Not exp.Response Is Nothing Then
                        myStreamReader = New System.IO.StreamReader(exp.Response.GetResponseStream)
                        Dim strMyMessage As String = myStreamReader.ReadToEnd
                    End If
                Else
                    Globals.MFDMsgBox(String.Format(Globals.rm.GetString("FASErr_FASUploadFailed"), Globals.rm.GetBrandedString("ProductFamily"), strMFServer & ":" & strMFServerPort.ToString, exp.Message), MsgBoxStyle.OkOnly)
                    Return False
                End If
            End If
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("FASErr_FASUploadFailed"), Globals.rm.GetBrandedString("ProductFamily"), strMFServer & ":" & strMFServerPort.ToString, exp.Message), MsgBoxStyle.OkOnly)
            Return False
        Catch exp As Exception
            Utils.DumpException(exp)
            Globals.MFDMsgBox(String.Format(Globals.rm.GetString("FASErr_FASUploadFailed"), Globals.rm.GetBrandedString("ProductFamily"), strMFServer & ":" & strMFServerPort.ToString, exp.Message), MsgBoxStyle.OkOnly)
            Return False
        End Try
        Return True
    End Function

End Class
