' Holds a named audio clip and its format. LoadData reads a whole file into Data and takes Name
' from the path. WriteXML emits an AUDIO_DATA element with NAME and FORMAT attributes and the
' Base64 bytes as text.
Imports System.Text.RegularExpressions

<Serializable()> Public Class MFAudioData
    Private m_strName As String = ""
    Private m_nFormat As FormatType = FormatType.Wav
    Private m_bData() As Byte
    Public Enum FormatType
        Wav
        MP3
    End Enum
    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value
        End Set
    End Property
    ''' <summary>
    ''' The enum is exposed as a String. The getter yields its number ("0" for Wav), and the setter
    ''' needs a numeric string, so "WAV" fails in CInt.
    ''' </summary>
    Public Property Format() As String
        Get
            Return m_nFormat
        End Get
        Set(ByVal Value As String)
            m_nFormat = CInt(Value)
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
        Dim fstream As System.IO.FileStream = Nothing

        Try
            fstream = New System.IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read)
            Dim len As Integer = fstream.Length

            ReDim m_bData(0 To len - 1)
            fstream.Read(m_bData, 0, len)
            fstream.Close()
        Catch
            If fstream IsNot Nothing Then fstream.Close()
            Return False
        End Try

        ' save the directory in the registry
        RegMgr.WriteDir("OpenAudio", filename)

        ' Only backslashes are stripped. "C:\a\b.wav" gives "b.wav", but a forward-slash path
        ' keeps its directories.
        m_strName = Regex.Replace(filename, ".+\\", "")

        Return True
    End Function
    Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter)
        ' Enter it into the stream
        xfile.WriteStartElement("AUDIO_DATA")

        ' Write attributes (properties) 
        xfile.WriteAttributeString("NAME", m_strName)

        ' Any format other than Wav is written as MP3.
        If m_nFormat = FormatType.Wav Then
            xfile.WriteAttributeString("FORMAT", "WAV")
        Else
            xfile.WriteAttributeString("FORMAT", "MP3")
        End If

        ' Write the string 
        Dim strBase64EncodedString As String = Convert.ToBase64String(m_bData)
        xfile.WriteString(strBase64EncodedString)

        ' End the element
        xfile.WriteEndElement()
    End Sub
End Class
