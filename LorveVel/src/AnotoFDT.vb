Imports System.Text.RegularExpressions

''' <summary>
''' Imports pattern address ranges: a PAD file (XML with one page element per address,
''' a.b.c.d) or an address list (OAL, one range "a.b.c.d" or "a.b.c.d-e" per line).
''' </summary>
Public Class AnotoFDT
    ''' <summary>
    ''' The pattern is not anchored, so it finds the first address anywhere in a line. Groups 1 to 4
    ''' hold the four numbers, and group 5 holds the optional end after "-" and fails when it is
    ''' absent.
    ''' </summary>
    Private Shared ReadOnly m_rxAddress As New Regex("(\d+)\.(\d+)\.(\d+)\.(\d+)(?:-(\d+))?")

    ''' <summary>
    ''' On success, the begin octets come from the first page element and the end octets from the
    ''' last one, in file order. On any failure it returns False with strErrMsg set, before xinfo is
    ''' written.
    ''' </summary>
    Public Shared Function ImportPADFile(ByVal strFile As String, ByVal nPages As Integer, ByRef xinfo As MFAnotoInfo, ByRef strErrMsg As String) As Boolean
        Dim strPad As String
        Try
            strPad = System.IO.File.ReadAllText(strFile)
        Catch ex As Exception
            strErrMsg = ex.Message
            Return False
        End Try
        Dim oPages As MatchCollection = Regex.Matches(strPad, "<page\s+address=""(\d+\.\d+\.\d+\.\d+)""")
        ' OrElse tests nPages < 1 before the Mod, so a zero page count cannot reach Mod. For
        ' example, 12 addresses fit 3 pages, but 10 addresses do not.
        If oPages.Count = 0 OrElse nPages < 1 OrElse oPages.Count Mod nPages <> 0 Then
            strErrMsg = "The pad file holds " & oPages.Count & " page addresses, which does not fit a form of " & nPages & " pages."
            Return False
        End If
        Dim oFirst As Match = m_rxAddress.Match(oPages(0).Groups(1).Value)
        Dim oLast As Match = m_rxAddress.Match(oPages(oPages.Count - 1).Groups(1).Value)
        xinfo.BeginOct1 = CInt(oFirst.Groups(1).Value) : xinfo.BeginOct2 = CInt(oFirst.Groups(2).Value)
        xinfo.BeginOct3 = CInt(oFirst.Groups(3).Value) : xinfo.BeginOct4 = CInt(oFirst.Groups(4).Value)
        xinfo.EndOct1 = CInt(oLast.Groups(1).Value) : xinfo.EndOct2 = CInt(oLast.Groups(2).Value)
        xinfo.EndOct3 = CInt(oLast.Groups(3).Value) : xinfo.EndOct4 = CInt(oLast.Groups(4).Value)
        ' For example, 12 addresses with nPages = 3 give 4 instances.
        xinfo.Instances = oPages.Count \ nPages
        xinfo.PadData = strPad
        Return True
    End Function

    ''' <summary>
    ''' Each line with an address adds one entry to the caller's list, which must already exist.
    ''' Lines without an address are skipped. Only the fourth octet can span a range, since octets 1
    ''' to 3 are copied to the end.
    ''' </summary>
    Public Shared Function ImportOALFile(ByVal strFile As String, ByVal nPages As Integer, ByRef xinfos As List(Of MFAnotoInfo), ByRef strErrMsg As String) As Boolean
        Dim strLines() As String
        Try
            strLines = System.IO.File.ReadAllLines(strFile)
        Catch ex As Exception
            strErrMsg = ex.Message
            Return False
        End Try
        For Each strLine As String In strLines
            Dim m As Match = m_rxAddress.Match(strLine)
            If Not m.Success Then Continue For
            Dim xinfo As New MFAnotoInfo
            xinfo.BeginOct1 = CInt(m.Groups(1).Value) : xinfo.EndOct1 = xinfo.BeginOct1
            xinfo.BeginOct2 = CInt(m.Groups(2).Value) : xinfo.EndOct2 = xinfo.BeginOct2
            xinfo.BeginOct3 = CInt(m.Groups(3).Value) : xinfo.EndOct3 = xinfo.BeginOct3
            xinfo.BeginOct4 = CInt(m.Groups(4).Value)
            ' A number too large for Integer makes CInt throw, and nothing here catches it.
            xinfo.EndOct4 = If(m.Groups(5).Success, CInt(m.Groups(5).Value), xinfo.BeginOct4)
            xinfo.Instances = Math.Max(1, (xinfo.EndOct4 - xinfo.BeginOct4 + 1) \ Math.Max(1, nPages))
            xinfos.Add(xinfo)
        Next
        If xinfos.Count = 0 Then
            strErrMsg = "The address list holds no page address."
            Return False
        End If
        Return True
    End Function
End Class
