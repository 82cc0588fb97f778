' Defines the serializable data palette model: a named list of pages plus attachment, data path
' and auto-export settings, each held in a private field with a default. Removing or restoring a
' form control fans out to every page in list order. The source-specific subclasses add nothing
' except the CDISC one, which also carries a case report form and an operational data model.
Option Strict On
Option Explicit On
Imports CDISC_DataPalette
''' <summary>
''' SerializableAttribute is not inherited, so each subclass below repeats it to stay serializable.
''' </summary>
<Serializable()> _
Public Class DataPalette
    '   Normally this object would have been done as an XML schema but for the sake of time
    '   a decision to just throw one of these babies together was reached.
    Private _Name As String = ""
    Private _AttachmentID As String = ""
    Private _DataPathID As String = ""
    ''' <summary>
    ''' This starts as an empty list, so pages can be added right after construction without
    ''' assigning Pages, as the palette creator does.
    ''' </summary>
    Private _Pages As New List(Of DataPalettePage)
    Private _AutoExport As Boolean = False
    Private _Scope As Integer = 0
    Private _ExportFilename As String = ""

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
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

    Public Property DataPathID() As String
        Get
            Return _DataPathID
        End Get
        Set(ByVal Value As String)
            _DataPathID = Value
        End Set
    End Property
    Public Property Pages() As List(Of DataPalettePage)
    Get
        Return _Pages
    End Get
    Set(ByVal Value As List(Of DataPalettePage))
        _Pages = Value
    End Set
    End Property

    Public Property AutoExport() As Boolean
    Get
        Return _AutoExport
    End Get
    Set(ByVal Value As Boolean)
        _AutoExport = Value
    End Set
    End Property

    Public Property Scope() As Integer
    Get
        Return _Scope
    End Get
    Set(ByVal Value As Integer)
        _Scope = Value
    End Set
    End Property

    Public Property ExportFilename() As String
    Get
        Return _ExportFilename
    End Get
    Set(ByVal Value As String)
        _ExportFilename = Value
    End Set
    End Property

    Sub RemoveFormControl(ByVal ctlID As Long)
        Dim p As DataPalettePage
        For Each p In _Pages
            p.RemoveFormControl(ctlID)
        Next
    End Sub
    Sub RestoreFormControl(ByVal ctlID As Long)
        Dim p As DataPalettePage
        For Each p In _Pages
            p.RestoreFormControl(ctlID)
        Next
    End Sub
End Class


<Serializable()> _
Public Class XSDDataPalette
    Inherits DataPalette

End Class

<Serializable()> _
Public Class ODBCDataPalette
    Inherits DataPalette

End Class

<Serializable()> _
Public Class XFDDataPalette
    Inherits DataPalette

End Class

<Serializable()> _
Public Class MCADataPalette
    Inherits DataPalette

End Class

<Serializable()> _
Public Class CDISCDataPalette
    Inherits DataPalette
    ''' <summary>
    ''' Serializing a CDISCDataPalette also serializes the objects these two fields hold.
    ''' </summary>
    Private _CRF As CaseReportForm
    Private _ODM As OperationalDataModel
    Public Property CRF() As CaseReportForm
        Get
            Return _CRF
        End Get
        Set(ByVal Value As CaseReportForm)
            _CRF = Value
        End Set
    End Property
    Public Property ODM() As OperationalDataModel
        Get
            Return _ODM
        End Get
        Set(ByVal Value As OperationalDataModel)
            _ODM = Value
        End Set
    End Property

    ''' <summary>
    ''' This is an ordinary Sub, not a constructor, so New CDISCDataPalette leaves CRF and ODM as
    ''' Nothing until this is called or the properties are set; calling it replaces CRF with an
    ''' empty form.
    ''' </summary>
    Public Sub CDISCDataPalette(ByVal OpDataModel As OperationalDataModel)
        _CRF = New CaseReportForm
        _ODM = OpDataModel
    End Sub
End Class
