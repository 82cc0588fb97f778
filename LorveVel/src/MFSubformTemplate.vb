Imports System.Xml

''' <summary>
''' Marked Serializable, so binary serialization carries all five fields, including FileName and
''' UpdateDate, which WriteXML leaves out.
''' </summary>
<Serializable()> _
Public Class MFSubformTemplate
    ''' <summary>
    ''' The string fields start as empty strings, so a template whose properties were never set
    ''' still has a value for each attribute.
    ''' </summary>
    Dim _FormID As String = ""
    Dim _FormName As String = ""
    Dim _FileName As String = ""
    Dim _AttachmentID As String = ""
    ''' <summary>
    ''' Has no initialiser, so it holds the default Date value until UpdateDate is set.
    ''' </summary>
    Dim _UpdateDate As Date

    ''' <summary>
    ''' Each property stores what it is given unchanged, with no checks.
    ''' </summary>
    Public Property FormID() As String
        Get
            Return _FormID
        End Get
        Set(ByVal Value As String)
            _FormID = Value
        End Set
    End Property

    Public Property FormName() As String
        Get
            Return _FormName
        End Get
        Set(ByVal Value As String)
            _FormName = Value
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal Value As String)
            _FileName = Value
        End Set
    End Property

    Public Property AttachmentID() As String
        Get
            Return _AttachmentID
        End Get
        Set(ByVal Value As String)
            _AttachmentID = Value
        End Set
    End Property

    Public Property UpdateDate() As Date
        Get
            Return _UpdateDate
        End Get
        Set(ByVal Value As Date)
            _UpdateDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the ID, name and attachment ID are written; FileName and UpdateDate are not. Empty
    ''' strings still produce the attributes, with empty values.
    ''' </summary>
    Public Sub WriteXML(ByVal xfile As XmlTextWriter)
        ' The element is opened and closed in this one call, so the writer must be at a point
        ' where a child element is allowed.
        xfile.WriteStartElement("SUBFORM_TEMPLATE")

        xfile.WriteAttributeString("FORM_ID", _FormID)
        xfile.WriteAttributeString("FORM_NAME", _FormName)
        xfile.WriteAttributeString("ATTACHMENT_ID", _AttachmentID)

        ' Only attributes were written, so the writer closes it as an empty element.
        xfile.WriteEndElement()
    End Sub

End Class
