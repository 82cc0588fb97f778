''' <summary>Represents an individual output field in the form data capture settings.</summary>
<Serializable()> _
Public Class MFDatamap
    Private m_nSeqNum As Integer = -1
    Private m_strMiField As String = ""
    Private m_strCustField As String = ""
    Private m_nType As DMType = DMType.Memo
    Private m_nSize As Integer = 0
    Private m_strValue As String = ""
    Private m_strGroupID As String = ""
    Private m_bUnique As Boolean = False


    ''' <summary>Type of datapath field.</summary>
    Enum DMType
        Int = 0 'int = 0
        Bit = 1 'bit = 1
        Text = 2 'varchar = 2
        Memo = 3 'memo = 3
    End Enum

    ''' <summary>Sequence number of this field. Used here because we sort by arraylist.</summary>
    Public Property SeqNum() As Integer
        Get
            Return CInt(m_nSeqNum)
        End Get
        Set(ByVal Value As Integer)
            m_nSeqNum = Value
        End Set
    End Property


    ''' <summary>Mi field that is being mapped.</summary>
    Public Property MiField() As String
        Get
            Return m_strMiField
        End Get
        Set(ByVal Value As String)
            m_strMiField = Value
        End Set
    End Property

    ''' <summary>Custom field that is being mapped to.</summary>
    Public Property CustField() As String
        Get
            Return m_strCustField
        End Get
        Set(ByVal Value As String)
            m_strCustField = Value
        End Set
    End Property


    ''' <summary>Type of this datamap.</summary>
    Public Property Type() As DMType
        Get
            Return CType(m_nType, DMType)
        End Get
        Set(ByVal Value As DMType)
            m_nType = Value
        End Set
    End Property

    ''' <summary>Size of this datamap if applicable.</summary>
    Public Property Size() As Integer
        Get
            Return CInt(m_nSize)
        End Get
        Set(ByVal Value As Integer)
            m_nSize = Value
        End Set
    End Property


    ''' <summary>Value of this datamap if applicable.</summary>
    Public Property Value() As String
        Get
            Return m_strValue
        End Get
        Set(ByVal Value As String)
            m_strValue = Value
        End Set
    End Property

    ''' <summary>GroupID of this datamap if it is part of a grid.</summary>
    Public Property GroupID() As String
        Get
            Return m_strGroupID
        End Get
        Set(ByVal Value As String)
            m_strGroupID = Value
        End Set
    End Property

    ''' <summary>Whether or not the field is unique.</summary>
    Public Property Unique() As Boolean
        Get
            Return CBool(m_bUnique)
        End Get
        Set(ByVal Value As Boolean)
            m_bUnique = Value
        End Set
    End Property


    ''' <summary>Write it.</summary>
    Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter)
        'Writes XML for this datamap to xfile the XmlTextWriter
        xfile.WriteStartElement("DATAMAP")
        xfile.WriteAttributeString("SEQ_NUM", CStr(m_nSeqNum))
        xfile.WriteAttributeString("MI_FIELD", m_strMiField)
        xfile.WriteAttributeString("CUST_FIELD", m_strCustField)
        If m_nType = DMType.Int Then
            xfile.WriteAttributeString("TYPE", "INTEGER")
        ElseIf m_nType = DMType.Bit Then
            xfile.WriteAttributeString("TYPE", "BIT")
        ElseIf m_nType = DMType.Text Then
            xfile.WriteAttributeString("TYPE", "TEXT")
        End If
        If m_nType = DMType.Text Then
            If m_nSize > 0 Then xfile.WriteAttributeString("SIZE", CStr(m_nSize))
        End If
        If m_strValue <> "" Then xfile.WriteAttributeString("VALUE", m_strValue)
        If m_strGroupID <> "" Then xfile.WriteAttributeString("GROUP_ID", m_strGroupID)
        If m_bUnique Then
            xfile.WriteAttributeString("UNIQUE", "YES")
        Else
            xfile.WriteAttributeString("UNIQUE", "NO")
        End If
        xfile.WriteEndElement()
    End Sub

End Class
