' Holds the settings for one image to be produced from a form: a whole page, a rectangular region,
' or a single field, along with its format, resolution, colour depth, output delivery, ink view
' mode and background flag. The properties only store and return values, and none of them are
' checked. WriteXML turns the enum values into fixed keywords and writes everything as the
' attributes of a single IMAGEMAP element. The Type setting decides which location attributes are
' written, and OutputType decides whether an image path is written.
Imports System
Imports System.Xml

<Serializable()> _
Public Class MFImagemap

#Region " Private Member Variables "
	''' <summary>
	''' Defaults to -1 and is written as SEQ_NUM without any change, so an instance whose sequence
	''' number is never set still writes -1.
	''' </summary>
	Private m_nSeqNum As Integer = -1
	Private m_strMiField As String = ""
	Private m_strCustField As String = ""
	''' <summary>
	''' Not initialised, so it takes the first IMType member, Page, until Type is set.
	''' </summary>
	Private m_nType As IMType
	''' <summary>
	''' Written as PAGE_NUM only when Type is Page or Region, and ignored for Field.
	''' </summary>
	Private m_nPage As Int32 = 1
	''' <summary>
	''' X, Y, W and H are written only when Type is Region, formatted with the invariant culture so
	''' the decimal separator is always a period.
	''' </summary>
	Private m_fX As Single
	Private m_fY As Single
	Private m_fW As Single
	Private m_fH As Single
	Private m_nFormat As IMFormat = IMFormat.PNG
	''' <summary>
	''' Stored in dots per inch but written divided by 2.54, so the default of 72 is written as
	''' about 28.35.
	''' </summary>
	Private m_nResolution As Int32 = 72
	Private m_nColorDepth As Int32 = 24
	Private m_nOutputType As IMOutputType = IMOutputType.File
	''' <summary>
	''' Written as IMAGE_PATH only when OutputType is File, and left out for Mime and Blob.
	''' </summary>
	Private m_strImagePath As String = ""
	Private m_nViewMode As IMViewMode = IMViewMode.FieldValues
	Private m_bBackground As Boolean = True
#End Region

#Region " Public Enumerations "
	' description type
	Enum IMType
		Page
		Region
		Field
	End Enum 'IMType

	Enum IMFormat
		PNG
		JPEG
		TIFF
		BMP
		GIF
	End Enum 'IMFormat

	Enum IMOutputType
		[File]
		Mime
		Blob
	End Enum 'IMOutputType

	Enum IMViewMode
		FieldValues
		CleanInk
		AllInk
	End Enum 'IMViewMode
#End Region

#Region " Public Properties "
	Public Property SeqNum() As Int32
		Get
			Return m_nSeqNum
		End Get
		Set(ByVal Value As Int32)
			m_nSeqNum = Value
		End Set
	End Property

	Public Property MiField() As String
		Get
			Return m_strMiField
		End Get
		Set(ByVal Value As String)
			m_strMiField = Value
		End Set
	End Property

	Public Property CustField() As String
		Get
			Return m_strCustField
		End Get
		Set(ByVal Value As String)
			m_strCustField = Value
		End Set
	End Property

	Public Property Type() As IMType
		Get
			Return m_nType
		End Get
		Set(ByVal Value As IMType)
			m_nType = Value
		End Set
	End Property

	Public Property Page() As Integer
		Get
			Return m_nPage
		End Get
		Set(ByVal Value As Integer)
			m_nPage = Value
		End Set
	End Property

	Public Property X() As Single
		Get
			Return m_fX
		End Get
		Set(ByVal Value As Single)
			m_fX = Value
		End Set
	End Property

	Public Property Y() As Single
		Get
			Return m_fY
		End Get
		Set(ByVal Value As Single)
			m_fY = Value
		End Set
	End Property

	Public Property W() As Single
		Get
			Return m_fW
		End Get
		Set(ByVal Value As Single)
			m_fW = Value
		End Set
	End Property

	Public Property H() As Single
		Get
			Return m_fH
		End Get
		Set(ByVal Value As Single)
			m_fH = Value
		End Set
	End Property

	Public Property Resolution() As Integer
		Get
			Return m_nResolution
		End Get
		Set(ByVal Value As Integer)
			m_nResolution = Value
		End Set
	End Property

	Public Property ColorDepth() As Integer
		Get
			Return m_nColorDepth
		End Get
		Set(ByVal Value As Integer)
			m_nColorDepth = Value
		End Set
	End Property

	Public Property OutputType() As IMOutputType
		Get
			Return m_nOutputType
		End Get
		Set(ByVal Value As IMOutputType)
			m_nOutputType = Value
		End Set
	End Property

	Public Property ImagePath() As String
		Get
			Return m_strImagePath
		End Get
		Set(ByVal Value As String)
			m_strImagePath = Value
		End Set
	End Property

	Public Property Format() As IMFormat
		Get
			Return m_nFormat
		End Get
		Set(ByVal Value As IMFormat)
			m_nFormat = Value
		End Set
	End Property

	Public Property ViewMode() As IMViewMode
		Get
			Return m_nViewMode
		End Get
		Set(ByVal Value As IMViewMode)
			m_nViewMode = Value
		End Set
	End Property

	Public Property Background() As Boolean
		Get
			Return m_bBackground
		End Get
		Set(ByVal Value As Boolean)
			m_bBackground = Value
		End Set
	End Property
#End Region

	''' <summary>
	''' Writes a complete, self-contained IMAGEMAP element, so the writer must be at a point where a
	''' child element is allowed. Any enum value that falls outside its declared members matches no
	''' branch, and the matching attribute (TYPE, FORMAT, OUTPUT_TYPE or VIEW_MODE) is then left
	''' out.
	''' </summary>
	Sub WriteXML(ByVal xfile As XmlTextWriter)
		' VERSION 3.5301 Field Name Updates

		xfile.WriteStartElement("IMAGEMAP")

		' Write additional attributes:

		' * SEQ_NUM [Integer, required] 
		xfile.WriteAttributeString("SEQ_NUM", m_nSeqNum)

		' * CUST_FIELD [String, required] 
		xfile.WriteAttributeString("CUST_FIELD", m_strCustField)

		' * TYPE [String, required] 
		'      Choices: PAGE, REGION, FIELD
		If m_nType = IMType.Page Then
			xfile.WriteAttributeString("TYPE", "PAGE")
		ElseIf m_nType = IMType.Region Then
			xfile.WriteAttributeString("TYPE", "REGION")
		ElseIf m_nType = IMType.Field Then
			xfile.WriteAttributeString("TYPE", "FIELD")
		End If

		' Page and Region both carry a page number. Every other type, in practice Field, writes
		' MI_FIELD instead, so no single element carries both PAGE_NUM and MI_FIELD.
		If m_nType = IMType.Page Or m_nType = IMType.Region Then
			' * PAGE_NUM [Integer, required if TYPE=PAGE or TYPE=REGION] 
			xfile.WriteAttributeString("PAGE_NUM", m_nPage)

			' The region box is written with HEIGHT before WIDTH. A reader that looks attributes
			' up by name is not affected by this order.
			If m_nType = IMType.Region Then
				' Region attributes:
				' * X [Single, required if TYPE=REGION, in Inches] 
				xfile.WriteAttributeString("X", m_fX.ToString(System.Globalization.CultureInfo.InvariantCulture))

				' * Y [Single, required if TYPE=REGION, in Inches] 
				xfile.WriteAttributeString("Y", m_fY.ToString(System.Globalization.CultureInfo.InvariantCulture))

				' * HEIGHT [Single, required if TYPE=REGION, in Inches] 
				xfile.WriteAttributeString("HEIGHT", m_fH.ToString(System.Globalization.CultureInfo.InvariantCulture))

				' * WIDTH [Single, required if TYPE=REGION, in Inches] 
				xfile.WriteAttributeString("WIDTH", m_fW.ToString(System.Globalization.CultureInfo.InvariantCulture))

			End If
		Else
			' * MI_FIELD [String, required if TYPE=FIELD] 
			' NOTE: deprecated in Vol. 3, see Datapaths
			xfile.WriteAttributeString("MI_FIELD", m_strMiField)
		End If

		' * FORMAT [String, required] 
		'      Choices: PNG, JPEG, TIFF, BMP, GIF
		Select Case m_nFormat
			Case IMFormat.BMP
				xfile.WriteAttributeString("FORMAT", "BMP")
			Case IMFormat.JPEG
				xfile.WriteAttributeString("FORMAT", "JPEG")
			Case IMFormat.PNG
				xfile.WriteAttributeString("FORMAT", "PNG")
			Case IMFormat.TIFF
				xfile.WriteAttributeString("FORMAT", "TIFF")
			Case IMFormat.GIF
				xfile.WriteAttributeString("FORMAT", "GIF")
		End Select

		' * RESOLUTION [Integer, optional] 
		xfile.WriteAttributeString("RESOLUTION", (CType(m_nResolution, Single) / 2.54).ToString(System.Globalization.CultureInfo.InvariantCulture))

		' * COLORDEPTH [Integer, optional] 
		xfile.WriteAttributeString("COLORDEPTH", m_nColorDepth)

		' * OUTPUT_TYPE [String, required] 
		'      Choices: FILENAME, BINARY, MIME
		Select Case m_nOutputType
			' OUTPUT_TYPE uses its own keywords rather than the enum names: File is written as
			' FILENAME and Blob as BINARY.
			Case IMOutputType.File
				xfile.WriteAttributeString("OUTPUT_TYPE", "FILENAME")

				' * IMAGE_PATH [String, required if OUTPUT_TYPE=FILENAME] 
				xfile.WriteAttributeString("IMAGE_PATH", m_strImagePath)
			Case IMOutputType.Blob
				xfile.WriteAttributeString("OUTPUT_TYPE", "BINARY")
			Case IMOutputType.Mime
				xfile.WriteAttributeString("OUTPUT_TYPE", "MIME")
		End Select

		' * VIEW_MODE [String, required] 
		'      Choices: ALL_INK, CLEAN_INK, FIELD_VALUES
		Select Case m_nViewMode
			' The enum names are written in upper case with underscores between words, for example
			' CleanInk becomes CLEAN_INK.
			Case IMViewMode.FieldValues
				xfile.WriteAttributeString("VIEW_MODE", "FIELD_VALUES")
			Case IMViewMode.CleanInk
				xfile.WriteAttributeString("VIEW_MODE", "CLEAN_INK")
			Case IMViewMode.AllInk
				xfile.WriteAttributeString("VIEW_MODE", "ALL_INK")
		End Select

		' * BACKGROUND [String, optional] 
		'      Choices: YES, NO
		' VERSION 3.5 Updates
		If m_bBackground Then
			' BACKGROUND is written every time, as either YES or NO, even though the inline note
			' marks it as optional.
			xfile.WriteAttributeString("BACKGROUND", "YES")
		Else
			xfile.WriteAttributeString("BACKGROUND", "NO")
		End If

		' Closes IMAGEMAP. Every attribute must be written before this call, because none can be
		' added after it.
		xfile.WriteEndElement()
	End Sub

End Class
