''' <summary>
''' Defines a checkbox form control on MFFormControl, adding a default checked state, a
''' caption-visibility flag and a value string; its constructor sets the runtime type name and icon
''' index.
''' </summary>
<Serializable()> Public Class MFCheckbox
    Inherits MFFormControl

    ''' <summary>
    ''' ShowCaption and DefaultValue start False, and Value starts as an empty string.
    ''' </summary>
    Private m_bShowCaption As Boolean
    Private m_strValue As String = ""
    Private m_bDefault As Boolean

    ' Property:  DefaultValue
    ' Purpose :  Get or Set the DefaultValue property.
    ' ----------------------------------------------------------------------------
    Public Property DefaultValue() As Boolean
        Get
            Return m_bDefault
        End Get
        Set(ByVal oValue As Boolean)
            m_bDefault = oValue
        End Set
    End Property

    Public Property ShowCaption() As Boolean
        Get
            Return m_bShowCaption
        End Get
        Set(ByVal oValue As Boolean)
            m_bShowCaption = oValue
        End Set
    End Property

    Public Property Value() As String
        Get
            Return m_strValue
        End Get
        Set(ByVal strValue As String)
            m_strValue = strValue
        End Set
    End Property

    ' Constructor:  Default constructor.
    ' Purpose : Initializes the object.
    ' Inputs:   none
    ' ----------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

        'set defaults
        m_strRuntimeTypeName = "Checkbox"
        ' Icon index 25 is a base-class field set here, like the runtime type name.
        m_nIconIndex = 25
    End Sub
End Class
