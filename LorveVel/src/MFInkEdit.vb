Imports System
Imports System.Drawing
Imports System.Xml
Imports TalroVel.MiForms

<Serializable()> _
Public Class MFInkEdit
	Inherits MFFormControl

#Region " Private Member Variables "
	''' <summary>
	''' With this default, the output carries LEXICON="DEFAULT".
	''' </summary>
	Private m_nLexicon As LexiconType = LexiconType.LTDEFAULT
	Private m_bSingleline As Boolean = False
	Private m_bInkEnabled As Boolean = True
	Private m_strTypeface As String = "Arial"
	''' <summary>
	''' The string "12" is converted to the integer 12 when the instance is built.
	''' </summary>
	Private m_nTypesize As Int32 = "12"
	Private m_nTypeColor As Color = Color.Black
	Private _bBold As Boolean = False
	Private _bItalics As Boolean = False
	Private _bUnderline As Boolean = False
	Private _bStrike As Boolean = False
#End Region

#Region " Public Enumerations "
	Enum LexiconType
		NONE
		LTDEFAULT
		ONECHAR
		UPPERCHAR
		DIGIT
		NUMBER
		PERCENT
		CURRENCY
		LTDATE
		TIME
		POSTALCODE
		TELEPHONE
		EMAIL
		WEB
		FILENAME
		SYSDICT
		WORDLIST
	End Enum
#End Region

#Region " Public Methods "
#End Region

#Region " Public Properties "
	Public Property SingleLine() As Boolean
		Get
			Return m_bSingleline
		End Get
		Set(ByVal Value As Boolean)
			m_bSingleline = Value
		End Set
	End Property

	Public Property InkEnabled() As Boolean
		Get
			Return m_bInkEnabled
		End Get
		Set(ByVal Value As Boolean)
			m_bInkEnabled = Value
		End Set
	End Property

	Public Property Lexicon() As LexiconType
		Get
			Return m_nLexicon
		End Get
		Set(ByVal Value As LexiconType)
			m_nLexicon = Value
		End Set
	End Property

	''' <summary>
	''' Gives the XML token for Lexicon. LTDATE and LTDEFAULT map to DATE and DEFAULT, because Date
	''' and Default are reserved words in Visual Basic. Case Else returns "", which makes WriteXML
	''' leave LEXICON out.
	''' </summary>
	Public ReadOnly Property LexiconString() As String
		Get
			Select Case m_nLexicon
				Case LexiconType.CURRENCY
					Return "CURRENCY"
				Case LexiconType.DIGIT
					Return "DIGIT"
				Case LexiconType.EMAIL
					Return "EMAIL"
				Case LexiconType.FILENAME
					Return "FILENAME"
				Case LexiconType.LTDATE
					Return "DATE"
				Case LexiconType.LTDEFAULT
					Return "DEFAULT"
				Case LexiconType.NONE
					Return "NONE"
				Case LexiconType.NUMBER
					Return "NUMBER"
				Case LexiconType.ONECHAR
					Return "ONECHAR"
				Case LexiconType.PERCENT
					Return "PERCENT"
				Case LexiconType.POSTALCODE
					Return "POSTALCODE"
				Case LexiconType.SYSDICT
					Return "SYSDICT"
				Case LexiconType.TELEPHONE
					Return "TELEPHONE"
				Case LexiconType.TIME
					Return "TIME"
				Case LexiconType.UPPERCHAR
					Return "UPPERCHAR"
				Case LexiconType.WEB
					Return "WEB"
				Case LexiconType.WORDLIST
					Return "WORDLIST"
				Case Else
					Return ""
			End Select
		End Get
	End Property

	Public Property Typeface() As String
		Get
			Return m_strTypeface
		End Get
		Set(ByVal Value As String)
			m_strTypeface = Value
		End Set
	End Property

	Public Property TypeSize() As Int32
		Get
			Return m_nTypesize
		End Get
		Set(ByVal Value As Int32)
			m_nTypesize = Value
		End Set
	End Property

	''' <summary>
	''' The color is exposed as a packed ARGB integer, so Color.Black reads as -16777216. The COLOR
	''' attribute keeps only R, G and B and drops the alpha.
	''' </summary>
	Public Property TypeColor() As Int32
		Get
			Return m_nTypeColor.ToArgb
		End Get
		Set(ByVal Value As Int32)
			m_nTypeColor = Color.FromArgb(Value)
		End Set
	End Property

	Public Property Bold() As Boolean
		Get
			Return _bBold
		End Get
		Set(ByVal Value As Boolean)
			_bBold = Value
		End Set
	End Property

	Public Property Italics() As Boolean
		Get
			Return _bItalics
		End Get
		Set(ByVal Value As Boolean)
			_bItalics = Value
		End Set
	End Property

	Public Property Underline() As Boolean
		Get
			Return _bUnderline
		End Get
		Set(ByVal Value As Boolean)
			_bUnderline = Value
		End Set
	End Property

	Public Property StrikeOut() As Boolean
		Get
			Return _bStrike
		End Get
		Set(ByVal Value As Boolean)
			_bStrike = Value
		End Set
	End Property
#End Region

	Public Sub New()
		' this implementation defines how MFInkEdit 
		' handles creating new instances of 
		' itself

		' Specify Shape-specific attributes
		m_shapeType = MFForm.ShapeType.InkEdit
		m_strRuntimeTypeName = "TalroVel.MiForms.InkEdit"
		m_nIconIndex = 16
	End Sub

#Region " Other Methods "
	''' <summary>
	''' Builds a PDF text field over the drawing shape. Shape coordinates are divided by TwipsPerPoint and
	''' stored in Integers, which round to the nearest value with halves going to even: 1440 gives
	''' 72, and 50 gives 2.
	''' </summary>
	Public Overrides Function BuildPDFForm(ByRef xfields As AFORMAUTLib.Fields, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, ByVal pagenum As Integer, ByVal xprefs As DrawingPrefs) As Boolean
		Dim l As Integer
		Dim t As Integer
		Dim w As Integer
		Dim h As Integer

		Dim xshape As POLARDRAW20Lib.Shape
		xshape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)

		l = Math.Min(xshape.Left, xshape.Right) / TwipsPerPoint
		' The PDF rectangle counts up from the page bottom, so the top edge is the page extent
		' minus the shape's smaller Top. A landscape page uses Width as that extent.
		If xpd.ActivePage.Landscape Then
			t = (xpd.ActivePage.Width - Math.Min(xshape.Top, xshape.Bottom)) / TwipsPerPoint
		Else
			t = (xpd.ActivePage.Height - Math.Min(xshape.Top, xshape.Bottom)) / TwipsPerPoint
		End If
		w = Math.Abs(xshape.Width) / TwipsPerPoint
		h = Math.Abs(xshape.Height) / TwipsPerPoint

		Dim xfield As AFORMAUTLib.Field
		' The corners are passed as left, top, right, bottom, so the bottom is t - h.
		xfield = xfields.Add(GetPDFSafeName(), "text", CType(pagenum, Short), l, t, l + w, t - h)

		' The field is multiline only when the box is more than one and a half lines tall. With
		' font size 12, h must exceed 18.
		If h > 1.5 * xprefs.FontSize Then
			xfield.IsMultiline = True
		Else
			xfield.IsMultiline = False
		End If
		' The PDF field takes its font from the drawing preferences. This control's Typeface,
		' TypeSize and TypeColor are not used here.
		xfield.TextFont = GetPDFSafeFont(xprefs.FontTypeface)
		xfield.TextSize = CType(xprefs.FontSize, Short)

		Return True
	End Function

	''' <summary>
	''' Writes the INKEDIT element. All attributes go out before WriteCommonXML, which receives the
	''' unrounded position and size.
	''' </summary>
	Sub WriteXML(ByVal xfile As XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
		' VERSION 3.5 Updates

		xfile.WriteStartElement("INKEDIT")

		' Write additional attributes:

		' * NAME [String, optional] 
		' VERSION 3.53 Updates
		xfile.WriteAttributeString("NAME", m_strName)

		xfile.WriteAttributeString("TAB_ORDER", m_nTabOrder)
		' * DESCRIPTION [String, optional] 
		xfile.WriteAttributeString("DESCRIPTION", m_strDescription)
		' * CAPTION [String, optional] 
		xfile.WriteAttributeString("CAPTION", m_strCaption)
		' * WEBGROUP [String, optional] 
		xfile.WriteAttributeString("WEBGROUP", m_strWebGroup)

		' * WEBDESCRIPTION [String, optional] 
		xfile.WriteAttributeString("WEBDESCRIPTION", m_strWebDescription)
		' * WEBDESCRIPTION_DISPLAY [String, optional] 
		'     Choices: ABOVE, BELOW
		If m_nWebDescriptionDisplay = 0 Then
			' Only 0 and 1 map to a value; any other setting writes no WEBDESCRIPTION_DISPLAY.
			' WEBCAPTION_DISPLAY below follows the same rule.
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "ABOVE")
		ElseIf m_nWebDescriptionDisplay = 1 Then
			xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "BELOW")
		End If

		' * WEBCAPTION_DISPLAY [String, optional] 
		'      Choices: DISPLAY, HIDE
		If m_nWebCaptionDisplay = 0 Then
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "DISPLAY")
		ElseIf m_nWebCaptionDisplay = 1 Then
			xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "HIDE")
		End If

		' * WEBAUTOCORRECT [String, optional] 
		'      Choices: YES, NO
		If m_bWebAutoCorrect Then
			xfile.WriteAttributeString("WEBAUTOCORRECT", "YES")
		Else
			xfile.WriteAttributeString("WEBAUTOCORRECT", "NO")
		End If

		' * WEBAUTOCAPS [String, optional] 
		'      Choices: YES, NO
		If m_bWebAutoCaps Then
			xfile.WriteAttributeString("WEBAUTOCAPS", "YES")
		Else
			xfile.WriteAttributeString("WEBAUTOCAPS", "NO")
		End If

		' * WEBAUTOEXPAND [String, optional] 
		'      Choices: YES, NO
		If m_bWebAutoExpand Then
			xfile.WriteAttributeString("WEBAUTOEXPAND", "YES")
		Else
			xfile.WriteAttributeString("WEBAUTOEXPAND", "NO")
		End If

		' * CARRYOVER [String, optional] 
		'      Choices: YES
		If m_bCarryover Then
			' CARRYOVER and the font styles below are written only when true. Their absence is the
			' only sign of false.
			xfile.WriteAttributeString("CARRYOVER", "YES")
		End If

		Dim xshape As POLARDRAW20Lib.Shape
		xshape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)
		Dim ixLeft As Integer
		Dim ixRight As Integer
		Dim ixTop As Integer
		Dim ixBottom As Integer
		ixLeft = xshape.Left
		ixRight = xshape.Right
		ixTop = xshape.Top
		ixBottom = xshape.Bottom
		Dim sX As Single
		Dim sY As Single
		Dim sW As Single
		Dim sH As Single
		' Min and Abs keep the values positive when the shape was drawn right to left or bottom to
		' top. Each unit is scaled by 0.001764, so an edge at 1000 gives 1.764, written as "1.76".
		sX = Math.Min(ixLeft, ixRight) * 0.001764
		sY = Math.Min(ixTop, ixBottom) * 0.001764
		sW = Math.Abs(ixRight - ixLeft) * 0.001764
		sH = Math.Abs(ixBottom - ixTop) * 0.001764

		' * POSITION [Single, in Inches, both values required] 
		xfile.WriteAttributeString("POSITION", Culture.SingleToString(sX, "0.00") & "," & Culture.SingleToString(sY, "0.00"))

		' * SIZE [Single, in Inches, both values required] 
		xfile.WriteAttributeString("SIZE", Culture.SingleToString(sW, "0.00") & "," & Culture.SingleToString(sH, "0.00"))

		' * SINGLE_LINE [String, optional] 
		'      Choices: YES, NO
		If m_bSingleline Then
			xfile.WriteAttributeString("SINGLE_LINE", "YES")
		Else
			xfile.WriteAttributeString("SINGLE_LINE", "NO")
		End If

		' * INK_ENABLED [String, optional] 
		'      Choices: YES, NO
		' VERSION 3.53 Updates
		If m_bInkEnabled Then
			xfile.WriteAttributeString("INK_ENABLED", "YES")
		Else
			xfile.WriteAttributeString("INK_ENABLED", "NO")
		End If

		' * TYPEFACE [String, optional] 
		xfile.WriteAttributeString("TYPEFACE", m_strTypeface)

		' * TYPESIZE [String, optional] 
		xfile.WriteAttributeString("TYPESIZE", m_nTypesize)

		' * COLOR [String, optional] 
		xfile.WriteAttributeString("COLOR", m_nTypeColor.R & "," & m_nTypeColor.G & "," & m_nTypeColor.B)

		If Me.Bold = True Then
			' * BOLD [String, optional] 
			'      Choices: YES
			xfile.WriteAttributeString("BOLD", "YES")
		End If

		If Me.Italics = True Then
			' * ITALICS [String, optional] 
			'      Choices: YES
			xfile.WriteAttributeString("ITALICS", "YES")
		End If

		If Me.Underline = True Then
			' * UNDERLINE [String, optional] 
			'      Choices: YES
			xfile.WriteAttributeString("UNDERLINE", "YES")
		End If

		If Me.StrikeOut = True Then
			' * STRIKE [String, optional] 
			'      Choices: YES		
			xfile.WriteAttributeString("STRIKE", "YES")
		End If

		' * LEXICON [String, optional] 
		'      Choices: NONE, DEFAULT, ONECHAR, UPPERCHAR, DIGIT, 
		'      NUMBER, PERCENT, CURRENCY, DATE, TIME, POSTALCODE, 
		'      TELEPHONE, EMAIL, WEB, FILENAME, SYSDICT, WORDLIST
		If Not String.IsNullOrEmpty(Me.LexiconString) Then xfile.WriteAttributeString("LEXICON", Me.LexiconString)

		If Not String.IsNullOrEmpty(m_strXPath) Then xfile.WriteAttributeString("XPATH", m_strXPath)

		' This is called before WriteEndElement, so whatever it writes lands inside INKEDIT.
		WriteCommonXML(xfile, sX, sY, sW, sH, False)

		xfile.WriteEndElement()
	End Sub
#End Region

End Class
