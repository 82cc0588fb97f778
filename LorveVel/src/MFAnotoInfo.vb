' Holds the settings for a range of four-part dotted addresses: pad XML text, a license file path,
' begin and end values for each part, an instance count and two form-lock flags. The cache
' settings are Shared, so one value serves every instance. MakePadFile rewrites the page elements
' of a pad XML string so there is one page per fourth-part value from bo4 to eo4.
' GetFlushPatternPad uses the shared FlushPattern to choose an entry from a list and builds a
' one-page pad from it. UpdatePageChange derives Instances and EndOct4 from a page count.
Imports System.Text.RegularExpressions

<Serializable()> Public Class MFAnotoInfo
    Private m_strPadData As String = ""
    Private m_strLicenseFile As String = ""
    ''' <summary>
    ''' MakePadFile and UpdatePageChange work only on the fourth part of the range.
    ''' GetFlushPatternPad matches only on the first three end values.
    ''' </summary>
    Private m_nBeginOct1, m_nBeginOct2, m_nBeginOct3, m_nBeginOct4 As Integer

    Private m_nEndOct1, m_nEndOct2, m_nEndOct3, m_nEndOct4 As Integer

    ''' <summary>
    ''' Starts at 1. UpdatePageChange overwrites it with 256 integer-divided by the page count.
    ''' </summary>
    Private m_nInstances As Integer = 1
    Private m_bNotebookMode As Boolean = False

    Private m_FormLock_LockDelete As Boolean = False
    Private m_FormLock_LockEdit As Boolean = False

    ''' <summary>
    ''' Shared fields are not per-object state. Setting UseCache, CacheName or FlushPattern through
    ''' any instance changes the value for every instance and for GetFlushPatternPad. Being static,
    ''' they are also not part of a serialized instance.
    ''' </summary>
    Private Shared _bUseCache As Boolean = False
    Private Shared _strCacheName As String = ""
    Private Shared _strFlushPattern As String = ""

    Public Property PadData() As String
        Get
            Return m_strPadData
        End Get
        Set(ByVal Value As String)
            m_strPadData = Value
        End Set
    End Property
    Public Property LicenseFile() As String
        Get
            Return m_strLicenseFile
        End Get
        Set(ByVal Value As String)
            m_strLicenseFile = Value
        End Set
    End Property
    Public Property BeginOct1() As Integer
        Get
            Return m_nBeginOct1
        End Get
        Set(ByVal Value As Integer)
            m_nBeginOct1 = Value
        End Set
    End Property
    Public Property BeginOct2() As Integer
        Get
            Return m_nBeginOct2
        End Get
        Set(ByVal Value As Integer)
            m_nBeginOct2 = Value
        End Set
    End Property
    Public Property BeginOct3() As Integer
        Get
            Return m_nBeginOct3
        End Get
        Set(ByVal Value As Integer)
            m_nBeginOct3 = Value
        End Set
    End Property
    Public Property BeginOct4() As Integer
        Get
            Return m_nBeginOct4
        End Get
        Set(ByVal Value As Integer)
            m_nBeginOct4 = Value
        End Set
    End Property
    Public Property EndOct1() As Integer
        Get
            Return m_nEndOct1
        End Get
        Set(ByVal Value As Integer)
            m_nEndOct1 = Value
        End Set
    End Property
    Public Property EndOct2() As Integer
        Get
            Return m_nEndOct2
        End Get
        Set(ByVal Value As Integer)
            m_nEndOct2 = Value
        End Set
    End Property
    Public Property EndOct3() As Integer
        Get
            Return m_nEndOct3
        End Get
        Set(ByVal Value As Integer)
            m_nEndOct3 = Value
        End Set
    End Property
    Public Property EndOct4() As Integer
        Get
            Return m_nEndOct4
        End Get
        Set(ByVal Value As Integer)
            m_nEndOct4 = Value
        End Set
    End Property
    Public Property Instances() As Integer
        Get
            Return m_nInstances
        End Get
        Set(ByVal Value As Integer)
            m_nInstances = Value
        End Set
    End Property
    Public Property NotebookMode() As Integer
        Get
            Return m_bNotebookMode
        End Get
        Set(ByVal Value As Integer)
            m_bNotebookMode = Value
        End Set
    End Property
    Public Property UseCache() As Boolean
        Get
            Return _bUseCache
        End Get
        Set(ByVal Value As Boolean)
            _bUseCache = Value
        End Set
    End Property
    Public Property CacheName() As String
        Get
            Return _strCacheName
        End Get
        Set(ByVal Value As String)
            _strCacheName = Value
        End Set
    End Property
    Public Property FlushPattern() As String
        Get
            Return _strFlushPattern
        End Get
        Set(ByVal Value As String)
            _strFlushPattern = Value
        End Set
    End Property
    Public Property FormLock_LockEdit() As Boolean
        Get
            Return m_FormLock_LockEdit
        End Get
        Set(ByVal Value As Boolean)
            m_FormLock_LockEdit = Value
        End Set
    End Property
    Public Property FormLock_LockDelete() As Boolean
        Get
            Return m_FormLock_LockDelete
        End Get
        Set(ByVal Value As Boolean)
            m_FormLock_LockDelete = Value
        End Set
    End Property
    Public Shared Function GetFlushPatternPad(ByVal xary As ArrayList) As String
        Dim strFlushpatternPD As String = _strFlushPattern
        Dim nParts() As String = strFlushpatternPD.Split("."c)
        Dim xinfo As MFAnotoInfo
        For Each xinfo In xary
            With xinfo
                ' The first matching entry wins. Every list item must be an MFAnotoInfo or the
                ' loop's conversion fails. An empty list, or no match, returns "".
                If (xinfo.EndOct1 = CInt(nParts(0)) And xinfo.EndOct2 = CInt(nParts(1)) And xinfo.EndOct3 = CInt(nParts(2))) Then
                    Return MakePadFile(xinfo.PadData, CInt(nParts(0)), CInt(nParts(1)), CInt(nParts(2)), CInt(nParts(3)), CInt(nParts(3)))
                End If
            End With
        Next
        'If no pad found
        Return ""
    End Function
    Public Shared Function MakePadFile(ByVal strPadData As String, ByVal bo1 As Integer, ByVal bo2 As Integer, ByVal bo3 As Integer, ByVal bo4 As Integer, ByVal eo4 As Integer) As String
        Dim nPagesToMake, i As Integer
        Dim nPagesFound As Integer
        Dim strIncompleteFormPackage As String = ""
        Dim oColMatch As MatchCollection

        ' Singleline lets '.' span line breaks, and the lazy +? stops at the first "/page>", so
        ' each page element is its own match. strPadData must contain at least one such element
        ' because match 0 is read below.
        oColMatch = Regex.Matches(strPadData, "(<page\saddress.+?/page>)", RegexOptions.Singleline)
        nPagesFound = oColMatch.Count
        nPagesToMake = eo4 - bo4 + 1

        Dim j As Integer = bo4
        ' With nPagesFound fixed at 1, nRepeating equals nPagesToMake and only the first page
        ' element serves as a template. For bo4=4 and eo4=6, three copies are made with fourth
        ' parts 4, 5 and 6.
        nPagesFound = 1
        Dim nRepeating As Integer = CInt(nPagesToMake / Math.Min(nPagesFound, nPagesToMake))
        For i = 1 To nRepeating
            For n As Integer = 1 To nPagesFound
                Dim strPageXML As String = oColMatch(n - 1).Groups.Item(0).Value
                Dim oCurrMatch As Match = Regex.Match(strPageXML, "address=""([(\d|\*).]+)""", RegexOptions.Singleline)
                Dim strOldAddress As String = oCurrMatch.Groups.Item(1).Value
                ' The old address becomes a regex pattern in Regex.Replace, so '*' is escaped to
                ' match a literal asterisk in the template.
                strOldAddress = strOldAddress.Replace("*", "\*")
                Dim strNewAddress As String = bo1.ToString & "." & bo2.ToString & "." & bo3.ToString & "." & j.ToString
                If (j <= eo4) Then
                    ' Each copy is followed by CRLF and four spaces, so the generated pages sit on
                    ' separate indented lines.
                    Dim strNewPageXML As String = Regex.Replace(strPageXML, strOldAddress, strNewAddress) + vbCrLf & "    "
                    strIncompleteFormPackage += strNewPageXML
                End If
                j += 1
            Next
        Next

        ' The greedy .+ with Singleline runs from the first "<page " to the last "</page>". Every
        ' original page and anything between them is replaced by the generated block, while text
        ' before and after is kept.
        Dim strPadOut As String = Regex.Replace(strPadData, "<page\s.+</page>", strIncompleteFormPackage, RegexOptions.Singleline)
        Return strPadOut
    End Function
    Public Function UpdatePageChange(ByVal nPages As Integer) As Boolean
        ' Integer division, so nPages must not be zero. With nPages=3, Instances is 85 and EndOct4
        ' becomes BeginOct4 + 254. With nPages=4, Instances is 64 and EndOct4 is BeginOct4 + 255.
        Instances = 256 \ nPages
        EndOct4 = BeginOct4 + (nPages * Instances) - 1
    End Function
End Class
