' Holds one file attachment as metadata plus its raw bytes. LoadData fills the object from a file
' on disk: it assigns a new GUID as ID, reads every byte into Data and records the path, last
' write time and file name. It takes the MIME type from the "Content Type" value registered under
' HKEY_CLASSES_ROOT for the file's extension. WriteXML then emits an ATTACHMENT_DATA element whose
' attributes carry the metadata and whose text is the Base64 form of the bytes. Location and
' Internal are held but not written by WriteXML.
Imports System.Text.RegularExpressions

<Serializable()> Public Class MFAttachmentData
    Private m_strID As String
    Private m_strName As String
    Private m_strMIMEType As String
    Private m_strOriginalFilename As String
    Private m_strUser As String
    Private m_strLocation As String

    Private m_xModifiedDate As DateTime
    Private m_bLocked As Boolean = False
    Private m_bInternal As Boolean = False
    Private m_bData() As Byte

    Public Property ID() As String
        Get
            Return m_strID
        End Get
        Set(ByVal Value As String)
            m_strID = Value
        End Set
    End Property
    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property
    Public Property MIMEType() As String
        Get
            Return m_strMIMEType
        End Get
        Set(ByVal Value As String)
            m_strMIMEType = Value
        End Set
    End Property
    Public Property OriginalFilename() As String
        Get
            Return m_strOriginalFilename
        End Get
        Set(ByVal Value As String)
            m_strOriginalFilename = Value
        End Set
    End Property
    Public Property User() As String
        Get
            Return m_strUser
        End Get
        Set(ByVal Value As String)
            m_strUser = Value
        End Set
    End Property
    Public Property Location() As String
        Get
            Return m_strLocation
        End Get
        Set(ByVal Value As String)
            m_strLocation = Value
        End Set
    End Property
    Public Property ModifiedDate() As DateTime
        Get
            Return m_xModifiedDate
        End Get
        Set(ByVal Value As DateTime)
            m_xModifiedDate = Value
        End Set
    End Property
    Public Property Locked() As Boolean
        Get
            Return m_bLocked
        End Get
        Set(ByVal Value As Boolean)
            m_bLocked = Value
        End Set
    End Property
    Public Property Internal() As Boolean
        Get
            Return m_bInternal
        End Get
        Set(ByVal Value As Boolean)
            m_bInternal = Value
        End Set
    End Property
    Public Property Data() As Byte()
        Get
            Return m_bData
        End Get
        Set(ByVal Value As Byte())
            m_bData = Value
        End Set
    End Property

    Public Function LoadData(ByVal filename As String) As Boolean
        ' The ID is replaced before the read is attempted, so even a failed load leaves the object
        ' with a new ID.
        m_strID = System.Guid.NewGuid.ToString()

        Dim fstream As System.IO.FileStream = Nothing

        Try
            fstream = New System.IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read)
            ' Length is narrowed to Integer, so a file too large for Integer raises an overflow,
            ' which the Catch turns into False. An empty file gives an empty array.
            Dim len As Integer = fstream.Length

            ReDim m_bData(0 To len - 1)
            fstream.Read(m_bData, 0, len)
            fstream.Close()
        Catch
            If Not (fstream Is Nothing) Then fstream.Close()
            Return False
        End Try

        ' save the directory in the registry
        RegMgr.WriteDir("OpenAttachment", filename)

        ' Metadata is recorded only after the bytes were read successfully.
        m_xModifiedDate = IO.File.GetLastWriteTime(filename)
        m_strLocation = filename
        ' Strips everything up to the last backslash or slash. For example, "C:\docs\a.pdf" becomes
        ' "a.pdf".
        m_strOriginalFilename = Regex.Replace(filename, ".+[\\/]", "")
        m_strName = m_strOriginalFilename

        'get mimetype
        Dim xKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
        ' The extension keeps its dot (".pdf"), which is the key name looked up under
        ' HKEY_CLASSES_ROOT. A filename with no extension gives an empty string and no
        ' lookup is made.
        Dim strFilext As String = IO.Path.GetExtension(filename)

        ' If the extension has no key under HKEY_CLASSES_ROOT, OpenSubKey yields Nothing and
        ' MIMEType keeps whatever value it had before.
        If strFilext <> "" Then xKey = xKey.OpenSubKey(strFilext) Else xKey = Nothing
        If Not (xKey Is Nothing) Then
            ' A key without a "Content Type" value yields Nothing, so MIMEType can end up Nothing.
            m_strMIMEType = xKey.GetValue("Content Type")
            xKey.Close()
        End If


        Return True
    End Function
    Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter)
        ' Enter it into the stream
        xfile.WriteStartElement("ATTACHMENT_DATA")
        xfile.WriteAttributeString("ID", m_strID)
        xfile.WriteAttributeString("NAME", m_strName)
        xfile.WriteAttributeString("MIME_TYPE", m_strMIMEType)
        xfile.WriteAttributeString("ORIGINAL_FILENAME", m_strOriginalFilename)
        xfile.WriteAttributeString("USER", m_strUser)

        'Write long of modified date
        Dim xorigin As New DateTime(1970, 1, 1, 0, 0, 0, 0)
        ' Ticks count 100-nanosecond units, so dividing the difference by 10,000,000 gives whole
        ' seconds after xorigin. A ModifiedDate one day after xorigin differs by 864,000,000,000
        ' ticks, which gives 86400. The division is floating-point, and assigning it to Long
        ' rounds the result.
        Dim lngTime As Long = (m_xModifiedDate.Ticks - xorigin.Ticks) / 10000000
        xfile.WriteAttributeString("TIMESTAMP", lngTime)
        If m_bLocked Then
            xfile.WriteAttributeString("LOCKED", "YES")
        Else
            xfile.WriteAttributeString("LOCKED", "NO")
        End If

        ' Write the string 
        If Not (m_bData Is Nothing) Then
            Dim strBase64EncodedString As String = Convert.ToBase64String(m_bData)
            xfile.WriteString(strBase64EncodedString)
        End If

        ' End the element
        xfile.WriteEndElement()
    End Sub
End Class
