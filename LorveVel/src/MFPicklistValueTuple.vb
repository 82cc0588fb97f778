''' <summary>
''' Holds a list of MFPicklistValueTupleItem entries and writes them, in list order, as one
''' PICKLIST_VALUETUPLE element with one child element per entry. The Values list is exposed but
''' never written.
''' </summary>
<Serializable()>
Public Class MFPicklistValueTuple


#Region "Variables"

    Private m_aryValues As New System.Collections.ArrayList
    ''' <summary>
    ''' The Tuples setter replaces this with the caller's own list, so later changes made through
    ''' that reference also appear in the output.
    ''' </summary>
    Private m_aryTuples As New System.Collections.ArrayList

#End Region

#Region "Constructors"

    Public Sub New()
        'do nothing
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Values() As System.Collections.ArrayList
        Get
            Return m_aryValues
        End Get
    End Property

    Public Property Tuples() As System.Collections.ArrayList
        Get
            Return m_aryTuples
        End Get
        Set(ByVal pValue As System.Collections.ArrayList)
            m_aryTuples = pValue
        End Set
    End Property

#End Region

#Region "Methods"


    Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter)

        xfile.WriteStartElement("PICKLIST_VALUETUPLE")
        Dim pvt As MFPicklistValueTupleItem

        ' Each element is cast to MFPicklistValueTupleItem, so an element of any other type throws
        ' here. An empty list yields an empty element.
        For Each pvt In m_aryTuples

            pvt.WriteXML(xfile)
        Next

        xfile.WriteEndElement()

    End Sub

#End Region

End Class
