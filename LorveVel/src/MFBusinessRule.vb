''' <summary>
''' Describes one business rule and serializes it. The rule's type decides which optional attributes
''' WriteXML adds to its BUSINESS_RULE element: EXTENSION_NAME for Extension, RESULT_FIELD for
''' Assignment and TextAssignment, and SOURCE_FIELD for TextAssignment. The TYPE text comes from a
''' string list built in the constructor in enum order, indexed by the enum's number. The entries in
''' Feedback are written as child elements after all attributes.
''' </summary>
<Serializable()> Public Class MFBusinessRule
    ''' <summary>
    ''' Defaults give a new client-side validation rule with an empty expression.
    ''' </summary>
    Private m_strName As String = "New Business Rule"
    Private m_strDescription As String = ""
    Private m_nScope As ScopeType = ScopeType.Client
    Private m_nType As BusinessRuleType = BusinessRuleType.Validation
    Private m_strExpression As String = ""
    Private m_strExtensionName As String = ""
    Private m_bNonCritical As Boolean = False
    Private m_strResultField As String = ""
    Private m_strSourceField As String = ""
    ''' <summary>
    ''' Positions must match BusinessRuleType's numbers. A new enum member needs its string added at
    ''' the same position in the constructor, or TYPE lookup goes out of range.
    ''' </summary>
    Private m_aryTypeStrings As New ArrayList
    ''' <summary>
    ''' Exposed read-only, but callers add to the list itself. Every item must be an MFFeedback or
    ''' the conversion in WriteXML fails.
    ''' </summary>
    Private m_aryFeedback As New ArrayList

    Public Enum BusinessRuleType
        Validation
        Assignment
        TextAssignment
        Extension
        Action
    End Enum
    Public Enum ScopeType
        Client
        Server
    End Enum

    Public Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal strValue As String)
            m_strName = strValue
        End Set
    End Property
    Public Property Description() As String
        Get
            Return m_strDescription
        End Get
        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property
    Public Property Scope() As ScopeType
        Get
            Return m_nScope
        End Get
        Set(ByVal Value As ScopeType)
            m_nScope = Value
        End Set
    End Property
    Public Property Type() As BusinessRuleType
        Get
            Return m_nType
        End Get
        Set(ByVal Value As BusinessRuleType)
            m_nType = Value
        End Set
    End Property
    Public Property Expression() As String
        Get
            Return m_strExpression
        End Get
        Set(ByVal strValue As String)
            m_strExpression = strValue
        End Set
    End Property
    Public Property ExtensionName() As String
        Get
            Return m_strExtensionName
        End Get
        Set(ByVal strValue As String)
            m_strExtensionName = strValue
        End Set
    End Property
    Public Property NonCritical() As Boolean
        Get
            Return m_bNonCritical
        End Get
        Set(ByVal Value As Boolean)
            m_bNonCritical = Value
        End Set
    End Property
    Public Property ResultField() As String
        Get
            Return m_strResultField
        End Get
        Set(ByVal Value As String)
            m_strResultField = Value
        End Set
    End Property
    Public Property SourceField() As String
        Get
            Return m_strSourceField
        End Get
        Set(ByVal Value As String)
            m_strSourceField = Value
        End Set
    End Property
    Public ReadOnly Property Feedback() As ArrayList
        Get
            Return m_aryFeedback
        End Get
    End Property
    Public Sub New()
        m_aryTypeStrings.Add("VALIDATION")
        m_aryTypeStrings.Add("ASSIGNMENT")
        m_aryTypeStrings.Add("TEXT_ASSIGNMENT")
        m_aryTypeStrings.Add("EXTENSION")
        m_aryTypeStrings.Add("ACTION")
    End Sub
    Public Sub WriteXML(ByVal xfile As Xml.XmlTextWriter)
        xfile.WriteStartElement("BUSINESS_RULE")
        xfile.WriteAttributeString("NAME", m_strName)
        xfile.WriteAttributeString("DESCRIPTION", m_strDescription)
        ' For example, TextAssignment is 2 and maps to "TEXT_ASSIGNMENT".
        xfile.WriteAttributeString("TYPE", m_aryTypeStrings(CInt(m_nType)))
        If m_nScope = ScopeType.Client Then
            xfile.WriteAttributeString("SCOPE", "CLIENT")
        Else
            xfile.WriteAttributeString("SCOPE", "SERVER")
        End If
        xfile.WriteAttributeString("EXPR", m_strExpression)
        ' Fields that do not apply to the rule's type are left out even if they were set.
        If m_nType = BusinessRuleType.Extension Then
            xfile.WriteAttributeString("EXTENSION_NAME", m_strExtensionName)
        End If
        ' NONCRITICAL is written only when True.
        If m_bNonCritical Then
            xfile.WriteAttributeString("NONCRITICAL", "YES")
        End If
        If m_nType = BusinessRuleType.Assignment Or m_nType = BusinessRuleType.TextAssignment Then
            xfile.WriteAttributeString("RESULT_FIELD", m_strResultField)
        End If
        If m_nType = BusinessRuleType.TextAssignment Then
            xfile.WriteAttributeString("SOURCE_FIELD", m_strSourceField)
        End If
        ' Feedback children must come after every attribute call, because XmlTextWriter cannot add
        ' attributes once a child element has started. They are written in list order.
        For n As Integer = 0 To m_aryFeedback.Count - 1
            Dim xfback As MFFeedback = CType(m_aryFeedback.Item(n), MFFeedback)
            xfback.WriteXML(xfile)
        Next
        xfile.WriteEndElement()
    End Sub
End Class
