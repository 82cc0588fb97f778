''' <summary>
''' Holds one named custom lexicon (a word list, a regular expression or a byte resource) and writes
''' it into an open XML writer. WriteXML emits one CUSTOM_LEXICON element whose TYPE attribute and
''' text body follow LexType, with both text kinds taking their body from the Wordlist string.
''' </summary>
<Serializable()> Public Class MFCustomLexicon

    Private m_strName As String
    ''' <summary>
    ''' New instances start as Wordlist, so WriteXML writes TYPE="WORDLIST" until LexType is
    ''' changed.
    ''' </summary>
    Private m_xType As CustomLexiconType = CustomLexiconType.Wordlist
    Private m_baResource As Byte()
    Private m_strWordlist As String

    Public Enum CustomLexiconType
        Wordlist = 0
        RegularExpression = 1
        Resource = 2
    End Enum

    Public Property Name() As String
        Set(ByVal value As String)
            m_strName = value
        End Set
        Get
            Return m_strName
        End Get
    End Property

    Public Property LexType() As CustomLexiconType
        Set(ByVal value As CustomLexiconType)
            m_xType = value
        End Set
        Get
            Return m_xType
        End Get
    End Property

    Public Property Wordlist() As String
        Set(ByVal value As String)
            m_strWordlist = value
        End Set
        Get
            Return m_strWordlist
        End Get
    End Property

    Public Property Resource() As Byte()
        Set(ByVal value As Byte())
            m_baResource = value
        End Set
        Get
            Return m_baResource
        End Get
    End Property


    Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter)
        xfile.WriteStartElement("CUSTOM_LEXICON")
        xfile.WriteAttributeString("NAME", m_strName)
        ' Resource matches no case here, so its element ends up with only the NAME attribute and
        ' no body.
        Select Case m_xType
            Case CustomLexiconType.Wordlist
                xfile.WriteAttributeString("TYPE", "WORDLIST")
                xfile.WriteString(m_strWordlist)
            Case CustomLexiconType.RegularExpression
                xfile.WriteAttributeString("TYPE", "REGEX")
                xfile.WriteString(m_strWordlist)
        End Select
        xfile.WriteEndElement()

    End Sub


End Class
