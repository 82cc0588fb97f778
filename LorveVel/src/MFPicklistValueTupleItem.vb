''' <summary>
''' Holds one string and writes it as the text of a PICKLIST_VALUETUPLE_ITEM element;
''' MFPicklistValueTuple.WriteXML calls this once per entry in its list.
''' </summary>
<Serializable()>
Public Class MFPicklistValueTupleItem

#Region "Variables"

    Private _Value As String = String.Empty

#End Region

#Region "Constructors"

    Public Sub New()
        'do nothing
    End Sub

#End Region

#Region "Properties"

    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal pValue As String)
            _Value = pValue
        End Set
    End Property

#End Region

#Region "Methods"

    Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter)

        xfile.WriteStartElement("PICKLIST_VALUETUPLE_ITEM")
        ' XmlTextWriter escapes characters such as < and & in the value.
        xfile.WriteString(_Value)
        xfile.WriteEndElement()

    End Sub

#End Region


End Class
