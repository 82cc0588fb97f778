' Two serializable data classes that write themselves as elements into a caller's XmlTextWriter.
' MFExtensionData reads a whole file into memory through LoadData, keeping its name, folder and
' last write time, and WriteXML emits the bytes as base64 text. MFFeedback holds the settings for
' one feedback action, and its WriteXML writes the common attributes plus only those that suit the
' selected FeedbackType. Neither WriteXML opens or closes the document around its element, so the
' caller must have the writer positioned where the element belongs.
Option Explicit On

<Serializable()> Public Class MFExtensionData

  Private m_strName As String = ""
  ''' <summary>
  ''' Stays Nothing until LoadData succeeds or Data is set, and WriteXML then writes an empty
  ''' element.
  ''' </summary>
  Private m_bData() As Byte
  Private m_strLocation As String
  Private m_xModifiedDate As DateTime

  Public Property Name() As String
    Get
      Name = m_strName
    End Get
    Set(ByVal Value As String)
      m_strName = Value
    End Set
  End Property

  Public Property Data() As Byte()
    Get
      Data = m_bData
    End Get
    Set(ByVal Value() As Byte)
      m_bData = Value
    End Set
  End Property

  Public Property Location() As String
    Get
      Location = m_strLocation
    End Get
    Set(ByVal Value As String)
      m_strLocation = Value
    End Set
  End Property

  Public Property ModifiedDate() As DateTime
    Get
      ModifiedDate = m_xModifiedDate
    End Get
    Set(ByVal Value As DateTime)
      m_xModifiedDate = Value
    End Set
  End Property

  ''' <summary>
  ''' Returns False on any exception while opening or reading, leaving name, folder and date as they
  ''' were, though the buffer may already have been resized. RegMgr.WriteDir and the metadata
  ''' updates run only after the stream is closed on success.
  ''' </summary>
  Public Function LoadData(ByVal filename As String) As Boolean
    Dim size As Int32
    Dim hFile As System.IO.FileStream = Nothing

    Try
      hFile = New IO.FileStream(filename, IO.FileMode.Open, IO.FileAccess.Read)

      ' Length is a Long narrowed into Int32, so a file too large for it throws inside the Try and
      ' yields False.
      size = hFile.Length
      ' ReDim takes the upper bound, so a 10 byte file gives indices 0 to 9, and an empty file
      ' gives ReDim(-1), a zero length array.
      ReDim m_bData(size - 1)
      hFile.Read(m_bData, 0, size)
      hFile.Close()
    Catch
      If hFile IsNot Nothing Then hFile.Close()
      Return False
    End Try

    RegMgr.WriteDir("OpenExtension", filename)

    m_xModifiedDate = System.IO.File.GetLastWriteTime(filename)
    m_strLocation = filename
    ' Keeps the trailing backslash or slash, so "C:\a\b.txt" gives "C:\a\". With neither,
    ' LastIndexOfAny is -1 and the folder is empty.
    m_strLocation = m_strLocation.Substring(0, m_strLocation.LastIndexOfAny("\/".ToCharArray()) + 1)
    ' The greedy match strips everything through the last backslash or slash, so "C:\a\b.txt"
    ' gives "b.txt". A name with neither stays whole.
    m_strName = System.Text.RegularExpressions.Regex.Replace(filename, ".+[\\/]", "")

    Return True
  End Function

  Public Sub WriteXML(ByVal xfile As Xml.XmlTextWriter)
    Dim strBase64 As String

    ' NAME is the file name alone, without the folder, and is empty if nothing was ever loaded.
    xfile.WriteStartElement("EXTENSION_DATA")
    xfile.WriteAttributeString("NAME", m_strName)

    If m_bData IsNot Nothing Then
      ' Base64 turns every 3 bytes into 4 characters with padding, so 10 bytes become 16
      ' characters.
      strBase64 = Convert.ToBase64String(m_bData)
      xfile.WriteString(strBase64)
    End If

    xfile.WriteEndElement()
  End Sub

End Class

''' <summary>
''' Each Type value selects which optional settings WriteXML writes; the rest are kept but not
''' saved.
''' </summary>
<Serializable()> Public Class MFFeedback
  Public Enum FeedbackType
    Dialog
    LEDFlash
    ScreenFlash
    Beep
    SysBeep
    Wave
    Speech
  End Enum
  Public Enum SpeakAsType
    Characters
    Words
  End Enum

  Private m_strName As String = "New Feedback"
  Private m_strDescription As String = ""
  Private m_nType As FeedbackType = FeedbackType.Dialog
  Private m_strText As String = ""
  Private m_cColor As System.Drawing.Color = System.Drawing.Color.White
  Private m_nNum As Integer = 1
  Private m_nDuration As Integer = 1000
  Private m_nInterval As Integer = 1000
  Private m_nFrequency As Integer = 15000
  Private m_bTabletDismissable As Boolean = True
  Private m_nAutoDismiss As Integer = 5000
  Private m_strAudioDataName As String = ""
  Private m_nSpeakAs As SpeakAsType = SpeakAsType.Characters
  ''' <summary>
  ''' Filled by the constructor in the same order as FeedbackType, so an enum value used as an index
  ''' gives its tag, as Beep (3) gives "BEEP". A new enum member needs its string added at the
  ''' matching position.
  ''' </summary>
  Private m_aryTypeStrings As ArrayList = New ArrayList

  Public Property Name() As String
    Get
      Name = m_strName
    End Get
    Set(ByVal Value As String)
      m_strName = Value
    End Set
  End Property

  Public Property Description() As String
    Get
      Description = m_strDescription
    End Get
    Set(ByVal Value As String)
      m_strDescription = Value
    End Set
  End Property

  Public Property Type() As FeedbackType
    Get
      Type = m_nType
    End Get
    Set(ByVal Value As FeedbackType)
      m_nType = Value
    End Set
  End Property

  Public Property Text() As String
    Get
      Text = m_strText
    End Get
    Set(ByVal Value As String)
      m_strText = Value
    End Set
  End Property

  ''' <summary>
  ''' Exposed as a signed ARGB integer, so the default White reads as -1 and setting -1 restores it.
  ''' </summary>
  Public Property Color() As Integer
    Get
      Color = m_cColor.ToArgb
    End Get
    Set(ByVal Value As Integer)
      m_cColor = System.Drawing.Color.FromArgb(Value)
    End Set
  End Property

  Public Property Num() As Integer
    Get
      Num = m_nNum
    End Get
    Set(ByVal Value As Integer)
      m_nNum = Value
    End Set
  End Property

  Public Property Duration() As Integer
    Get
      Duration = m_nDuration
    End Get
    Set(ByVal Value As Integer)
      m_nDuration = Value
    End Set
  End Property

  Public Property Interval() As Integer
    Get
      Interval = m_nInterval
    End Get
    Set(ByVal Value As Integer)
      m_nInterval = Value
    End Set
  End Property

  Public Property Frequency() As Integer
    Get
      Frequency = m_nFrequency
    End Get
    Set(ByVal Value As Integer)
      m_nFrequency = Value
    End Set
  End Property

  Public Property TabletDismissable() As Boolean
    Get
      TabletDismissable = m_bTabletDismissable
    End Get
    Set(ByVal Value As Boolean)
      m_bTabletDismissable = Value
    End Set
  End Property

  Public Property AutoDismiss() As Integer
    Get
      AutoDismiss = m_nAutoDismiss
    End Get
    Set(ByVal Value As Integer)
      m_nAutoDismiss = Value
    End Set
  End Property

  Public Property AudioDataName() As String
    Get
      AudioDataName = m_strAudioDataName
    End Get
    Set(ByVal Value As String)
      m_strAudioDataName = Value
    End Set
  End Property

  Public Property SpeakAs() As SpeakAsType
    Get
      SpeakAs = m_nSpeakAs
    End Get
    Set(ByVal Value As SpeakAsType)
      m_nSpeakAs = Value
    End Set
  End Property

  Public Sub WriteXML(ByVal xfile As Xml.XmlTextWriter)
    xfile.WriteStartElement("FEEDBACK")
    xfile.WriteAttributeString("NAME", m_strName)
    xfile.WriteAttributeString("DESCRIPTION", m_strDescription)
    ' Relies on m_aryTypeStrings matching the enum order.
    xfile.WriteAttributeString("TYPE", m_aryTypeStrings(m_nType))
    xfile.WriteAttributeString("TEXT", m_strText)
    ' The integers are converted to strings implicitly, as "1000" for the default duration.
    xfile.WriteAttributeString("NUM", m_nNum)
    xfile.WriteAttributeString("DURATION", m_nDuration)
    xfile.WriteAttributeString("INTERVAL", m_nInterval)

    ' LEDFlash and SysBeep have no branch and get only the common attributes.
    If (m_nType = FeedbackType.ScreenFlash) Then
      ' Only red, green and blue are written and alpha is dropped, so White gives "255,255,255".
      xfile.WriteAttributeString("COLOR", m_cColor.R & "," & m_cColor.G & "," & m_cColor.B)
    End If

    If (m_nType = FeedbackType.Beep) Then
      xfile.WriteAttributeString("FREQUENCY", m_nFrequency)
    End If

    If (m_nType = FeedbackType.Dialog) Then
      ' Written as YES or NO rather than the Boolean text.
      If (m_bTabletDismissable = True) Then
        xfile.WriteAttributeString("TABLET_DISMISSABLE", "YES")
      Else
        xfile.WriteAttributeString("TABLET_DISMISSABLE", "NO")
      End If
      xfile.WriteAttributeString("AUTO_DISMISS", m_nAutoDismiss)
    End If

    If (m_nType = FeedbackType.Wave) Then
      xfile.WriteAttributeString("AUDIO_DATA_NAME", m_strAudioDataName)
    End If
    If (m_nType = FeedbackType.Speech) Then
      ' Any value other than Words is written as CHARACTERS.
      If (m_nSpeakAs = SpeakAsType.Words) Then
        xfile.WriteAttributeString("SPEAK_AS", "WORDS")
      Else
        xfile.WriteAttributeString("SPEAK_AS", "CHARACTERS")
      End If
    End If

    xfile.WriteEndElement()
  End Sub

  Public Sub New()
    m_aryTypeStrings.Clear()
    m_aryTypeStrings.Add("DIALOG")
    m_aryTypeStrings.Add("LEDFLASH")
    m_aryTypeStrings.Add("SCREENFLASH")
    m_aryTypeStrings.Add("BEEP")
    m_aryTypeStrings.Add("SYSBEEP")
    m_aryTypeStrings.Add("WAVE")
    m_aryTypeStrings.Add("SPEECH")
  End Sub

End Class
