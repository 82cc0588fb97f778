#Region "Imports"
Imports System.Xml
Imports System.Text
Imports TalroVel.MiForms
#End Region

''' <summary>
''' A freehand ink field. It exports to XML and to a PDF text field, and adds a required-entry check
''' to the generated script.
''' </summary>
<Serializable()> Public Class MFFreeform
	Inherits MFFormControl

#Region "Public Properties"
	''' <summary>
	''' Values are not contiguous, and 1 has no member. A Type outside these values writes no TYPE
	''' attribute.
	''' </summary>
	Public Enum FreeformType
		Diagram = 0
		Signature = 2
		Text = 3
	End Enum
	Public Property Type() As FreeformType
		Get
			Return m_nType
		End Get
		Set(ByVal Value As FreeformType)
			m_nType = Value
		End Set
	End Property

	Public Property AutoRecognize() As Boolean
		Get
			Return m_bAutoRecognize
		End Get
		Set(ByVal Value As Boolean)
			m_bAutoRecognize = Value
		End Set
	End Property
	Public Property Lexicon() As MFCTextGroup.CTextFieldLexicon
		Get
			Return m_nLexicon
		End Get
		Set(ByVal Value As MFCTextGroup.CTextFieldLexicon)
			m_nLexicon = Value
		End Set
	End Property
	Public Property CustomLexicon() As String
		Get
			Return m_strCustomLexicon
		End Get
		Set(ByVal Value As String)
			m_strCustomLexicon = Value
		End Set
	End Property

	Public Property WebInkingCanvas() As Boolean
		Get
			Return m_bWebInkingCanvas
		End Get
		Set(ByVal Value As Boolean)
			m_bWebInkingCanvas = Value
		End Set
	End Property

	Public ReadOnly Property LexiconString() As String
		Get
			Return MFCTextGroup.LexiconToString(m_nLexicon)
		End Get
	End Property
#End Region

#Region "Private Members"
	Private m_bAutoRecognize As Boolean = False
	Private m_nLexicon As MFCTextGroup.CTextFieldLexicon = MFCTextGroup.CTextFieldLexicon.Text
	Private m_strCustomLexicon As String = ""
	Private m_bWebInkingCanvas As Boolean = True ' Does Enterprise Web browser display an inking canvas control for this field 
	' on the web page (Solutions Apps do not use this web page).  ON by default to provide backwards compatibility with EW forms.
	' Can be set FALSE from Forms Designer
	Private m_nType As FreeformType = FreeformType.Diagram
#End Region

#Region "Constructor/Destructor"
	Public Sub New()
		m_shapeType = MFForm.ShapeType.Freeform
		m_strRuntimeTypeName = "Freeform"
		m_nIconIndex = 11
	End Sub
#End Region

#Region "Overridable Methods"

	Public Sub WriteXML(xfile As XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
		Dim nxLeft As Single, nxTop As Single, nxWidth As Single, nxHeight As Single

		xfile.WriteStartElement("FREEFORM")
		xfile.WriteAttributeString("NAME", m_strName)
		xfile.WriteAttributeString("TAB_ORDER", CStr(m_nTabOrder))
		xfile.WriteAttributeString("DESCRIPTION", m_strDescription)
		xfile.WriteAttributeString("CAPTION", m_strCaption)
		Select Case Type
			Case FreeformType.Diagram
				xfile.WriteAttributeString("TYPE", "DIAGRAM")
			Case FreeformType.Signature
				xfile.WriteAttributeString("TYPE", "SIGNATURE")
			Case FreeformType.Text
				xfile.WriteAttributeString("TYPE", "TEXT")
		End Select
		xfile.WriteAttributeString("WEBGROUP", m_strWebGroup)
		xfile.WriteAttributeString("WEBDESCRIPTION", m_strWebDescription)

		' Values other than 0 or 1 omit this attribute, and likewise for WEBCAPTION_DISPLAY.
		If m_nWebDescriptionDisplay = 0 Then ' Default, matching Enterprise Web
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "ABOVE")
		ElseIf m_nWebDescriptionDisplay = 1 Then
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "BELOW")
		End If

		If m_nWebCaptionDisplay = 0 Then ' Default, matching Enterprise Web
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "DISPLAY")
		ElseIf m_nWebCaptionDisplay = 1 Then
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "HIDE")
		End If

		If m_bWebAutoCorrect = True Then ' Default
			xfile.WriteAttributeString("WEBAUTOCORRECT", "YES")
		Else
			xfile.WriteAttributeString("WEBAUTOCORRECT", "NO")
		End If
		If m_bWebAutoCaps = True Then ' Default
			xfile.WriteAttributeString("WEBAUTOCAPS", "YES")
		Else
			xfile.WriteAttributeString("WEBAUTOCAPS", "NO")
		End If
		If m_bWebAutoExpand = True Then ' Default
			xfile.WriteAttributeString("WEBAUTOEXPAND", "YES")
		Else
			xfile.WriteAttributeString("WEBAUTOEXPAND", "NO")
		End If
		If m_bWebInkingCanvas = True Then
			xfile.WriteAttributeString("WEB_DISPLAY_INKING_CANVAS", "YES")
		Else
			xfile.WriteAttributeString("WEB_DISPLAY_INKING_CANVAS", "NO")
		End If
		If m_bWebTextBox = True Then
			xfile.WriteAttributeString("WEB_DISPLAY_TEXT_BOX", "YES")
		Else
			xfile.WriteAttributeString("WEB_DISPLAY_TEXT_BOX", "NO")
		End If

		' Written only when set; no "NO" value is ever emitted.
		If m_bCarryover Then xfile.WriteAttributeString("CARRYOVER", "YES")
		If m_bAutoRecognize Then
			xfile.WriteAttributeString("AUTO_RECOGNIZE", "YES")
		Else
			xfile.WriteAttributeString("AUTO_RECOGNIZE", "NO")
		End If

		xfile.WriteAttributeString("LEXICON", LexiconString)
		If (m_nLexicon = MFCTextGroup.CTextFieldLexicon.Custom) Then
			xfile.WriteAttributeString("CUSTOM_LEXICON", CustomLexicon)
		End If

		Dim xshape As POLARDRAW20Lib.Shape
		Dim nLeft As Integer, nRight As Integer, nTop As Integer, nBottom As Integer

		'Dump out all the control info
		xshape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)

		' the Left and Top may be the right and bottom on landscape or reversed pages
		nLeft = xshape.Left
		nRight = xshape.Right
		nTop = xshape.Top
		nBottom = xshape.Bottom

		' correct for that indexing and getting the total on the page
		nxLeft = CSng(Math.Min(nLeft, nRight) * 0.001764)
		nxTop = CSng(Math.Min(nTop, nBottom) * 0.001764)
		nxWidth = CSng(Math.Abs(nRight - nLeft) * 0.001764)
		nxHeight = CSng(Math.Abs(nBottom - nTop) * 0.001764)
		xfile.WriteAttributeString("POSITION", Culture.SingleToString(nxLeft, "0.00") & "," & Culture.SingleToString(nxTop, "0.00"))
		xfile.WriteAttributeString("SIZE", Culture.SingleToString(nxWidth, "0.00") & "," & Culture.SingleToString(nxHeight, "0.00"))

		If Me.m_strXPath <> "" Then
			xfile.WriteAttributeString("XPATH", m_strXPath)
		End If

		WriteCommonXML(xfile, nxLeft, nxTop, nxWidth, nxHeight, False)

		xfile.WriteEndElement() 'FREEFORM
	End Sub

	''' <summary>
	''' Page units divided by TwipsPerPoint give PDF points, so 1440 / 20 = 72. PDF measures from the bottom,
	''' so the top is the page's vertical extent minus the shape top. That extent is Width on
	''' landscape pages. On an 11-inch page, 15840, a top of 1440 gives 720. CInt rounds each value
	''' to whole points.
	''' </summary>
	Public Overrides Function BuildPDFForm(ByRef xfields As AFORMAUTLib.Fields, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, pagenum As Integer, xprefs As DrawingPrefs) As Boolean
		Dim nLeftPt As Integer, nTopPt As Integer, nWidthPt As Integer, nHeightPt As Integer
		Dim xshape As POLARDRAW20Lib.Shape
		Dim xfield As AFORMAUTLib.Field

		xshape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)

		'convert shapes to PDF measurements and place where we think is appropriate
		nLeftPt = CInt(Math.Min(xshape.Left, xshape.Right) / TwipsPerPoint)

		If xpd.ActivePage.Landscape Then
			nTopPt = CInt((xpd.ActivePage.Width - Math.Min(xshape.Top, xshape.Bottom)) / TwipsPerPoint)
		Else
			nTopPt = CInt((xpd.ActivePage.Height - Math.Min(xshape.Top, xshape.Bottom)) / TwipsPerPoint)
		End If

		nWidthPt = CInt(Math.Abs(xshape.Width) / TwipsPerPoint)
		nHeightPt = CInt(Math.Abs(xshape.Height) / TwipsPerPoint)
		' The field's bottom is top minus height, since y grows upward in PDF.
		xfield = CType(xfields.Add(Me.GetPDFSafeName, "text", CShort(pagenum), nLeftPt, nTopPt, nLeftPt + nWidthPt, nTopPt - nHeightPt), AFORMAUTLib.Field)

		' For example, a 12-point font makes fields taller than 18 points multiline.
		If nHeightPt > 1.5 * xprefs.FontSize Then
			xfield.IsMultiline = True
		Else
			xfield.IsMultiline = False
		End If
		xfield.TextFont = Me.GetPDFSafeFont(xprefs.FontTypeface)
		xfield.TextSize = CShort(xprefs.FontSize)
		Return True
	End Function

#Region "Script Methods"
	Public Overrides Function BuildAutoScript() As String
		Dim sb As New StringBuilder
		If Required = True Then
			' The generated line treats either a non-empty value or any ink as filled. The field
			' is referenced by its name with an underscore prefix.
			sb.Append("       Me.FormControlRequired(_" & m_strName & ", (_" & m_strName & ".Value <> """") Or (_" & m_strName & ".HasInk()))" & vbCrLf)
		End If

		BuildAutoScript = sb.ToString
	End Function
#End Region
#End Region

End Class
