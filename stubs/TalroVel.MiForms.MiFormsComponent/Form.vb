' Stand-in for the runtime form model of TalroVel.MiForms.MiFormsComponent, which can't be had here: reads MI-FORM templates (.mft).
Imports System.Globalization
Imports System.IO
Imports System.Xml

Namespace TalroVel.MiForms
    Public Enum Scope
        EDITOR
    End Enum

    ' A runtime template as MFForm.WriteXML writes it.
    Public Class Form
        Public FormID As String = "", Name As String = "", Description As String = ""
        Public ReadOnly Pages As New ArrayList, DataPaths As New ArrayList
        Public ScriptSource As String = "", ScriptOptions As String = "", ScriptAssembly As Byte()
        Public ReadOnly ScriptReferences As New Dictionary(Of String, Byte())   ' DLL_NAME -> embedded bytes or Nothing

        Public Function Load(ByVal strXML As String) As Boolean
            Try
                Dim xDoc As New XmlDocument
                xDoc.LoadXml(strXML)
                Dim xRoot = xDoc.DocumentElement
                If xRoot.Name <> "MI-FORM" Then Return False
                FormID = xRoot.GetAttribute("FORM_ID") : Name = xRoot.GetAttribute("NAME") : Description = xRoot.GetAttribute("DESCRIPTION")
                Pages.Clear() : DataPaths.Clear()
                For Each x In xRoot.ChildNodes.OfType(Of XmlElement)()
                    Select Case x.Name
                        Case "PAGE" : Pages.Add(New FormPage(x, Pages.Count + 1))
                        Case "DATAPATH" : DataPaths.Add(DataPath.Create(x))
                        Case "SCRIPT"
                            Dim strText = String.Concat(x.ChildNodes.OfType(Of XmlText)().Select(Function(t) t.Value)).Trim()
                            ScriptOptions = x.GetAttribute("COMPILER_OPTIONS")
                            For Each xr As XmlElement In x.SelectNodes("REFERENCE")
                                ScriptReferences(xr.GetAttribute("DLL_NAME")) = If(xr.InnerText.Trim() <> "", Convert.FromBase64String(xr.InnerText), Nothing)
                            Next
                            If x.GetAttribute("COMPILED") = "YES" Then ScriptAssembly = Convert.FromBase64String(strText) Else ScriptSource = strText
                    End Select
                Next
                Return True
            Catch
                Return False
            End Try
        End Function

        Public Function GetControl(ByVal strName As String) As FormControl
            For Each xPage As FormPage In Pages
                For Each xCtl As FormControl In xPage.Controls
                    If xCtl.Name = strName Then Return xCtl
                Next
            Next
            Return Nothing
        End Function

        Friend Shared Function ParsePair(ByVal strPair As String) As Drawing.PointF
            Dim a = strPair.Split(","c)
            If a.Length < 2 Then Return Drawing.PointF.Empty
            Return New Drawing.PointF(Single.Parse(a(0), CultureInfo.InvariantCulture), Single.Parse(a(1), CultureInfo.InvariantCulture))
        End Function
    End Class

    Public Class FormPage
        Public Name As String, SeqNum As Integer
        Public Size As Drawing.SizeF               ' centimetres
        Public BackgroundImage As Drawing.Image
        Public ReadOnly Controls As New ArrayList
        Private m_bHidden As Boolean
        Public Event VisibilityChanged As EventHandler

        Public Sub New(ByVal x As XmlElement, ByVal nSeq As Integer)
            SeqNum = nSeq
            Name = If(x.GetAttribute("NAME") <> "", x.GetAttribute("NAME"), "Page " & nSeq)
            Dim p = Form.ParsePair(x.GetAttribute("SIZE"))
            Size = New Drawing.SizeF(p.X, p.Y)
            ' The background image of the highest resolution, else the rendered page.
            Dim xImg = x.SelectNodes("BACKGROUND_IMAGE").OfType(Of XmlElement)().OrderByDescending(Function(e) Val(e.GetAttribute("RESOLUTION"))).FirstOrDefault()
            If xImg Is Nothing Then xImg = CType(x.SelectSingleNode("RENDERED_PAGE"), XmlElement)
            Try
                If xImg IsNot Nothing Then BackgroundImage = Drawing.Image.FromStream(New MemoryStream(Convert.FromBase64String(xImg.InnerText)))
            Catch
            End Try
            For Each xc In x.ChildNodes.OfType(Of XmlElement)()
                Dim xCtl = FormControl.Create(xc, Me)
                If xCtl IsNot Nothing Then Controls.Add(xCtl)
                If TypeOf xCtl Is CheckboxGroup Then Controls.AddRange(CType(xCtl, CheckboxGroup).Checkboxes)
            Next
        End Sub

        Public Property Hidden() As Boolean
            Get
                Return m_bHidden
            End Get
            Set(ByVal value As Boolean)
                If value = m_bHidden Then Return
                m_bHidden = value
                RaiseEvent VisibilityChanged(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    Public Class FormControl
        Public Name As String, Page As FormPage
        Public Bounds As Drawing.RectangleF        ' centimetres on the page
        Public ReadOnly DataPaths As New ArrayList
        Public Highlight As Boolean, HighlightColor, HighlightRectangleColor As Drawing.Color
        Protected m_strValue As String = ""

        Private Shared ReadOnly s_aTypes As New Dictionary(Of String, Type) From {
            {"CTEXT_GROUP", GetType(CTextField)}, {"CHECKBOX_GROUP", GetType(CheckboxGroup)}, {"CHECKBOX", GetType(Checkbox)},
            {"FREEFORM", GetType(Freeform)}, {"HIDDEN", GetType(Hidden)}, {"PICKLIST", GetType(Picklist)}, {"GPS", GetType(GPS)},
            {"BARCODE", GetType(Barcode)}, {"HOTSPOT", GetType(Hotspot)}, {"INKEDIT", GetType(InkEdit)}, {"AUDIO_ANNOTATION", GetType(AudioAnnotation)},
            {"STATIC", GetType(DynamicLabel)}, {"IMAGE_ANNOTATION", GetType(ImageAnnotation)}, {"GRID", GetType(Grid)}, {"REGION", GetType(Region)}}

        Friend Shared Function Create(ByVal x As XmlElement, ByVal xPage As FormPage) As FormControl
            If Not s_aTypes.ContainsKey(x.Name) Then Return Nothing
            Dim xCtl = CType(Activator.CreateInstance(s_aTypes(x.Name)), FormControl)
            xCtl.Page = xPage
            xCtl.Read(x)
            Return xCtl
        End Function

        Protected Overridable Sub Read(ByVal x As XmlElement)
            Name = x.GetAttribute("NAME")
            Dim p = Form.ParsePair(x.GetAttribute("POSITION")), s = Form.ParsePair(x.GetAttribute("SIZE"))
            Bounds = New Drawing.RectangleF(p.X, p.Y, s.X, s.Y)
            For Each xd As XmlElement In x.SelectNodes("DATA[@ENTRY_MODE='PRELOAD']")
                Value = xd.InnerText
            Next
            For Each xd As XmlElement In x.SelectNodes("DATAPATH")
                DataPaths.Add(DataPath.Create(xd))
            Next
        End Sub

        Public Overridable Property Value() As String
            Get
                Return m_strValue
            End Get
            Set(ByVal v As String)
                m_strValue = If(v, "")
            End Set
        End Property

        ' The value as a number (0 when it is none) and as a date, as the generated validation checks read it.
        Public ReadOnly Property NumericValue() As Double
            Get
                Dim d As Double
                Double.TryParse(Value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d)
                Return d
            End Get
        End Property

        Public ReadOnly Property DateTimeValue() As Date
            Get
                Dim d As Date
                Date.TryParse(Value, d)
                Return d
            End Get
        End Property
    End Class

    Public Class CTextField
        Inherits FormControl
        Public ReadOnly Property IsValidDateTime() As Boolean
            Get
                Return Date.TryParse(Value, Nothing)
            End Get
        End Property
    End Class

    Public Class Checkbox
        Inherits FormControl
        Public CheckedValue As String = ""
        Protected Overrides Sub Read(ByVal x As XmlElement)
            CheckedValue = x.GetAttribute("VALUE")
            MyBase.Read(x)
        End Sub
    End Class

    Public Class CheckboxGroup
        Inherits FormControl
        Public ReadOnly Checkboxes As New ArrayList
        Public Mutex As Boolean
        Protected Overrides Sub Read(ByVal x As XmlElement)
            Mutex = x.GetAttribute("MUTEX") = "YES"
            For Each xc As XmlElement In x.SelectNodes("CHECKBOX")
                Checkboxes.Add(FormControl.Create(xc, Page))
            Next
            MyBase.Read(x)
        End Sub
        ' The values of the checked boxes, comma separated.
        Public Overrides Property Value() As String
            Get
                Return String.Join(",", Checkboxes.Cast(Of Checkbox).Where(Function(c) c.Value <> "").Select(Function(c) c.Value))
            End Get
            Set(ByVal v As String)
                Dim a = If(v, "").Split(","c)
                For Each c As Checkbox In Checkboxes
                    c.Value = If(a.Contains(c.CheckedValue), c.CheckedValue, "")
                Next
            End Set
        End Property
    End Class

    Public Class Freeform
        Inherits FormControl
        Public Ink As New ArrayList
        Public Function HasInk() As Boolean
            Return Ink.Count > 0
        End Function
    End Class

    Public Class AudioAnnotation
        Inherits FormControl
        Public Recordings As New ArrayList
        Public ReadOnly Property HasRecordings() As Boolean
            Get
                Return Recordings.Count > 0
            End Get
        End Property
    End Class

    Public Class ImageAnnotation
        Inherits FormControl
        Public Image As Drawing.Image
        Public ReadOnly Property HasImage() As Boolean
            Get
                Return Image IsNot Nothing
            End Get
        End Property
        Public Sub SetImage(ByVal strFile As String)
            Image = New Drawing.Bitmap(Drawing.Image.FromFile(strFile))
        End Sub
    End Class

    Public Class Picklist
        Inherits FormControl
        Public ReadOnly Items As New ArrayList     ' rows, each an ArrayList of columns
        Protected Overrides Sub Read(ByVal x As XmlElement)
            For Each xt As XmlElement In x.SelectNodes("PICKLIST_VALUETUPLE")
                Items.Add(New ArrayList(xt.SelectNodes("PICKLIST_VALUETUPLE_ITEM").OfType(Of XmlElement)().Select(Function(e) e.InnerText).ToArray()))
            Next
            MyBase.Read(x)
        End Sub
        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
        End Sub
        Public Sub ClearItems()
            Items.Clear()
        End Sub
        Public Sub AddItem(ByVal aRow As ArrayList)
            Items.Add(aRow)
        End Sub
    End Class

    Public Class Hidden : Inherits FormControl : End Class
    Public Class GPS : Inherits FormControl : End Class
    Public Class Barcode : Inherits FormControl : End Class
    Public Class Hotspot : Inherits FormControl : End Class
    Public Class InkEdit : Inherits FormControl : End Class
    Public Class DynamicLabel : Inherits FormControl : End Class
    Public Class Grid : Inherits FormControl : End Class
    Public Class Region : Inherits FormControl : End Class

    Public Class DataMap
        Public MiField, CustField, Value As String
    End Class

    ' A DATAPATH element; CSV and ODBC ones get their own classes.
    Public Class DataPath
        Public Name, DataPathType, DatabaseName, Table, Where, OrderBy, HostName, UserName, Password As String
        Public IncludeHeaders, IncludeAllFields As Boolean
        Public ReadOnly DataMaps As New ArrayList

        Friend Shared Function Create(ByVal x As XmlElement) As DataPath
            Dim xDP As DataPath
            Select Case x.GetAttribute("TYPE")
                Case "CSV" : xDP = New CSVDataPath
                Case "ODBC" : xDP = New ODBCDataPath
                Case Else : xDP = New DataPath
            End Select
            With xDP
                .Name = x.GetAttribute("NAME") : .DataPathType = x.GetAttribute("TYPE") : .DatabaseName = x.GetAttribute("DATABASENAME")
                .Table = x.GetAttribute("TABLE") : .Where = x.GetAttribute("WHERE") : .OrderBy = x.GetAttribute("ORDERBY")
                .HostName = x.GetAttribute("HOSTNAME") : .UserName = x.GetAttribute("USERNAME") : .Password = x.GetAttribute("PASSWORD")
                .IncludeHeaders = x.GetAttribute("INCLUDE_CSV_HEADERS") = "YES" : .IncludeAllFields = x.GetAttribute("INCLUDE_ALL_FIELDS") = "YES"
                For Each xm As XmlElement In x.SelectNodes("DATAMAP")
                    .DataMaps.Add(New DataMap With {.MiField = xm.GetAttribute("MI_FIELD"), .CustField = xm.GetAttribute("CUST_FIELD"), .Value = xm.GetAttribute("VALUE")})
                Next
            End With
            Return xDP
        End Function
    End Class

    Public Class CSVDataPath
        Inherits DataPath
        Public ReadOnly Property FileName() As String
            Get
                Return DatabaseName
            End Get
        End Property
    End Class

    Public Class ODBCDataPath : Inherits DataPath : End Class

    Public Class ExportResult
        Public Success As Boolean, ResultMessage As String
        Public Sub New(ByVal bSuccess As Boolean, ByVal strMessage As String)
            Success = bSuccess : ResultMessage = strMessage
        End Sub
    End Class

    Public Class ValidationError
        Public ID, DescriptionShort, DescriptionLong As String, Critical As Boolean, RelevantFields As String()
    End Class

    Public Class Validator
        Public ReadOnly ValidationErrors As New ArrayList
        Public Function Find(ByVal strID As String) As ValidationError
            Return ValidationErrors.Cast(Of ValidationError).FirstOrDefault(Function(v) v.ID = strID)
        End Function
    End Class
End Namespace
