' Option Strict Off lets the Double products of the centimetre conversions narrow into Single
' variables without a cast. It also lets the Object items read from the shared ArrayLists pass
' through CStr without explicit conversions, and turning it on would need casts in both places.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Math
Imports TalroVel.MiForms.Culture

''' <summary>
''' Marked Serializable so instances can go through .NET serialization, which stores the instance
''' fields declared in each class.
''' </summary>
<Serializable()> _
Public Class MFGPS
	Inherits MFFormControl
	
	''' <summary>
	''' Default display pattern, written unchanged as the FORMAT attribute. Each doubled quote
	''' inside the literal is a single quote character in the stored string.
	''' </summary>
	Private m_strFormat As String = "xd°m's"", XD°M'S"""
	
	Public Property Format() As String
		Get
			Return m_strFormat
		End Get
		Set(ByVal Value As String)
			m_strFormat = Value
		End Set
	End Property
	
	''' <summary>
	''' VB runs the parameterless base constructor first, and these assignments then set the
	''' base-held shape type, runtime name and icon index for a GPS field.
	''' </summary>
	Public Sub New()
		m_shapeType = MFForm.ShapeType.GPS
		m_strRuntimeTypeName = "GPS"
		m_nIconIndex = 14
	End Sub
	
	''' <summary>
	''' Opens one GPS element and closes it at the very end, so everything written in between,
	''' including what WriteCommonXML writes, lands inside it. The order is identity and web-display
	''' attributes, FORMAT, geometry from the drawing control, optional XPATH, then the common part.
	''' </summary>
	Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
		
		xfile.WriteStartElement("GPS")
		xfile.WriteAttributeString("NAME", m_strName)
		xfile.WriteAttributeString("TAB_ORDER", CStr(m_nTabOrder))
		xfile.WriteAttributeString("DESCRIPTION", m_strDescription)
		xfile.WriteAttributeString("CAPTION", m_strCaption)
		xfile.WriteAttributeString("WEBGROUP", m_strWebGroup)
        xfile.WriteAttributeString("WEBDESCRIPTION", m_strWebDescription)
		' Only 0 and 1 are mapped. Any other value leaves WEBDESCRIPTION_DISPLAY out of the
		' element rather than writing a default, and the caption setting below follows the same
		' rule.
		If (m_nWebDescriptionDisplay = 0) Then
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "ABOVE")
		ElseIf (m_nWebDescriptionDisplay = 1) Then 
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "BELOW")
		End If
		If (m_nWebCaptionDisplay = 0) Then
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "DISPLAY")
		ElseIf (m_nWebCaptionDisplay = 1) Then 
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "HIDE")
		End If
		' CARRYOVER is written only when set, so a false value shows up as the attribute's
		' absence. The Grid flags further down instead always write YES or NO.
		If (m_bCarryover = True) Then
			xfile.WriteAttributeString("CARRYOVER", "YES")
		End If
		xfile.WriteAttributeString("FORMAT", m_strFormat)
		
		Dim pdShape As POLARDRAW20Lib.Shape
		' The shape is looked up by its stored ID on the drawing control's active page, so that
		' page must hold this field's shape when WriteXML runs.
		pdShape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)
		
		Dim nLeftTwips As Integer = pdShape.Left
		Dim nRightTwips As Integer = pdShape.Right
		Dim nBottomTwips As Integer = pdShape.Bottom
		Dim nTopTwips As Integer = pdShape.Top
		' The shape's edge values are twips, multiplied by 0.001764 to get centimetres, so 1000
		' units give 1.764 and are written as "1.76". Min and Abs keep the position at the top-left
		' corner and the size positive even when the shape's edges are reversed.
		Dim fXCm As Single = Min(nLeftTwips, nRightTwips) * 0.001764
		Dim fYCm As Single = Min(nTopTwips, nBottomTwips) * 0.001764
		Dim fWidthCm As Single = Abs(nRightTwips - nLeftTwips) * 0.001764
		Dim fHeightCm As Single = Abs(nBottomTwips - nTopTwips) * 0.001764
		
		xfile.WriteAttributeString("POSITION", (SingleToString(fXCm, "0.00") & ("," & SingleToString(fYCm, "0.00"))))
		xfile.WriteAttributeString("SIZE", (SingleToString(fWidthCm, "0.00") & ("," & SingleToString(fHeightCm, "0.00"))))

		' An empty XPath writes no XPATH attribute at all, so readers see absence rather than an
		' empty value.
		If m_strXPath <> "" Then
			xfile.WriteAttributeString("XPATH", m_strXPath)
		End If

		' Called after all of this element's own attributes have been written. The same centimetre
		' values are passed on, so the common part uses the geometry that was just written.
		WriteCommonXML(xfile, fXCm, fYCm, fWidthCm, fHeightCm, False)
		
		xfile.WriteEndElement()
		
	End Sub
	
End Class

<Serializable()> _
Public Class MFGrid
	Inherits MFFormControl
	''' <summary>
	''' Grid defaults: adding, deleting and editing rows start off, while sorting starts on.
	''' </summary>
	Private _AllowAdd As Boolean = False
	Private _AllowDelete As Boolean = False
	Private _AllowEdit As Boolean = False
	Private _AllowSort As Boolean = True
	''' <summary>
	''' Has no initializer, so it stays Nothing until DescriptiveColumn is assigned.
	''' </summary>
	Private _DescriptiveColumn As String
	
	Public Property DescriptiveColumn() As String
		Get
			Return _DescriptiveColumn
			
		End Get
		Set(ByVal Value As String)
			_DescriptiveColumn = Value
		End Set
	End Property
	
	Public Property AllowAdd() As Boolean
		Get
			Return _AllowAdd
		End Get
		Set(ByVal Value As Boolean)
			_AllowAdd = Value
		End Set
	End Property
	
	Public Property AllowDelete() As Boolean
		Get
			Return _AllowDelete
		End Get
		Set(ByVal Value As Boolean)
			_AllowDelete = Value
		End Set
	End Property
	
	Public Property AllowEdit() As Boolean
		Get
			Return _AllowEdit
		End Get
		Set(ByVal Value As Boolean)
			_AllowEdit = Value
		End Set
	End Property
	
	Public Property AllowSort() As Boolean
		Get
			Return _AllowSort
		End Get
		Set(ByVal Value As Boolean)
			_AllowSort = Value
		End Set
	End Property
	
	Public Sub New()
		' Calls the base constructor explicitly, which has the same effect as the implicit call in
		' the other constructors here, before the Grid-specific type, name and icon index are set.
		MyBase.New()
		m_shapeType = MFForm.ShapeType.Grid
		m_strRuntimeTypeName = "Grid"
		m_nIconIndex = 26
	End Sub
	
	''' <summary>
	''' Follows the GPS attribute sequence without FORMAT. It adds DESCRIPTIVE_COLUMN after SIZE and
	''' a nested GRID_PROPERTIES element after the common part.
	''' </summary>
	Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
		
		xfile.WriteStartElement("GRID")
		xfile.WriteAttributeString("NAME", m_strName)
		xfile.WriteAttributeString("TAB_ORDER", CStr(m_nTabOrder))
		xfile.WriteAttributeString("DESCRIPTION", m_strDescription)
		xfile.WriteAttributeString("CAPTION", m_strCaption)
		xfile.WriteAttributeString("WEBGROUP", m_strWebGroup)
        xfile.WriteAttributeString("WEBDESCRIPTION", m_strWebDescription)
		If (m_nWebDescriptionDisplay = 0) Then
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "ABOVE")
		ElseIf (m_nWebDescriptionDisplay = 1) Then 
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "BELOW")
		End If
		If (m_nWebCaptionDisplay = 0) Then
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "DISPLAY")
		ElseIf (m_nWebCaptionDisplay = 1) Then 
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "HIDE")
		End If
		If (m_bCarryover = True) Then
			xfile.WriteAttributeString("CARRYOVER", "YES")
		End If
		
		Dim pdShape As POLARDRAW20Lib.Shape
		pdShape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)
		
		Dim nLeftTwips As Integer = pdShape.Left
		Dim nRightTwips As Integer = pdShape.Right
		Dim nBottomTwips As Integer = pdShape.Bottom
		Dim nTopTwips As Integer = pdShape.Top
		' Example with reversed edges: Left 2000 and Right 500 give X = 500 × 0.001764 = 0.882,
		' and the width is Abs(500 − 2000) = 1500 × 0.001764 = 2.646.
		Dim fXCm As Single = Min(nLeftTwips, nRightTwips) * 0.001764
		Dim fYCm As Single = Min(nTopTwips, nBottomTwips) * 0.001764
		Dim fWidthCm As Single = Abs(nRightTwips - nLeftTwips) * 0.001764
		Dim fHeightCm As Single = Abs(nBottomTwips - nTopTwips) * 0.001764
		
		xfile.WriteAttributeString("POSITION", (SingleToString(fXCm, "0.00") & ("," & SingleToString(fYCm, "0.00"))))
		xfile.WriteAttributeString("SIZE", (SingleToString(fWidthCm, "0.00") & ("," & SingleToString(fHeightCm, "0.00"))))
		' Read through the property rather than the field; the value is the same string.
		xfile.WriteAttributeString("DESCRIPTIVE_COLUMN", CStr(Me.DescriptiveColumn))

		If m_strXPath <> "" Then
			xfile.WriteAttributeString("XPATH", m_strXPath)
		End If
		
		WriteCommonXML(xfile, fXCm, fYCm, fWidthCm, fHeightCm, False)
		
		' Starting this child element closes the GRID start tag. Any new GRID attribute must
		' therefore be written above this call, not after it.
		xfile.WriteStartElement("GRID_PROPERTIES")
		' All four flags are always written as YES or NO, so a reader never has to assume a
		' default. The edit and sort flags use the names EDITABLE and SORTABLE rather than the
		' property names.
		If (_AllowAdd = True) Then
			xfile.WriteAttributeString("ALLOW_ADD", "YES")
		Else
			xfile.WriteAttributeString("ALLOW_ADD", "NO")
		End If
		
		If (_AllowDelete = True) Then
			xfile.WriteAttributeString("ALLOW_DELETE", "YES")
		Else
			xfile.WriteAttributeString("ALLOW_DELETE", "NO")
		End If
		
		If (_AllowEdit = True) Then
			xfile.WriteAttributeString("EDITABLE", "YES")
		Else
			xfile.WriteAttributeString("EDITABLE", "NO")
		End If
		
		If (_AllowSort = True) Then
			xfile.WriteAttributeString("SORTABLE", "YES")
		Else
			xfile.WriteAttributeString("SORTABLE", "NO")
		End If
		' Closes GRID_PROPERTIES, and the following WriteEndElement closes GRID. Both calls are
		' needed so that later output nests at the right level.
		xfile.WriteEndElement()
		
		xfile.WriteEndElement()
		
	End Sub
End Class

<Serializable()> _
Public Class MFHidden
	Inherits MFFormControl
	
	Public Sub New()
		' The base constructor runs implicitly before these assignments, as in the GPS
		' constructor.
		m_shapeType = MFForm.ShapeType.Hidden
		m_strRuntimeTypeName = "Hidden"
		m_nIconIndex = 18
	End Sub
	
	''' <summary>
	''' Writes a HIDDEN element with no TAB_ORDER and no geometry. The drawing control passed in is
	''' never consulted, and WriteCommonXML receives zero for position and size.
	''' </summary>
	Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
		
		xfile.WriteStartElement("HIDDEN")
		xfile.WriteAttributeString("NAME", m_strName)
		xfile.WriteAttributeString("DESCRIPTION", m_strDescription)
		xfile.WriteAttributeString("CAPTION", m_strCaption)
		xfile.WriteAttributeString("WEBGROUP", m_strWebGroup)
        xfile.WriteAttributeString("WEBDESCRIPTION", m_strWebDescription)
		If (m_nWebDescriptionDisplay = 0) Then
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "ABOVE")
		ElseIf (m_nWebDescriptionDisplay = 1) Then 
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "BELOW")
		End If
		If (m_nWebCaptionDisplay = 0) Then
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "DISPLAY")
		ElseIf (m_nWebCaptionDisplay = 1) Then 
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "HIDE")
		End If
		If (m_bCarryover = True) Then
			xfile.WriteAttributeString("CARRYOVER", "YES")
		End If
		If m_strXPath <> "" Then
			xfile.WriteAttributeString("XPATH", m_strXPath)
		End If
		
		WriteCommonXML(xfile, 0, 0, 0, 0, False)
		
		xfile.WriteEndElement()
		
	End Sub
	
End Class

<Serializable()> _
Public Class MFHotspot
	Inherits MFFormControl
	
	''' <summary>
	''' Each member's numeric value, from FormID = 0 to Section = 18, is its index into
	''' m_aryTypeStrings. The members and the strings added in InitStringArrays must stay in the
	''' same order. Inserting a member here without a matching string at the same position shifts
	''' every later TYPE value.
	''' </summary>
	Public Enum HotspotType
		FormID
		Page
		Calibrate
		FormIDPage
		FormIDCalibrate
		PageCalibrate
		FormIDPageCalibrate
		Save
		Finish
		ContinueHS
		Extension
		IRSend
		AnnotationRecord
		AnnotationStop
		AnnotationPlay
		PenProperties
		Script
		WebValidation
		Section
	End Enum
	
	''' <summary>
	''' Same positional rule for the three smaller enums. For example, Writer = 0 maps to "WRITER",
	''' Required = 0 to "REQUIRED" and Intrasession = 1 to "INTRASESSION".
	''' </summary>
	Public Enum HotspotCalType
		Writer
		Document
	End Enum
	
	Public Enum HotspotCalUse
		Required
		OncePerPage
		OptionalCal
	End Enum
	
	Public Enum HotspotDocCal
		Intersession
		Intrasession
	End Enum
	
	''' <summary>
	''' A new hotspot starts as the Script type, so none of the calibration, VALUE or pen attributes
	''' are written until Type is changed.
	''' </summary>
	Private m_nType As HotspotType = HotspotType.Script
	Private m_nCalType As HotspotCalType = HotspotCalType.Document
	Private m_nCalUse As HotspotCalUse = HotspotCalUse.OptionalCal
	Private m_nDocCal As HotspotDocCal = HotspotDocCal.Intersession
	Private m_strFormControl As String = ""
	Private m_strValue As String = ""
	''' <summary>
	''' Held as a Color, but exposed through PenColor as a packed ARGB integer.
	''' </summary>
	Private m_cPenColor As Color = Color.Black
	Private m_fPenWidth As Single = 53
	Private m_nPenTransparency As Integer = 0
	''' <summary>
	''' The lists are filled once and then shared by every instance for enum-to-text lookup. Because
	''' they are Shared, they are not part of any instance's serialized state.
	''' </summary>
	Private Shared m_bStringArraysInit As Boolean = False
	Private Shared m_aryTypeStrings As New System.Collections.ArrayList()
	Private Shared m_aryCalTypeStrings As New System.Collections.ArrayList()
	Private Shared m_aryCalUseStrings As New System.Collections.ArrayList()
	Private Shared m_aryDocCalStrings As New System.Collections.ArrayList()
	
	Public Property Type() As HotspotType
		Get
			Return m_nType
		End Get
		Set(ByVal Value As HotspotType)
			m_nType = Value
		End Set
	End Property
	
	Public Property CalType() As HotspotCalType
		Get
			Return m_nCalType
		End Get
		Set(ByVal Value As HotspotCalType)
			m_nCalType = Value
		End Set
	End Property
	
	Public Property Use() As HotspotCalUse
		Get
			Return m_nCalUse
		End Get
		Set(ByVal Value As HotspotCalUse)
			m_nCalUse = Value
		End Set
	End Property
	
	Public Property DocCal() As HotspotDocCal
		Get
			Return m_nDocCal
		End Get
		Set(ByVal Value As HotspotDocCal)
			m_nDocCal = Value
		End Set
	End Property
	
	Public Property FormControl() As String
		Get
			Return m_strFormControl
		End Get
		Set(ByVal Value As String)
			m_strFormControl = Value
		End Set
	End Property
	
	Public Property Value() As String
		Get
			Return m_strValue
		End Get
		Set(ByVal Value As String)
			m_strValue = Value
		End Set
	End Property
	
	''' <summary>
	''' The getter packs the colour with ToArgb and the setter unpacks it with FromArgb, so alpha
	''' survives a round trip. For example, setting &amp;HFF0000FF gives A 255, R 0, G 0, B 255.
	''' </summary>
	Public Property PenColor() As Integer
		Get
			Return m_cPenColor.ToArgb
		End Get
		Set(ByVal Value As Integer)
			m_cPenColor = Color.FromArgb(Value)
		End Set
	End Property
	
	Public Property PenWidth() As Single
		Get
			Return m_fPenWidth
		End Get
		Set(ByVal Value As Single)
			m_fPenWidth = Value
		End Set
	End Property
	
	Public Property PenTransparency() As Integer
		Get
			Return m_nPenTransparency
		End Get
		Set(ByVal Value As Integer)
			m_nPenTransparency = Value
		End Set
	End Property
	
	Public Sub New()
		m_shapeType = MFForm.ShapeType.Hotspot
		m_strRuntimeTypeName = "Hotspot"
		m_nIconIndex = 13
		' The lists are filled only while the shared flag is False. The first hotspot constructed
		' populates them, and later constructions skip the call.
		If Not m_bStringArraysInit Then InitStringArrays()
	End Sub
	
	''' <summary>
	''' Appends to the shared lists in enum order, and sets the flag only after all four lists are
	''' filled. Every call appends again, so the lists hold one copy of each string only when this
	''' runs once.
	''' </summary>
	Public Sub InitStringArrays()
		
		m_aryTypeStrings.Add("FORM_ID")
		m_aryTypeStrings.Add("PAGE")
		m_aryTypeStrings.Add("CALIBRATE")
		m_aryTypeStrings.Add("FORM_ID_PAGE")
		m_aryTypeStrings.Add("FORM_ID_CALIBRATE")
		m_aryTypeStrings.Add("PAGE_CALIBRATE")
		m_aryTypeStrings.Add("FORM_ID_PAGE_CALIBRATE")
		m_aryTypeStrings.Add("SAVE")
		m_aryTypeStrings.Add("FINISH")
		m_aryTypeStrings.Add("CONTINUE")
		m_aryTypeStrings.Add("EXTENSION")
		m_aryTypeStrings.Add("IR_SEND")
		m_aryTypeStrings.Add("ANNOTATION_RECORD")
		m_aryTypeStrings.Add("ANNOTATION_STOP")
		m_aryTypeStrings.Add("ANNOTATION_PLAY")
		m_aryTypeStrings.Add("PEN_PROPERTIES")
		m_aryTypeStrings.Add("SCRIPT")
		m_aryTypeStrings.Add("WEB_VALIDATION")
		m_aryTypeStrings.Add("SECTION")
		
		m_aryCalTypeStrings.Add("WRITER")
		m_aryCalTypeStrings.Add("DOCUMENT")
		
		m_aryCalUseStrings.Add("REQUIRED")
		m_aryCalUseStrings.Add("ONCE_PER_PAGE")
		m_aryCalUseStrings.Add("OPTIONAL")
		
		m_aryDocCalStrings.Add("INTERSESSION")
		m_aryDocCalStrings.Add("INTRASESSION")
		
		m_bStringArraysInit = True
		
	End Sub
	
	Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
		
		xfile.WriteStartElement("HOTSPOT")
		xfile.WriteAttributeString("NAME", m_strName)
		xfile.WriteAttributeString("TAB_ORDER", CStr(m_nTabOrder))
		xfile.WriteAttributeString("CAPTION", m_strCaption)
		xfile.WriteAttributeString("DESCRIPTION", m_strDescription)
		xfile.WriteAttributeString("WEBGROUP", m_strWebGroup)
        xfile.WriteAttributeString("WEBDESCRIPTION", m_strWebDescription)
		If (m_nWebDescriptionDisplay = 0) Then
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "ABOVE")
		ElseIf (m_nWebDescriptionDisplay = 1) Then 
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "BELOW")
		End If
		
		If (m_nWebCaptionDisplay = 0) Then
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "DISPLAY")
		ElseIf (m_nWebCaptionDisplay = 1) Then 
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "HIDE")
		End If
		' The enum is converted to its integer and used as the list index. For example, ContinueHS
		' (9) writes "CONTINUE" and Section (18) writes "SECTION". An index past the end of the
		' list makes ArrayList throw ArgumentOutOfRangeException.
		xfile.WriteAttributeString("TYPE", CStr(m_aryTypeStrings(CType(m_nType, Integer))))
		
		' The calibration attributes apply only to the four types whose names contain Calibrate.
		' Every other type omits CALTYPE, USE and DOCCAL whatever values are stored for them.
		If ((m_nType = HotspotType.Calibrate Or m_nType = HotspotType.FormIDCalibrate Or m_nType = HotspotType.PageCalibrate Or m_nType = HotspotType.FormIDPageCalibrate)) Then
			xfile.WriteAttributeString("CALTYPE", CStr(m_aryCalTypeStrings(CType(m_nCalType, Integer))))
			xfile.WriteAttributeString("USE", CStr(m_aryCalUseStrings(CType(m_nCalUse, Integer))))
			xfile.WriteAttributeString("DOCCAL", CStr(m_aryDocCalStrings(CType(m_nDocCal, Integer))))
		End If
		
		' VALUE is written only for the page, extension, annotation play and record, and section
		' types. A Script or Save hotspot drops its Value even when it is non-empty.
		If ((m_nType = HotspotType.Page Or m_nType = HotspotType.FormIDPage Or m_nType = HotspotType.FormIDPageCalibrate Or m_nType = HotspotType.PageCalibrate Or m_nType = HotspotType.Extension Or m_nType = HotspotType.AnnotationPlay Or m_nType = HotspotType.AnnotationRecord Or m_nType = HotspotType.Section)) Then
			xfile.WriteAttributeString("VALUE", m_strValue)
		End If
		
		If (m_nType = HotspotType.PenProperties) Then
			' The colour is written as decimal R,G,B with alpha dropped, so &HFF0000FF becomes
			' "0,0,255".
			xfile.WriteAttributeString("PEN_COLOR", m_cPenColor.R & "," & m_cPenColor.G & "," & m_cPenColor.B)
			' Invariant culture fixes the decimal separator, so 1.5 is written as "1.5" whatever
			' the machine's locale. The default 53 is written as "53".
			xfile.WriteAttributeString("PEN_WIDTH", m_fPenWidth.ToString(System.Globalization.CultureInfo.InvariantCulture))
			xfile.WriteAttributeString("PEN_TRANSPARENCY", CStr(m_nPenTransparency))
		End If
		
		Dim pdShape As POLARDRAW20Lib.Shape
		pdShape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)
		
		Dim nLeftTwips As Integer = pdShape.Left
		Dim nRightTwips As Integer = pdShape.Right
		Dim nBottomTwips As Integer = pdShape.Bottom
		Dim nTopTwips As Integer = pdShape.Top
		' Computes the same values as the other writers; the different order of the four lines has
		' no effect on the output.
		Dim fXCm As Single = Min(nLeftTwips, nRightTwips) * 0.001764
		Dim fWidthCm As Single = Abs(nRightTwips - nLeftTwips) * 0.001764
		Dim fYCm As Single = Min(nTopTwips, nBottomTwips) * 0.001764
		Dim fHeightCm As Single = Abs(nBottomTwips - nTopTwips) * 0.001764
		
		xfile.WriteAttributeString("POSITION", (SingleToString(fXCm, "0.00") & ("," & SingleToString(fYCm, "0.00"))))
		xfile.WriteAttributeString("SIZE", (SingleToString(fWidthCm, "0.00") & ("," & SingleToString(fHeightCm, "0.00"))))

		If m_strXPath <> "" Then
			xfile.WriteAttributeString("XPATH", m_strXPath)
		End If

		WriteCommonXML(xfile, fXCm, fYCm, fWidthCm, fHeightCm, False)
		
		xfile.WriteEndElement()
		
	End Sub
	
End Class

<Serializable()> _
Public Class MFImageAnnotation
    Inherits MFFormControl
    ''' <summary>
    ''' Defaults: buttons are shown, only a single image is allowed, photo-album saving is off, and
    ''' both maximum dimensions are 0.
    ''' </summary>
    Private m_bShowButtons As Boolean = True
    Private m_nMaxWidth As Integer = 0
    Private m_nMaxHeight As Integer = 0
    Private m_bAllowMultiple As Boolean = False
    Private m_bSaveToPhotoAlbum As Boolean = False
    ''' <summary>
    ''' Name and Base64 text of an optional static image. WriteXML reads only the content, and emits
    ''' IMAGE_DATA only when that content is non-empty.
    ''' </summary>
    Private m_staticImageName As String = ""
    Private m_staticImageContent As String = ""
    Public Property ShowButtons() As Boolean
        Get
            Return m_bShowButtons
        End Get
        Set(ByVal Value As Boolean)
            m_bShowButtons = Value
        End Set
    End Property
	
	Public Property AllowMultiple() As Boolean
		Get
			Return m_bAllowMultiple
		End Get
		Set(ByVal Value As Boolean)
			m_bAllowMultiple = Value
		End Set
	End Property
	
	Public Property SaveToPhotoAlbum() As Boolean
		Get
			Return m_bSaveToPhotoAlbum
		End Get
		Set(ByVal Value As Boolean)
			m_bSaveToPhotoAlbum = Value
		End Set
	End Property
	
	Public Property MaxWidth() As Integer
		Get
			Return m_nMaxWidth
		End Get
		Set(ByVal Value As Integer)
			m_nMaxWidth = Value
		End Set
	End Property
	
	Public Property MaxHeight() As Integer
		Get
			Return m_nMaxHeight
		End Get
		Set(ByVal Value As Integer)
			m_nMaxHeight = Value
		End Set
	End Property

	Public Property StaticImageName() As String
		Get
			Return m_staticImageName
		End Get
		Set(ByVal Value As String)
			m_staticImageName = Value
		End Set
	End Property


	Public Property StaticImageContent() As String
		Get
			Return m_staticImageContent
		End Get
		Set(ByVal Value As String)
			m_staticImageContent = Value
		End Set
	End Property
	

	Public Sub New()
		MyBase.New()
		m_shapeType = MFForm.ShapeType.ImageAnnotation
		m_strRuntimeTypeName = "ImageAnnotation"
		m_nIconIndex = 22
	End Sub
	
	''' <summary>
	''' Writes the web text-entry flags and the annotation flags as YES or NO, then MAX_HEIGHT and
	''' MAX_WIDTH, geometry, the common part, and an optional IMAGE_DATA child that carries the
	''' static image.
	''' </summary>
	Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
		
		xfile.WriteStartElement("IMAGE_ANNOTATION")
		xfile.WriteAttributeString("NAME", m_strName)
		xfile.WriteAttributeString("TAB_ORDER", CStr(m_nTabOrder))
		xfile.WriteAttributeString("DESCRIPTION", m_strDescription)
		xfile.WriteAttributeString("CAPTION", m_strCaption)
		xfile.WriteAttributeString("WEBGROUP", m_strWebGroup)
        xfile.WriteAttributeString("WEBDESCRIPTION", m_strWebDescription)
		If (m_nWebDescriptionDisplay = 0) Then
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "ABOVE")
		ElseIf (m_nWebDescriptionDisplay = 1) Then 
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "BELOW")
		End If
		If (m_nWebCaptionDisplay = 0) Then
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "DISPLAY")
		ElseIf (m_nWebCaptionDisplay = 1) Then 
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "HIDE")
		End If
		' These four web flags come from the shared base fields and are always written, each as
		' YES or NO.
		If (m_bWebAutoCorrect = True) Then
			xfile.WriteAttributeString("WEBAUTOCORRECT", "YES")
		Else
			xfile.WriteAttributeString("WEBAUTOCORRECT", "NO")
		End If
		If (m_bWebAutoCaps = True) Then
			xfile.WriteAttributeString("WEBAUTOCAPS", "YES")
		Else
			xfile.WriteAttributeString("WEBAUTOCAPS", "NO")
		End If
		If (m_bWebAutoExpand = True) Then
			xfile.WriteAttributeString("WEBAUTOEXPAND", "YES")
		Else
			xfile.WriteAttributeString("WEBAUTOEXPAND", "NO")
		End If
		If (m_bWebTextBox = True) Then
			xfile.WriteAttributeString("WEB_DISPLAY_TEXT_BOX", "YES")
		Else
			xfile.WriteAttributeString("WEB_DISPLAY_TEXT_BOX", "NO")
		End If		
        If (m_bShowButtons = True) Then
            xfile.WriteAttributeString("SHOW_BUTTONS", "YES")
        Else
            xfile.WriteAttributeString("SHOW_BUTTONS", "NO")
        End If
        If (m_bAllowMultiple = True) Then
            xfile.WriteAttributeString("ALLOWS_MULTIPLE", "YES")
        Else
            xfile.WriteAttributeString("ALLOWS_MULTIPLE", "NO")
        End If
        If (m_bSaveToPhotoAlbum = True) Then
            xfile.WriteAttributeString("SAVE_TO_PHOTO_ALBUM", "YES")
        Else
            xfile.WriteAttributeString("SAVE_TO_PHOTO_ALBUM", "NO")
        End If
        ' Written as plain integers, so the default 0 appears as "0" rather than being omitted.
        xfile.WriteAttributeString("MAX_HEIGHT", CStr(m_nMaxHeight))
		xfile.WriteAttributeString("MAX_WIDTH", CStr(m_nMaxWidth))
		
		Dim pdShape As POLARDRAW20Lib.Shape
		pdShape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)
		
		Dim nLeftTwips As Integer = pdShape.Left
		Dim nRightTwips As Integer = pdShape.Right
		Dim nBottomTwips As Integer = pdShape.Bottom
		Dim nTopTwips As Integer = pdShape.Top
		Dim fXCm As Single = Min(nLeftTwips, nRightTwips) * 0.001764
		Dim fYCm As Single = Min(nTopTwips, nBottomTwips) * 0.001764
		Dim fWidthCm As Single = Abs(nRightTwips - nLeftTwips) * 0.001764
		Dim fHeightCm As Single = Abs(nBottomTwips - nTopTwips) * 0.001764
		
		xfile.WriteAttributeString("POSITION", (SingleToString(fXCm, "0.00") & ("," & SingleToString(fYCm, "0.00"))))
		xfile.WriteAttributeString("SIZE", (SingleToString(fWidthCm, "0.00") & ("," & SingleToString(fHeightCm, "0.00"))))

		If m_strXPath <> "" Then
			xfile.WriteAttributeString("XPATH", m_strXPath)
		End If

		WriteCommonXML(xfile, fXCm, fYCm, fWidthCm, fHeightCm, False)
		
        
        ' IMAGE_DATA is a child element, so it has to follow every IMAGE_ANNOTATION attribute and
        ' the common part.
        If (m_staticImageContent <> "") Then            
            xfile.WriteStartElement("IMAGE_DATA")
            ' The Base64 text is decoded and loaded as a bitmap only to read its pixel dimensions.
            ' Malformed Base64 makes FromBase64String throw, and bytes that are not a readable
            ' image make the Bitmap constructor throw. Either exception propagates out of
            ' WriteXML. The Using blocks dispose the stream and bitmap on both normal and
            ' exceptional exit.
            Using imageStream As New System.IO.MemoryStream(Convert.FromBase64String(m_staticImageContent))
                Using staticImage As New Bitmap(imageStream)
                ' WIDTH and HEIGHT are the image's own size in pixels, not the field's size in
                ' centimetres.
                xfile.WriteAttributeString("WIDTH", staticImage.Width.ToString())
                xfile.WriteAttributeString("HEIGHT", staticImage.Height.ToString())                
                End Using
            End Using            
            ' The stored Base64 text is written exactly as held, not re-encoded from the decoded
            ' bitmap.
            xfile.WriteAttributeString("ATTACHMENT_CONTENT", m_staticImageContent)
            xfile.WriteEndElement()
        End If
        

        ' Closes IMAGE_ANNOTATION after the optional IMAGE_DATA child, whether or not that child
        ' was written.
        xfile.WriteEndElement()
		
	End Sub
	
End Class
