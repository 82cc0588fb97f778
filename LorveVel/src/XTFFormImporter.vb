' Imports a packaged form file into the form view. Import strips a short text header from the
' file, turns the remaining bytes into a zip archive in a temporary folder, extracts it and loads
' form.fdx as XML. Form-wide defaults and the entry device are read first; then each formlayout
' goes to HandleLayout, which builds its pages through HandlePage. HandlePage first pre-reads
' named texts into _Labels, which are cleared per layout, so controls can take captions from them;
' it then passes every layout child to a handler that draws shapes on the current page of the
' drawing control or adds form controls. Positions arrive in FIU, become centimetres while parsing
' and twips when drawn, and any exception ends the import with False.
Option Strict Off
Option Explicit On
Imports TalroVel.MiForms
Imports System.IO
Imports System.Xml
Imports System.Collections.Generic
Imports System.Collections.Specialized

Public Class XTFFormImporter

	''' <summary>
	''' The form view being filled. Import sets it first, and every handler uses it to add pages,
	''' controls and validation rules and to reach the checkbox drawing preferences.
	''' </summary>
	Private _FormView As FormView
	''' <summary>
	''' Drawing control of the page being built. HandlePage takes it from the form view again for
	''' every page, so shape handlers must only run after HandlePage has set it.
	''' </summary>
	Private _PDControl As AxPOLARDRAW20Lib.AxPOLARDraw
	Private _ScratchPDControl As AxPOLARDRAW20Lib.AxPOLARDraw

	'defaults
	Private _FillFontFace As String = "Arial"
	''' <summary>
	''' Face and size for field controls in HandleField; the fillfont entry of formdefaults can
	''' replace them.
	''' </summary>
	Private _FillFontSize As Double = 10
	Private _TextFontFace As String = "Arial"
	''' <summary>
	''' Face and size used by text, labels and comboboxes; the textfont entry of formdefaults can
	''' replace them.
	''' </summary>
	Private _TextFontSize As Double = 10
	''' <summary>
	''' Background of fields, checkboxes, radio groups and comboboxes when the element has no
	''' backcolor child.
	''' </summary>
	Private _FieldBackColor As Color = Color.White
	Private _FontColor As Color = Color.Black
	''' <summary>
	''' Default outline width in centimetres, equal to FIUToCM(24): 24 / 7200 × 2.54. Shapes convert
	''' it to twips when they use it, which gives about 4.8 twips. A linewidth entry in formdefaults
	''' replaces it.
	''' </summary>
	Private _LineWidth As Double = 0.008466666666666667
	Private _LineColor As Color = Color.Black
	''' <summary>
	''' Fallback returned by ParseLineStyle when no recognised linestyle child is found.
	''' </summary>
	Private _LineStyle As POLARDRAW20Lib.polLineDash = POLARDRAW20Lib.polLineDash.pldSolid

	''' <summary>
	''' Set by HandleLayout: "pl" for a print layout, otherwise empty. It is put in front of page,
	''' field, checkbox, radio group, button and combobox names, so a print layout's controls get
	''' names that differ from the same names in another layout.
	''' </summary>
	Private _LayoutPrefix As String = ""
	''' <summary>
	''' Number of pages created by layouts already imported. HandlePage adds it to the 1-based page
	''' number to find the page index, so each layout's pages follow those of the previous layout.
	''' </summary>
	Private _LayoutPagePrefix As Integer = 0

	Private Enum LayoutType
		Display
		Print
		All
	End Enum

	''' <summary>
	''' Set from the layouttype attribute in HandleLayout.
	''' </summary>
	Private _LayoutType As LayoutType = LayoutType.All
	''' <summary>
	''' Fill used by HandleButton when the button has no backcolor child.
	''' </summary>
	Private _ButtonColor As Color = Color.FromArgb(212, 208, 200)

	Private Enum EntryDevices
		Keyboard
		Pen
		Tablet
		PDA
	End Enum
	''' <summary>
	''' Set by HandleEntryDevice. Pen adds an inset to comb fields, checkboxes and radio groups; the
	''' other values leave the controls as they are.
	''' </summary>
	Private _EntryDevice As EntryDevices = EntryDevices.Tablet

	''' <summary>
	''' Text, font and position of a named text or label. Controls that refer to it through a
	''' labelobject child use its text as their caption, and checkboxes also use its font. X and Y
	''' are in centimetres and are set only by PreparseText.
	''' </summary>
	Private Class LabelObject
		Public X As Double = 0
		Public Y As Double = 0
		Public _Text As String = ""
		Public _Name As String = ""
		Public _FontFace As String = "Arial"
		Public _FontSize As Double = 10
		Public _Bold As Boolean = False
		Public _Underline As Boolean = False
		Public _Italic As Boolean = False
		Public _FontColor As Color = Color.Black
	End Class

	''' <summary>
	''' Maps a label name to its LabelObject. PreparseText fills it before a page's elements are
	''' handled, and HandleLabel adds to it while they are handled. It is cleared at the start of
	''' each layout, so label names resolve only within one layout. Hashtable.Add throws on a
	''' repeated name, which ends the import.
	''' </summary>
	Private _Labels As Hashtable = New Hashtable()
	''' <summary>
	''' Label names whose single-segment text HandleText does not draw, because a control shows that
	''' text as its caption. Cleared at the start of each layout.
	''' </summary>
	Private _NonCreateText As StringCollection = New StringCollection()

	' Version numbers we know we can import
	Const _KnownContainerFileVersion As String = "1"
	''' <summary>
	''' Import compares these with the version fields read from the file header; on a mismatch it
	''' asks the user whether to go on.
	''' </summary>
	Const _KnownFormDefinitionVersionLevel As String = "3"

	''' <summary>
	''' Name of the page being built, including _LayoutPrefix; every control gets "Page
	''' &lt;name&gt;" as its web group. It keeps its previous value when a page has no name
	''' attribute.
	''' </summary>
	Private _CurrentPageName As String
	''' <summary>
	''' Temporary folder that holds the extracted archive. HandleImage resolves image sources
	''' relative to it, and Import deletes it after a successful import.
	''' </summary>
	Private _XTFPath As String

	' Returns True when candidatePath resolves to a location below baseFolder
	Private Function IsInsideFolder(ByVal baseFolder As String, ByVal candidatePath As String) As Boolean
		Dim baseFull As String = Path.GetFullPath(baseFolder)
		' The trailing separator stops a sibling folder that shares the prefix from matching: with
		' base C:\tmp\XTF_1, the path C:\tmp\XTF_10\a.png does not start with C:\tmp\XTF_1\.
		If Not baseFull.EndsWith(Path.DirectorySeparatorChar.ToString()) Then baseFull = baseFull & Path.DirectorySeparatorChar.ToString()
		Dim candidateFull As String = Path.GetFullPath(candidatePath)
		' GetFullPath resolves "..", so a source such as ..\x.png, combined with the base folder,
		' lands outside it and is rejected. The comparison ignores case.
		Return candidateFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
	End Function

	' Converts FIU to Inches
	' 7200 FIU = 1"
	Private Function FIUToInch(ByVal FIU As Double) As Double
		' Example: 3600 FIU gives 0.5 inch.
		FIUToInch = FIU / 7200
	End Function

	' Converts from FIU to centimetres
	Private Function FIUToCM(ByVal FIU As Double) As Double
		' Example: 7200 FIU gives 1 inch, which is 2.54 cm.
		FIUToCM = FIUToInch(FIU) * 2.54
	End Function

	' Converts from centimetres to twips
	Private Function CMToTwips(ByVal CM As Double) As Double
		' The factor is 1440 twips per inch divided by 2.54 cm per inch. Together with FIUToCM, 5
		' FIU make one twip: 3600 FIU → 1.27 cm → 720 twips.
		CMToTwips = CM * 566.92913
	End Function

	' Converts from twips to centimetres
	Private Function TwipsToCM(ByVal Twips As Double) As Double
		' Inverse of CMToTwips. HandleText uses it to compare shape edges, which the control
		' reports in twips, with positions kept in centimetres.
		TwipsToCM = Twips / 566.92913
	End Function

	' Convert color from "217,126,16" to Color
	Private Function GetColor(ByVal strColor As String) As Color
		Dim strArray() As String

		' "none", in any letter case, means no colour; callers treat Transparent as "do not fill".
		If String.Compare(strColor, "none", True) = 0 Then
			GetColor = Color.Transparent
			Exit Function
		End If

		strArray = strColor.Split(","c)
		' The first three comma-separated parts are red, green and blue, and any further parts are
		' ignored. Fewer than three parts, a part that is not a number, or a value above 255
		' throws, which aborts the whole import.
		GetColor = Color.FromArgb(Convert.ToInt32(strArray(0)), Convert.ToInt32(strArray(1)), Convert.ToInt32(strArray(2)))
	End Function

	' Convert string value to boolean.
	Private Function GetBool(ByVal strValue As String) As Boolean
		Try
			' Only a positive integer counts as true: "1" and "2" give True, while "0", "-1",
			' "true" and other unparsable text give False. Text that cannot be parsed gives False
			' because the conversion exception is swallowed.
			If Convert.ToInt32(strValue) > 0 Then
				GetBool = True
				Exit Function
			End If
		Catch
		End Try
		GetBool = False
	End Function

	' Handles the formdefaults defined in the XTF file.
	Private Sub HandleFormDefaults(ByVal defaultsElement As XmlElement)
		Dim element As XmlElement
		Dim attribute As XmlAttribute

		' The loop variable is typed XmlElement, so each child node is cast to it; this section
		' must hold element children only. A later entry with the same name overwrites an earlier
		' one.
		For Each element In defaultsElement.ChildNodes
			If String.Compare(element.Name, "fillfont", True) = 0 Then
				For Each attribute In element.Attributes
					If String.Compare(attribute.Name, "font", True) = 0 Then
						_FillFontFace = attribute.Value
					ElseIf String.Compare(attribute.Name, "size", True) = 0 Then
						' The font size keeps its fractional part here. Controls round it with
						' CInt later, so 10.5 becomes 10 and 11.5 becomes 12.
						_FillFontSize = Culture.ConvertToDouble(attribute.Value)
					End If
				Next
			ElseIf String.Compare(element.Name, "textfont", True) = 0 Then
				For Each attribute In element.Attributes
					If String.Compare(attribute.Name, "font", True) = 0 Then
						_TextFontFace = attribute.Value
					ElseIf String.Compare(attribute.Name, "size", True) = 0 Then
						_TextFontSize = Culture.ConvertToDouble(attribute.Value)
					End If
				Next
			ElseIf String.Compare(element.Name, "fieldbackcolor", True) = 0 Then
				' fieldbackcolor is element text in R,G,B form, while the font entries use
				' attributes.
				_FieldBackColor = GetColor(element.InnerText)
			ElseIf String.Compare(element.Name, "linewidth", True) = 0 Then
				' The line width is given in FIU and stored in centimetres, like every position
				' during parsing.
				_LineWidth = FIUToCM(Convert.ToInt32(element.InnerText))
			End If
		Next
	End Sub

	' Handles the entrydevice defined in the XTF file.
	Private Sub HandleEntryDevice(ByVal entryElement As XmlElement)
		' There are four possible values here: keyboard, pen, tablet, PDA
		If String.Compare(entryElement.InnerText, "keyboard", True) = 0 Then
			_EntryDevice = EntryDevices.Keyboard
		ElseIf String.Compare(entryElement.InnerText, "pen", True) = 0 Then
			_EntryDevice = EntryDevices.Pen
		ElseIf String.Compare(entryElement.InnerText, "tablet", True) = 0 Then
			_EntryDevice = EntryDevices.Tablet
		ElseIf String.Compare(entryElement.InnerText, "pda", True) = 0 Then
			' Text that matches none of the four values keeps the previous device, which is Tablet
			' unless set earlier.
			_EntryDevice = EntryDevices.PDA
		End If
	End Sub

	' General routine used to parse line color for various shapes in the file
	Private Function ParseLineColor(ByVal shapeElement As XmlElement) As Color
		Dim shapeChildElement As XmlElement

		' The first linecolor child wins; _LineColor, which is black, is the fallback.
		For Each shapeChildElement In shapeElement.ChildNodes
			If String.Compare(shapeChildElement.Name, "linecolor", True) = 0 Then
				ParseLineColor = GetColor(shapeChildElement.InnerText)
				Exit Function
			End If
		Next
		ParseLineColor = _LineColor
	End Function

	' General routine used to parse background color for various shapes in the file
	Private Function ParseBackColor(ByVal shapeElement As XmlElement, ByVal defaultColor As Color) As Color
		Dim shapeChildElement As XmlElement

		For Each shapeChildElement In shapeElement.ChildNodes
			' Same first-match rule as ParseLineColor, but the caller chooses the fallback:
			' Transparent for drawn shapes so they stay unfilled, or the field colour for
			' controls.
			If String.Compare(shapeChildElement.Name, "backcolor", True) = 0 Then
				ParseBackColor = GetColor(shapeChildElement.InnerText)
				Exit Function
			End If
		Next
		ParseBackColor = defaultColor
	End Function

	' General routine used to parse font color for various shapes in the file
	Private Function ParseFontColor(ByVal shapeElement As XmlElement, ByVal defaultColor As Color) As Color
		Dim shapeAttribute As XmlAttribute

		For Each shapeAttribute In shapeElement.Attributes
			' Unlike line and back colours, the font colour is read from an attribute of the
			' element itself, not from a child element.
			If String.Compare(shapeAttribute.Name, "fontcolor", True) = 0 Then
				ParseFontColor = GetColor(shapeAttribute.Value)
				Exit Function
			End If
		Next
		ParseFontColor = defaultColor
	End Function

	' General routine used to parse line style for various shapes in the file
	Private Function ParseLineStyle(ByVal shapeElement As XmlElement) As POLARDRAW20Lib.polLineDash
		Dim shapeChildElement As XmlElement

		For Each shapeChildElement In shapeElement.ChildNodes
			' A linestyle child with unknown text is skipped and the search goes on with later
			' children; if none matches, the solid default is returned.
			If String.Compare(shapeChildElement.Name, "linestyle", True) = 0 Then
				If String.Compare(shapeChildElement.InnerText, "solid", True) = 0 Then
					ParseLineStyle = POLARDRAW20Lib.polLineDash.pldSolid
					Exit Function
				ElseIf String.Compare(shapeChildElement.InnerText, "dash", True) = 0 Then
					ParseLineStyle = POLARDRAW20Lib.polLineDash.pldDash
					Exit Function
				ElseIf String.Compare(shapeChildElement.InnerText, "dot", True) = 0 Then
					ParseLineStyle = POLARDRAW20Lib.polLineDash.pldDot
					Exit Function
				ElseIf String.Compare(shapeChildElement.InnerText, "dashdot", True) = 0 Then
					ParseLineStyle = POLARDRAW20Lib.polLineDash.pldDashDot
					Exit Function
				ElseIf String.Compare(shapeChildElement.InnerText, "dashdotdot", True) = 0 Then
					ParseLineStyle = POLARDRAW20Lib.polLineDash.pldDashDotDot
					Exit Function
				End If
			End If
		Next
		ParseLineStyle = _LineStyle
	End Function

	' Handles the line elements defined in the XTF file.
	Private Sub HandleLine(ByVal lineElement As XmlElement)
		Dim lineAttribute As XmlAttribute
		Dim lineColor As Color
		Dim linex1 As Double = 0
		Dim liney1 As Double = 0
		Dim linex2 As Double = 0
		Dim liney2 As Double = 0
		Dim lineWidth As Double = _LineWidth
		Dim lineStyle As POLARDRAW20Lib.polLineDash
		Dim shapeLine As POLARDRAW20Lib.Shape

		' Parse attributes
		For Each lineAttribute In lineElement.Attributes
			' Missing coordinates stay 0 and a missing lw keeps the default width; all values are
			' read in FIU and converted to centimetres.
			If String.Compare(lineAttribute.Name, "x1", True) = 0 Then
				linex1 = FIUToCM(Convert.ToInt32(lineAttribute.Value))
			ElseIf String.Compare(lineAttribute.Name, "y1", True) = 0 Then
				liney1 = FIUToCM(Convert.ToInt32(lineAttribute.Value))
			ElseIf String.Compare(lineAttribute.Name, "x2", True) = 0 Then
				linex2 = FIUToCM(Convert.ToInt32(lineAttribute.Value))
			ElseIf String.Compare(lineAttribute.Name, "y2", True) = 0 Then
				liney2 = FIUToCM(Convert.ToInt32(lineAttribute.Value))
			ElseIf String.Compare(lineAttribute.Name, "lw", True) = 0 Then
				lineWidth = FIUToCM(Convert.ToInt32(lineAttribute.Value))
			End If
		Next

		' Parse children
		lineColor = ParseLineColor(lineElement)
		lineStyle = ParseLineStyle(lineElement)

		' Draw line
		shapeLine = _PDControl.ActivePage.Shapes.AddLine(CMToTwips(linex1), CMToTwips(liney1), CMToTwips(linex2), CMToTwips(liney2))
		' Colours pass through ColorTranslator.ToOle to become the drawing control's OLE colour
		' value; end points and width are converted from centimetres to twips.
		shapeLine.Line.Color = CUInt(ColorTranslator.ToOle(lineColor))
		shapeLine.Line.Width = CMToTwips(lineWidth)
		shapeLine.Line.DashStyle = lineStyle
		shapeLine.HasLine = True
	End Sub

	' Handles the image elements defined in the XTF file.
	Private Sub HandleImage(ByVal imageElement As XmlElement)
		Dim imageAttribute As XmlAttribute
		Dim imageChildElement As XmlElement
		Dim ImagexPos As Double = 0
		Dim ImageyPos As Double = 0
		Dim Imageht As Double = 0
		Dim Imagewd As Double = 0
		Dim Stretch As Boolean
		Dim Source As String
		Dim shapeImage As POLARDRAW20Lib.Shape
		Dim imageBitmap As Bitmap
		Dim imageIPicture As stdole.StdPicture

		' Parse attributes
		For Each imageAttribute In imageElement.Attributes
			' Position and size are in FIU; a missing value stays 0.
			If String.Compare(imageAttribute.Name, "xs", True) = 0 Then
				ImagexPos = FIUToCM(Convert.ToInt32(imageAttribute.Value))
			ElseIf String.Compare(imageAttribute.Name, "ys", True) = 0 Then
				ImageyPos = FIUToCM(Convert.ToInt32(imageAttribute.Value))
			ElseIf String.Compare(imageAttribute.Name, "wd", True) = 0 Then
				Imagewd = FIUToCM(Convert.ToInt32(imageAttribute.Value))
			ElseIf String.Compare(imageAttribute.Name, "ht", True) = 0 Then
				Imageht = FIUToCM(Convert.ToInt32(imageAttribute.Value))
			End If
		Next

		' Parse children
		Stretch = False
		Source = ""
		' mode chooses between scale and stretch; source names a file inside the extracted
		' archive.
		For Each imageChildElement In imageElement.ChildNodes
			If String.Compare(imageChildElement.Name, "mode", True) = 0 Then
				If String.Compare(imageChildElement.InnerText, "scale", True) = 0 Then
					Stretch = False
				ElseIf String.Compare(imageChildElement.InnerText, "stretch", True) = 0 Then
					Stretch = True
				End If
			ElseIf String.Compare(imageChildElement.Name, "source", True) = 0 Then
				Source = imageChildElement.InnerText
			End If
		Next

		' Process shape
		Dim imagePath As String = ""
		' Source is relative to the temporary extraction folder, so images packed in the archive
		' are found next to form.fdx.
		If Source <> "" Then imagePath = Path.Combine(_XTFPath, Source)
		' An empty source, or one that resolves outside the extraction folder, draws nothing. A
		' listed file that is missing or is not an image makes the Bitmap constructor throw, which
		' ends the whole import.
		If Source <> "" AndAlso IsInsideFolder(_XTFPath, imagePath) Then
			' Left and top are the converted position; right and bottom add the rounded size to
			' the rounded position. Example: xs=7200 and wd=3600 FIU give 1440 and 720 twips, so
			' the rectangle spans 1440 to 2160.
			shapeImage = _PDControl.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.pdsRectangle, CMToTwips(ImagexPos), CMToTwips(ImageyPos), Math.Round(CMToTwips(ImagexPos)) + Math.Round(CMToTwips(Imagewd)), Math.Round(CMToTwips(ImageyPos)) + Math.Round(CMToTwips(Imageht)))
			imageBitmap = New Bitmap(Path.GetFullPath(imagePath))
			' The bitmap is converted to a COM picture because the drawing control's fill takes a
			' picture object.
			imageIPicture = CType(ImageConverter.ImageToIPicture(imageBitmap), stdole.StdPicture)
			shapeImage.IsFilled = True
			shapeImage.Fill.SetPictureFromObject(imageIPicture)
			shapeImage.Lock.AgainstRotation = True
			' The rectangle only carries the picture as its fill, so its outline is turned off.
			shapeImage.HasLine = False
			' The bitmap is disposed only after the fill has been set from the converted picture.
			imageBitmap.Dispose()
		End If
	End Sub

	' Handles the rectangle elements defined in the XTF file.
	Private Sub HandleRectangle(ByVal rectangleElement As XmlElement)
		Dim rectangleAttribute As XmlAttribute
		Dim rectangleChildElement As XmlElement
		Dim rectanglexPos As Double = 0
		Dim rectangleyPos As Double = 0
		Dim rectangleht As Double = 0
		Dim rectanglewd As Double = 0
		Dim rectangleLineColor As Color
		Dim rectangleLineStyle As POLARDRAW20Lib.polLineDash
		Dim rectangleBackColor As Color
		Dim rectanglelineWidth As Double
		Dim rectangleRadius As Double
		Dim rectangleLeftBorder As Boolean
		Dim rectangleRightBorder As Boolean
		Dim rectangleTopBorder As Boolean
		Dim rectangleBottomBorder As Boolean
		Dim shapeRectangle As POLARDRAW20Lib.Shape
		Dim rectangleBorderAttribute As XmlAttribute

		' Parse attributes
		rectanglelineWidth = _LineWidth
		' These are the same FIU attributes as for images, plus lw for the outline width, which
		' defaults to the form-wide width.
		For Each rectangleAttribute In rectangleElement.Attributes
			If String.Compare(rectangleAttribute.Name, "xs", True) = 0 Then
				rectanglexPos = FIUToCM(Convert.ToInt32(rectangleAttribute.Value))
			ElseIf String.Compare(rectangleAttribute.Name, "ys", True) = 0 Then
				rectangleyPos = FIUToCM(Convert.ToInt32(rectangleAttribute.Value))
			ElseIf String.Compare(rectangleAttribute.Name, "wd", True) = 0 Then
				rectanglewd = FIUToCM(Convert.ToInt32(rectangleAttribute.Value))
			ElseIf String.Compare(rectangleAttribute.Name, "ht", True) = 0 Then
				rectangleht = FIUToCM(Convert.ToInt32(rectangleAttribute.Value))
			ElseIf String.Compare(rectangleAttribute.Name, "lw", True) = 0 Then
				rectanglelineWidth = FIUToCM(Convert.ToInt32(rectangleAttribute.Value))
			End If
		Next

		' Parse children
		rectangleLineColor = ParseLineColor(rectangleElement)
		rectangleLineStyle = ParseLineStyle(rectangleElement)
		' Rectangles default to Transparent, which means no fill, rather than to the field colour.
		rectangleBackColor = ParseBackColor(rectangleElement, Color.Transparent)
		rectangleRadius = 0
		rectangleLeftBorder = True
		rectangleRightBorder = True
		rectangleTopBorder = True
		rectangleBottomBorder = True
		' radius only matters through being nonzero. borders holds four flags read with GetBool,
		' and each flag is True when its attribute is absent.
		For Each rectangleChildElement In rectangleElement.ChildNodes
			If String.Compare(rectangleChildElement.Name, "radius", True) = 0 Then
				' The radius text must be an integer; any other text throws and ends the import.
				rectangleRadius = Convert.ToInt32(rectangleChildElement.InnerText)
			ElseIf String.Compare(rectangleChildElement.Name, "borders", True) = 0 Then
				For Each rectangleBorderAttribute In rectangleChildElement.Attributes
					If String.Compare(rectangleBorderAttribute.Name, "left", True) = 0 Then
						rectangleLeftBorder = GetBool(rectangleBorderAttribute.Value)
					ElseIf String.Compare(rectangleBorderAttribute.Name, "right", True) = 0 Then
						rectangleRightBorder = GetBool(rectangleBorderAttribute.Value)
					ElseIf String.Compare(rectangleBorderAttribute.Name, "top", True) = 0 Then
						rectangleTopBorder = GetBool(rectangleBorderAttribute.Value)
					ElseIf String.Compare(rectangleBorderAttribute.Name, "bottom", True) = 0 Then
						rectangleBottomBorder = GetBool(rectangleBorderAttribute.Value)
					End If
				Next
			End If
		Next

		' Process shape
		If rectangleRadius = 0 Then
			' A zero radius gives a plain rectangle and any other value the rounded shape type.
			' Both use the same corners, with right and bottom computed as rounded position plus
			' rounded size.
			shapeRectangle = _PDControl.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.pdsRectangle, CMToTwips(rectanglexPos), CMToTwips(rectangleyPos), Math.Round(CMToTwips(rectanglexPos)) + Math.Round(CMToTwips(rectanglewd)), Math.Round(CMToTwips(rectangleyPos)) + Math.Round(CMToTwips(rectangleht)))
		Else
			shapeRectangle = _PDControl.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.pdsRoundedRectangle, CMToTwips(rectanglexPos), CMToTwips(rectangleyPos), Math.Round(CMToTwips(rectanglexPos)) + Math.Round(CMToTwips(rectanglewd)), Math.Round(CMToTwips(rectangleyPos)) + Math.Round(CMToTwips(rectangleht)))
		End If

		' The outline is all or nothing: it is dropped only when all four border flags are false,
		' and it is drawn on every side as soon as any flag is true.
		If (Not rectangleLeftBorder) And (Not rectangleRightBorder) And (Not rectangleTopBorder) And (Not rectangleBottomBorder) Then
			shapeRectangle.Line.Width = 0
			shapeRectangle.HasLine = False
		Else
			shapeRectangle.Line.Color = CUInt(ColorTranslator.ToOle(rectangleLineColor))
			shapeRectangle.Line.Width = CMToTwips(rectanglelineWidth)
			shapeRectangle.Line.DashStyle = rectangleLineStyle
			shapeRectangle.HasLine = True
		End If

		' Transparent, from a missing backcolor or the text "none", leaves the rectangle unfilled;
		' any other colour fills it.
		If rectangleBackColor = Color.Transparent Then
			shapeRectangle.IsFilled = False
		Else
			shapeRectangle.IsFilled = True
			shapeRectangle.Fill.Color = CUInt(ColorTranslator.ToOle(rectangleBackColor))
		End If
	End Sub

	' Handles the ellipse elements defined in the XTF file.
	Private Sub HandleEllipse(ByVal ellipseElement As XmlElement)
		Dim ellipseAttribute As XmlAttribute
		Dim ellipsexPos As Double = 0
		Dim ellipseyPos As Double = 0
		Dim ellipseht As Double = 0
		Dim ellipsewd As Double = 0
		Dim ellipseLineColor As Color
		Dim ellipseLineStyle As POLARDRAW20Lib.polLineDash
		Dim ellipseBackColor As Color
		Dim ellipselineWidth As Double
		Dim shapeEllipse As POLARDRAW20Lib.Shape

		' Parse attributes
		ellipselineWidth = _LineWidth
		' Bounding box and outline width are in FIU; the ellipse is drawn inside that box.
		For Each ellipseAttribute In ellipseElement.Attributes
			If String.Compare(ellipseAttribute.Name, "xs", True) = 0 Then
				ellipsexPos = FIUToCM(Convert.ToInt32(ellipseAttribute.Value))
			ElseIf String.Compare(ellipseAttribute.Name, "ys", True) = 0 Then
				ellipseyPos = FIUToCM(Convert.ToInt32(ellipseAttribute.Value))
			ElseIf String.Compare(ellipseAttribute.Name, "wd", True) = 0 Then
				ellipsewd = FIUToCM(Convert.ToInt32(ellipseAttribute.Value))
			ElseIf String.Compare(ellipseAttribute.Name, "ht", True) = 0 Then
				ellipseht = FIUToCM(Convert.ToInt32(ellipseAttribute.Value))
			ElseIf String.Compare(ellipseAttribute.Name, "lw", True) = 0 Then
				ellipselineWidth = FIUToCM(Convert.ToInt32(ellipseAttribute.Value))
			End If
		Next

		' Parse children
		ellipseLineColor = ParseLineColor(ellipseElement)
		ellipseLineStyle = ParseLineStyle(ellipseElement)
		ellipseBackColor = ParseBackColor(ellipseElement, Color.Transparent)

		' Process shape
		shapeEllipse = _PDControl.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.pdsEllipse, CMToTwips(ellipsexPos), CMToTwips(ellipseyPos), Math.Round(CMToTwips(ellipsexPos)) + Math.Round(CMToTwips(ellipsewd)), Math.Round(CMToTwips(ellipseyPos)) + Math.Round(CMToTwips(ellipseht)))

		' Ellipses have no borders element, so unlike rectangles their outline is always drawn.
		shapeEllipse.Line.Color = CUInt(ColorTranslator.ToOle(ellipseLineColor))
		shapeEllipse.Line.Width = CMToTwips(ellipselineWidth)
		shapeEllipse.Line.DashStyle = ellipseLineStyle
		shapeEllipse.HasLine = True

		If ellipseBackColor = Color.Transparent Then
			shapeEllipse.IsFilled = False
		Else
			shapeEllipse.IsFilled = True
			shapeEllipse.Fill.Color = CUInt(ColorTranslator.ToOle(ellipseBackColor))
		End If
	End Sub

	' Handles the text segment elements defined in the XTF file.
	Private Function HandleTextSegment(ByVal segmentElement As XmlElement, ByVal x As Double, ByVal y As Double, ByVal w As Double, ByVal h As Double, ByVal fontFace As String, ByVal fontSize As Double, ByVal fontColor As Color, ByVal bold As Boolean, ByVal italic As Boolean, ByVal underline As Boolean, ByVal justify As String, ByVal rotate As Boolean, ByVal createSegment As Boolean, ByVal strRTF As String) As String
		' When createSegment is False, the function returns the RTF built so far with this segment
		' appended. When it is True, it draws a separate text shape and returns an empty string.
		' Callers pass the returned RTF back in as strRTF for the next segment, so segments build
		' up in document order.
		Dim newLine As Boolean = False
		Dim segmentAttribute As XmlAttribute
		Dim shapeText As POLARDRAW20Lib.Shape
		Dim fontTo As Font
		Dim rtfBox As RichTextBox
		Dim richTextBoxTextLen As Integer

		' Parse attributes
		For Each segmentAttribute In segmentElement.Attributes
			' A font attribute restarts the segment from the form defaults: bold, italic,
			' underline and colour are cleared and the size is reset before the second pass reads
			' the segment's own values. Example: if the text is bold and a segment has
			' font="Arial" but no bold, that segment is not bold. Doing the reset in its own pass
			' makes the result independent of attribute order.
			If String.Compare(segmentAttribute.Name, "font", True) = 0 Then
				bold = False
				italic = False
				fontColor = _FontColor
				fontSize = _TextFontSize
				underline = False
			End If
		Next

		' Attributes the segment leaves out keep the values passed in from the text element.
		For Each segmentAttribute In segmentElement.Attributes
			If String.Compare(segmentAttribute.Name, "bold", True) = 0 Then
				bold = GetBool(segmentAttribute.Value)
			ElseIf String.Compare(segmentAttribute.Name, "font", True) = 0 Then
				fontFace = segmentAttribute.Value
			ElseIf String.Compare(segmentAttribute.Name, "italic", True) = 0 Then
				italic = GetBool(segmentAttribute.Value)
			ElseIf String.Compare(segmentAttribute.Name, "justify", True) = 0 Then
				justify = segmentAttribute.Value
			ElseIf String.Compare(segmentAttribute.Name, "rotate", True) = 0 Then
				rotate = GetBool(segmentAttribute.Value)
			ElseIf String.Compare(segmentAttribute.Name, "size", True) = 0 Then
				fontSize = Culture.ConvertToDouble(segmentAttribute.Value)
			ElseIf String.Compare(segmentAttribute.Name, "underline", True) = 0 Then
				underline = GetBool(segmentAttribute.Value)
			ElseIf String.Compare(segmentAttribute.Name, "newline", True) = 0 Then
				newLine = GetBool(segmentAttribute.Value)
			End If
		Next

		' A fontcolor attribute on the segment wins; otherwise the inherited colour stays, or
		' black after a font reset.
		fontColor = ParseFontColor(segmentElement, fontColor)

		If createSegment Then
			' Create new shape
			shapeText = Nothing
			' The text is placed at the text element's origin, and CInt rounds the font size.
			shapeText = _PDControl.ActivePage.Shapes.AddText(segmentElement.InnerText, CMToTwips(x), CMToTwips(y))
			shapeText.Line.Color = CUInt(ColorTranslator.ToOle(fontColor))
			shapeText.Text.Font.Name = fontFace
			shapeText.Text.Font.Size = CInt(fontSize)
			shapeText.Text.Font.Bold = bold
			shapeText.Text.Font.Italic = italic
			shapeText.Text.Font.Underline = underline
			shapeText.Lock.AgainstResize = True
			shapeText.SimpleTextFormat = True
			HandleTextSegment = ""
		Else
			' Append to RichTextBox 
			rtfBox = New RichTextBox()
			' A new RichTextBox is loaded with the RTF built so far, so the formatting of earlier
			' segments is kept while this one is appended.
			rtfBox.Rtf = strRTF
			' newline="1" starts this segment on a new line; otherwise it continues the previous
			' line.
			If newLine Then rtfBox.AppendText(vbCrLf)
			' The three style flags give eight combinations, each mapped to the matching
			' FontStyle; sizes are in points.
			If bold And italic And underline Then
				fontTo = New Font(fontFace, CType(fontSize, Single), FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline, GraphicsUnit.Point)
			ElseIf bold And italic Then
				fontTo = New Font(fontFace, CType(fontSize, Single), FontStyle.Bold Or FontStyle.Italic, GraphicsUnit.Point)
			ElseIf bold And underline Then
				fontTo = New Font(fontFace, CType(fontSize, Single), FontStyle.Bold Or FontStyle.Underline, GraphicsUnit.Point)
			ElseIf italic And underline Then
				fontTo = New Font(fontFace, CType(fontSize, Single), FontStyle.Italic Or FontStyle.Underline, GraphicsUnit.Point)
			ElseIf bold Then
				fontTo = New Font(fontFace, CType(fontSize, Single), FontStyle.Bold, GraphicsUnit.Point)
			ElseIf italic Then
				fontTo = New Font(fontFace, CType(fontSize, Single), FontStyle.Italic, GraphicsUnit.Point)
			ElseIf underline Then
				fontTo = New Font(fontFace, CType(fontSize, Single), FontStyle.Underline, GraphicsUnit.Point)
			Else
				fontTo = New Font(fontFace, CType(fontSize, Single), FontStyle.Regular, GraphicsUnit.Point)
			End If
			' Storing the length before appending lets the selection cover only the new text, so
			' font, colour and alignment apply to this segment alone. Example: with 12 characters
			' already present and "Name" appended, the selection covers 4 characters from index
			' 12.
			richTextBoxTextLen = rtfBox.Text.Length
			rtfBox.AppendText(segmentElement.InnerText)
			rtfBox.Select(richTextBoxTextLen, rtfBox.Text.Length - richTextBoxTextLen)
			rtfBox.SelectionFont = fontTo
			rtfBox.SelectionColor = fontColor
			' Alignment applies per paragraph. Any value other than left, center or right, such as
			' full, is treated as left.
			If String.Compare(justify, "left", True) = 0 Then
				rtfBox.SelectionAlignment = HorizontalAlignment.Left
			ElseIf String.Compare(justify, "center", True) = 0 Then
				rtfBox.SelectionAlignment = HorizontalAlignment.Center
			ElseIf String.Compare(justify, "right", True) = 0 Then
				rtfBox.SelectionAlignment = HorizontalAlignment.Right
			Else
				rtfBox.SelectionAlignment = HorizontalAlignment.Left
			End If
			' The caller feeds this updated RTF into the next call.
			HandleTextSegment = rtfBox.Rtf
		End If
	End Function

	' Handles the text elements defined in the XTF file.
	Private Sub HandleText(ByVal textElement As XmlElement)
		' Draws a text element either as one plain text shape, when it has a single segment, or as
		' an RTF block inside a borderless rectangle, when it has several.
		Dim textAttribute As XmlAttribute
		Dim textChildElement As XmlElement
		Dim textSegmentElement As XmlElement

		Dim x As Double = 0
		Dim y As Double = 0
		Dim w As Double = 0
		Dim h As Double = 0
		Dim bold As Boolean = False
		Dim italic As Boolean = False
		' Text defaults come from the textfont entry of formdefaults; the colour defaults to black
		' rather than _FontColor.
		Dim fontFace As String = _TextFontFace
		Dim fontSize As Double = _TextFontSize
		Dim fontColor As Color = Color.Black
		Dim justify As String = "left"
		Dim rotate As Boolean = False
		Dim underline As Boolean = False
		Dim Name As String = ""

		' Parse attributes
		For Each textAttribute In textElement.Attributes
			' Position and size are in FIU; the style attributes set the values that each segment
			' inherits.
			If String.Compare(textAttribute.Name, "xs", True) = 0 Then
				x = FIUToCM(Convert.ToInt32(textAttribute.Value))
			ElseIf String.Compare(textAttribute.Name, "ys", True) = 0 Then
				y = FIUToCM(Convert.ToInt32(textAttribute.Value))
			ElseIf String.Compare(textAttribute.Name, "wd", True) = 0 Then
				w = FIUToCM(Convert.ToInt32(textAttribute.Value))
			ElseIf String.Compare(textAttribute.Name, "ht", True) = 0 Then
				h = FIUToCM(Convert.ToInt32(textAttribute.Value))
			ElseIf String.Compare(textAttribute.Name, "bold", True) = 0 Then
				bold = GetBool(textAttribute.Value)
			ElseIf String.Compare(textAttribute.Name, "font", True) = 0 Then
				fontFace = textAttribute.Value
			ElseIf String.Compare(textAttribute.Name, "italic", True) = 0 Then
				italic = GetBool(textAttribute.Value)
			ElseIf String.Compare(textAttribute.Name, "justify", True) = 0 Then
				justify = textAttribute.Value
			ElseIf String.Compare(textAttribute.Name, "rotate", True) = 0 Then
				rotate = GetBool(textAttribute.Value)
			ElseIf String.Compare(textAttribute.Name, "size", True) = 0 Then
				fontSize = Culture.ConvertToDouble(textAttribute.Value)
			ElseIf String.Compare(textAttribute.Name, "underline", True) = 0 Then
				underline = GetBool(textAttribute.Value)
			ElseIf String.Compare(textAttribute.Name, "name", True) = 0 Then
				Name = textAttribute.Value
			End If
		Next

		' Segments inherit this colour unless they set their own.
		fontColor = ParseFontColor(textElement, Color.Black)

		Dim useSimpleText As Boolean
		Dim numSegments As Integer = 0
		Dim singleSegment As XmlElement = Nothing

		' Counts seg elements both as direct children and inside segs children. singleSegment ends
		' up as the last one found, which is the only one when the count is 1.
		For Each textChildElement In textElement.ChildNodes
			If String.Compare(textChildElement.Name, "seg", True) = 0 Then
				numSegments = numSegments + 1
				singleSegment = textChildElement
			ElseIf String.Compare(textChildElement.Name, "segs", True) = 0 Then
				For Each textSegmentElement In textChildElement.ChildNodes
					If String.Compare(textSegmentElement.Name, "seg", True) = 0 Then
						numSegments = numSegments + 1
						singleSegment = textSegmentElement
					End If
				Next
			End If
		Next

		' Don't create text if its in NonCreateTextList; a text with no seg has nothing to draw.
		If numSegments = 1 And _NonCreateText.Contains(Name) Then Exit Sub
		If numSegments = 0 Then Exit Sub

		' useSimpleText stays False for every count, so segments are always collected as RTF
		' through HandleTextSegment and no per-segment shapes are created.
		useSimpleText = False
		If numSegments = 1 Then useSimpleText = False

		Dim segmentString As String
		Dim segmentRTF As String
		Dim segmentElement As XmlElement
		Dim textSegmentAttribute As XmlAttribute

		' For several segments, each is appended in document order to one RTF string, with seg
		' children and segs contents taken as they appear. A name listed in _NonCreateText does
		' not suppress this case.
		If numSegments > 1 Then
			segmentString = ""
			segmentRTF = ""
			For Each textChildElement In textElement.ChildNodes
				If String.Compare(textChildElement.Name, "seg", True) = 0 Then
					segmentString = HandleTextSegment(textChildElement, x, y, w, h, fontFace, fontSize, fontColor, bold, italic, underline, justify, rotate, useSimpleText, segmentString)
				ElseIf String.Compare(textChildElement.Name, "segs", True) = 0 Then
					For Each segmentElement In textChildElement.ChildNodes
						If String.Compare(segmentElement.Name, "seg", True) = 0 Then
							segmentString = HandleTextSegment(segmentElement, x, y, w, h, fontFace, fontSize, fontColor, bold, italic, underline, justify, rotate, useSimpleText, segmentString)
						End If
					Next
				End If
			Next

			If Not useSimpleText Then
				' For the listed justify values the box is widened by 5%; center then moves it
				' left by 2.5% and right by 5% of the widened width. Example: a centred w = 4 cm
				' gives w = 4.2 and moves x left by 0.105 cm; right-justified moves it by 0.21 cm.
				' Other values leave the width unchanged.
				Select Case justify
					Case "left", "full", ""
						w = w * 1.05
					Case "center"
						w = w * 1.05
						x = x - (w * 2.5 / 100)
					Case "right"
						w = w * 1.05
						x = x - (w * 5 / 100)
					Case Else
						Dim V As Integer = 5
				End Select

				' The height is enlarged by 5% in every case.
				h = h * 1.05
				' The rectangle only frames the RTF text; it has neither fill nor outline.
				Dim shapeText As POLARDRAW20Lib.Shape = _PDControl.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.pdsRectangle, CMToTwips(x), CMToTwips(y), Math.Round(CMToTwips(x)) + Math.Round(CMToTwips(w)), Math.Round(CMToTwips(y)) + Math.Round(CMToTwips(h)))
				shapeText.IsFilled = False
				shapeText.HasLine = False
				shapeText.Text.RTFText = segmentString
			End If
		Else
			' This branch handles the one segment, a seg child or the seg inside segs.
			segmentElement = singleSegment
			' For a single segment, the segment's own attributes override the text's without the
			' reset that a font attribute causes in HandleTextSegment; justify and newline are not
			' read from the segment.
			For Each textSegmentAttribute In segmentElement.Attributes
				If String.Compare(textSegmentAttribute.Name, "bold", True) = 0 Then
					bold = GetBool(textSegmentAttribute.Value)
				ElseIf String.Compare(textSegmentAttribute.Name, "font", True) = 0 Then
					fontFace = CStr(textSegmentAttribute.Value)
				ElseIf String.Compare(textSegmentAttribute.Name, "italic", True) = 0 Then
					italic = GetBool(textSegmentAttribute.Value)
				ElseIf String.Compare(textSegmentAttribute.Name, "size", True) = 0 Then
					fontSize = Culture.ConvertToDouble(textSegmentAttribute.Value)
				ElseIf String.Compare(textSegmentAttribute.Name, "underline", True) = 0 Then
					underline = GetBool(textSegmentAttribute.Value)
				End If
			Next

			fontColor = ParseFontColor(segmentElement, fontColor)
			' Drawn as a plain text shape at the text origin; width and height only matter for the
			' justification below.
			Dim shapeText As POLARDRAW20Lib.Shape = _PDControl.ActivePage.Shapes.AddText(segmentElement.InnerText, CMToTwips(x), CMToTwips(y))
			shapeText.Text.Font.Name = fontFace
			shapeText.Text.Font.Size = CInt(fontSize)
			shapeText.Text.Font.Bold = bold
			shapeText.Text.Font.Italic = italic
			shapeText.Text.Font.Underline = underline
			shapeText.Fill.Color = CUInt(ColorTranslator.ToOle(fontColor))
			shapeText.Text.Plain = segmentElement.InnerText

			' Fix up justification.  
			If justify = "right" Then
				' For right justification the shape moves one twip at a time until its right edge,
				' in centimetres, reaches x + w. If w is 0 or the text is already wider than the
				' box, it does not move. Each centimetre of travel takes about 567 steps.
				While TwipsToCM(shapeText.Right) < x + w
					shapeText.Move(1, 0)
				End While
			ElseIf justify = "center" Then
				' For center, the left side simplifies to the text centre, Left + Width / 2, and
				' the right side to the box centre, x + w / 2. The shape moves one twip per step
				' until the first reaches the second. Example: x = 2 cm and w = 4 cm give a target
				' centre of 4 cm.
				While (TwipsToCM(shapeText.Left + shapeText.Width + shapeText.Left)) / 2 < ((x + w + x) / 2)
					shapeText.Move(1, 0)
				End While
			End If
		End If
	End Sub

	' Handles the field elements defined in the XTF file.
	Private Sub HandleField(ByVal fieldElement As XmlElement)
		' Reads the field's FIU geometry, font and data rules, then builds one control. The order
		' of precedence is a comb text group when combs applies, then an ink edit, then an output
		' label, and otherwise a freeform field. Each control takes its caption from its label
		' object when that label is known, and gets a required rule when required is set.
		Dim fieldAttribute As XmlAttribute
		Dim fieldChildElement As XmlElement

		Dim x As Double = 0
		Dim y As Double = 0
		Dim w As Double = 0
		Dim h As Double = 0
		Dim bold As Boolean = False
		Dim italic As Boolean = False
		' The field font comes from the fillfont entry of formdefaults. Font colour and back
		' colour come from the form defaults unless the element sets them.
		Dim fontFace As String = _FillFontFace
		Dim fontSize As Double = _FillFontSize
		Dim fontColor As Color = _FontColor
		Dim justify As String = ""
		Dim underline As Boolean = False
		Dim Name As String = ""
		Dim type As String = ""
		Dim displaymask As String = ""
		Dim tab As Integer = 0
		Dim combCount As Integer = 0
		Dim multiline As Boolean = False
		Dim currency As Boolean = False
		Dim cursym As String = "$"
		Dim decsym As String = "."
		Dim defval As String = ""
		Dim help As String = ""
		Dim maxlen As Integer = 0
		Dim maxval As Double = Double.MaxValue
		Dim minval As Double = Double.MinValue
		Dim entryPattern As String = ""
		Dim precision As Integer = 0
		Dim printable As Boolean = True
		Dim readonly1 As Boolean = False
		Dim required As Boolean = False
		Dim sepsym As String = ","
		Dim showsep As Boolean = False
		Dim hidden As Boolean = False
		Dim combs As Boolean = False
		Dim inktext As Boolean = False
		Dim inkimage As Boolean = False
		Dim outputlabel As Boolean = False
		Dim labelObjectRef As String = ""

		' Parse attributes
		For Each fieldAttribute In fieldElement.Attributes
			If String.Compare(fieldAttribute.Name, "bold", True) = 0 Then
				bold = GetBool(fieldAttribute.Value)
			ElseIf String.Compare(fieldAttribute.Name, "font", True) = 0 Then
				fontFace = fieldAttribute.Value
			ElseIf String.Compare(fieldAttribute.Name, "xs", True) = 0 Then
				x = FIUToCM(Convert.ToInt32(fieldAttribute.Value))
			ElseIf String.Compare(fieldAttribute.Name, "ys", True) = 0 Then
				y = FIUToCM(Convert.ToInt32(fieldAttribute.Value))
			ElseIf String.Compare(fieldAttribute.Name, "wd", True) = 0 Then
				w = FIUToCM(Convert.ToInt32(fieldAttribute.Value))
			ElseIf String.Compare(fieldAttribute.Name, "ht", True) = 0 Then
				h = FIUToCM(Convert.ToInt32(fieldAttribute.Value))
			ElseIf String.Compare(fieldAttribute.Name, "italic", True) = 0 Then
				italic = GetBool(fieldAttribute.Value)
			ElseIf String.Compare(fieldAttribute.Name, "justify", True) = 0 Then
				justify = fieldAttribute.Value
			ElseIf String.Compare(fieldAttribute.Name, "name", True) = 0 Then
				' Names carry the layout prefix, so a print layout's field "amount" becomes
				' "plamount".
				Name = _LayoutPrefix & fieldAttribute.Value
			ElseIf String.Compare(fieldAttribute.Name, "size", True) = 0 Then
				fontSize = Culture.ConvertToDouble(fieldAttribute.Value)
			ElseIf String.Compare(fieldAttribute.Name, "tab", True) = 0 Then
				tab = Convert.ToInt32(fieldAttribute.Value)
			ElseIf String.Compare(fieldAttribute.Name, "type", True) = 0 Then
				type = fieldAttribute.Value
			ElseIf String.Compare(fieldAttribute.Name, "underline", True) = 0 Then
				underline = GetBool(fieldAttribute.Value)
			End If
		Next

		fontColor = ParseFontColor(fieldElement, _FontColor)
		' The back colour is applied only to comb fields, through the shape fill set after
		' AddCTextGroup.
		Dim backColor As Color = ParseBackColor(fieldElement, _FieldBackColor)

		' Parse children
		For Each fieldChildElement In fieldElement.ChildNodes
			If String.Compare(fieldChildElement.Name, "combs", True) = 0 Then
				combCount = Convert.ToInt32(fieldChildElement.InnerText)
			ElseIf String.Compare(fieldChildElement.Name, "currency", True) = 0 Then
				currency = GetBool(fieldChildElement.InnerText)
			ElseIf String.Compare(fieldChildElement.Name, "cursym", True) = 0 Then
				cursym = fieldChildElement.InnerText
			ElseIf String.Compare(fieldChildElement.Name, "decsym", True) = 0 Then
				decsym = fieldChildElement.InnerText
			ElseIf String.Compare(fieldChildElement.Name, "defval", True) = 0 Then
				defval = fieldChildElement.InnerText
			ElseIf String.Compare(fieldChildElement.Name, "help", True) = 0 Then
				help = fieldChildElement.InnerText
			ElseIf String.Compare(fieldChildElement.Name, "hidden", True) = 0 Then
				hidden = GetBool(fieldChildElement.InnerText)
			ElseIf String.Compare(fieldChildElement.Name, "maxlen", True) = 0 Then
				maxlen = Convert.ToInt32(fieldChildElement.InnerText)
			ElseIf String.Compare(fieldChildElement.Name, "maxval", True) = 0 Then
				maxval = Culture.ConvertToDouble(fieldChildElement.InnerText)
			ElseIf String.Compare(fieldChildElement.Name, "minval", True) = 0 Then
				minval = Culture.ConvertToDouble(fieldChildElement.InnerText)
			ElseIf String.Compare(fieldChildElement.Name, "multiline", True) = 0 Then
				multiline = GetBool(fieldChildElement.InnerText)
			ElseIf String.Compare(fieldChildElement.Name, "pattern", True) = 0 Then
				Dim c As Char
				Dim escape As Boolean = False

				' Converts the file's escapes into quoted literals: the backslash is dropped and
				' the next character is wrapped in double quotes. Example: NNN\-NN becomes
				' NNN"-"NN. A lone backslash at the end is dropped.
				For Each c In fieldChildElement.InnerText
					If escape Then
						escape = False
						entryPattern = entryPattern & """" & CStr(c) & """"
					Else
						If CStr(c) = "\" Then
							escape = True
						Else
							entryPattern = entryPattern & CStr(c)
						End If
					End If
				Next
			ElseIf String.Compare(fieldChildElement.Name, "precision", True) = 0 Then
				precision = Convert.ToInt32(fieldChildElement.InnerText)
			ElseIf String.Compare(fieldChildElement.Name, "printable", True) = 0 Then
				printable = GetBool(fieldChildElement.InnerText)
			ElseIf String.Compare(fieldChildElement.Name, "readonly", True) = 0 Then
				readonly1 = GetBool(fieldChildElement.InnerText)
			ElseIf String.Compare(fieldChildElement.Name, "required", True) = 0 Then
				required = GetBool(fieldChildElement.InnerText)
			ElseIf String.Compare(fieldChildElement.Name, "sepsym", True) = 0 Then
				sepsym = fieldChildElement.InnerText
			ElseIf String.Compare(fieldChildElement.Name, "showsep", True) = 0 Then
				showsep = GetBool(fieldChildElement.InnerText)
			ElseIf String.Compare(fieldChildElement.Name, "entrytype", True) = 0 Then
				' Each entrytype element sets at most one flag, and keyboard is treated as
				' inktext. Several entrytype elements can set several flags; the branch order
				' below then picks one.
				If String.Compare(fieldChildElement.InnerText, "combs", True) = 0 Then
					combs = True
				ElseIf String.Compare(fieldChildElement.InnerText, "inktext", True) = 0 Then
					inktext = True
				ElseIf String.Compare(fieldChildElement.InnerText, "inkimage", True) = 0 Then
					inkimage = True
				ElseIf String.Compare(fieldChildElement.InnerText, "keyboard", True) = 0 Then
					inktext = True
				ElseIf String.Compare(fieldChildElement.InnerText, "outputlabel", True) = 0 Then
					outputlabel = True
				End If
			ElseIf String.Compare(fieldChildElement.Name, "labelobject", True) = 0 Then
				labelObjectRef = fieldChildElement.InnerText
			End If
		Next

		' A field that is not an output label becomes a comb field when it has a comb count or an
		' entry pattern, even without entrytype combs.
		If Not outputlabel And Not combs And (combCount > 0 Or entryPattern <> "") Then combs = True
		Dim BarcodeHadCheckdigit As Boolean
		Dim barcodeLoop As Integer
		If combs Then
			BarcodeHadCheckdigit = False
			' Special case of display size = 0 -> use maxlen
			If combCount = 0 And maxlen > 0 Then
				' Example: maxlen 9 with no comb count gives nine cells.
				combCount = maxlen
				BarcodeHadCheckdigit = True
			End If

			Dim tg As MFCTextGroup = New MFCTextGroup()
			tg.Name = Name
			tg.Description = help
			tg.Required = required
			' The web group is "Page " followed by the current page name, which includes the
			' layout prefix.
			tg.WebGroup = "Page " & _CurrentPageName.ToString

			' A numeric template fills combCount cells with N digits. One cell goes to decsym when
			' precision is set, and for currency one more cell is kept for cursym, which is added
			' in front after this block. Example: combCount 8 and precision 2 give NNNNN.NN; with
			' currency they give NNNN.NN, which becomes $NNNN.NN.
			If String.Compare(type, "numeric", True) = 0 Then
				If Not currency Then
					If precision > 0 Then
						' When the cells leave no room for an integer part, it is left out and
						' only the decimal symbol and the fraction digits are added.
						If combCount - precision - 1 > 0 Then
							tg.Template = New String("N"c, combCount - precision - 1)
						End If
						tg.Template = tg.Template & decsym
						tg.Template = tg.Template & New String("N"c, precision)
					Else
						tg.Template = New String("N"c, combCount)
					End If
				Else
					If precision > 0 Then
						If combCount - precision - 2 > 0 Then
							tg.Template = New String("N"c, combCount - precision - 2)
						End If
						tg.Template = tg.Template & decsym
						tg.Template = tg.Template & New String("N"c, precision)
					Else
						tg.Template = New String("N"c, combCount - 1)
					End If
				End If
				' Numeric groups are treated as numbers and, as set below, do not include template
				' characters.
				tg.TreatAsNumber = True
			ElseIf String.Compare(type, "date", True) = 0 Or String.Compare(type, "time", True) = 0 Or String.Compare(type, "datetime", True) = 0 Then
				' In date and time patterns each token becomes a digit pattern whose first cell is
				' limited to the possible leading digits. Longer tokens are replaced first so the
				' M rule does not split MM. Replace is case-sensitive, so mm (minutes) is
				' untouched by the month rules. Example: MM/DD/YYYY becomes [01]N/[0-3]N/NNNN, and
				' the a token is removed.
				tg.Template = entryPattern
				tg.Template = tg.Template.Replace("MMMM", "[01]N")
				tg.Template = tg.Template.Replace("MMM", "[01]N")
				tg.Template = tg.Template.Replace("MM", "[01]N")
				tg.Template = tg.Template.Replace("M", "[01]N")
				tg.Template = tg.Template.Replace("DD", "[0-3]N")
				tg.Template = tg.Template.Replace("D", "[0-3]N")
				tg.Template = tg.Template.Replace("YYYY", "NNNN")
				tg.Template = tg.Template.Replace("YY", "NN")
				tg.Template = tg.Template.Replace("HH", "[012]N")
				tg.Template = tg.Template.Replace("H", "[012]N")
				tg.Template = tg.Template.Replace("hh", "[012]N")
				tg.Template = tg.Template.Replace("h", "[012]N")
				tg.Template = tg.Template.Replace("mm", "[0-5]N")
				tg.Template = tg.Template.Replace("ss", "[0-5]N")
				tg.Template = tg.Template.Replace("a", "")
				' The format string is normalised to two-digit month, day and hour, then D and Y
				' are lower-cased. Examples: MM/DD/YYYY gives MM/dd/yyyy, M/D/YY gives MM/dd/yy,
				' and both h and hh become HH.
				tg.DateFormat = entryPattern
				tg.DateFormat = tg.DateFormat.Replace("MMMM", "MM")
				tg.DateFormat = tg.DateFormat.Replace("MMM", "MM")
				If tg.DateFormat.IndexOf("M") > -1 And Not tg.DateFormat.IndexOf("MM") > -1 Then tg.DateFormat = tg.DateFormat.Replace("M", "MM")
				If tg.DateFormat.IndexOf("D") > -1 And Not tg.DateFormat.IndexOf("DD") > -1 Then tg.DateFormat = tg.DateFormat.Replace("D", "DD")
				tg.DateFormat = tg.DateFormat.Replace("h", "H")
				If tg.DateFormat.IndexOf("H") > -1 And Not tg.DateFormat.IndexOf("HH") > -1 Then tg.DateFormat = tg.DateFormat.Replace("H", "HH")
				tg.DateFormat = tg.DateFormat.Replace("D", "d")
				tg.DateFormat = tg.DateFormat.Replace("Y", "y")
			ElseIf String.Compare(type, "mask", True) = 0 Then
				' For a mask, A, N and X are copied, "." becomes x and spaces stay. Quoted
				' literals, which come from the backslash escapes above, are copied as they are,
				' quotes included, and every other unquoted character is dropped. Example: (NNN)
				' NNN"-"NNNN becomes NNN NNN"-"NNNN.
				Dim c As Char
				Dim escape As Boolean = False

				For Each c In entryPattern
					If escape Then
						If CStr(c) = """" Then
							tg.Template = tg.Template & """"
							escape = False
						Else
							tg.Template = tg.Template & CStr(c)
						End If
					Else
						If CStr(c) = "A" Then
							tg.Template = tg.Template & "A"
						ElseIf CStr(c) = "N" Then
							tg.Template = tg.Template & "N"
						ElseIf CStr(c) = "X" Then
							tg.Template = tg.Template & "X"
						ElseIf CStr(c) = "." Then
							tg.Template = tg.Template & "x"
						ElseIf CStr(c) = " " Then
							tg.Template = tg.Template & " "
						ElseIf CStr(c) = """" Then
							escape = True
							tg.Template = tg.Template & """"
						End If
					End If
				Next
			Else
				' Other types get one free-text X cell per comb.
				tg.Template = New String("X"c, combCount)
			End If

			' cursym is put in front for any currency field, whether numeric or not.
			If currency Then tg.Template = cursym & tg.Template

			' The field width is divided evenly among the cells of the template as counted by
			' CharSpec; an empty template gives one cell as wide as the field.
			tg.SizeX = CMToTwips(w) / Math.Max(1, CharSpec.GetCharSpecs(tg.Template).Count)
			tg.SizeY = CMToTwips(h)
			' Pen entry adds an inset of 0.05 cm, about 28 twips.
			If _EntryDevice = EntryDevices.Pen Then tg.Inset = CMToTwips(0.05)
			tg.Prefill = defval
			' The caption is the referenced label's text when that label was registered in
			' _Labels, and the control name otherwise; every control type below uses the same
			' rule.
			If labelObjectRef <> "" Then
				If Not _Labels(labelObjectRef) Is Nothing Then
					tg.Caption = CType(_Labels(labelObjectRef), LabelObject)._Text
				Else
					tg.Caption = tg.Name
				End If
			Else
				tg.Caption = tg.Name
			End If
			If Not tg.TreatAsNumber Then tg.IncludeTemplateChars = True
			_FormView.AddCTextGroup(CMToTwips(x), CMToTwips(y), tg, False, False, 1)

			' Set barcode fill color.
			For barcodeLoop = 1 To _PDControl.ActivePage.Shapes.Count
				Dim shape As POLARDRAW20Lib.Shape = _PDControl.ActivePage.Shapes.Item(barcodeLoop)
				If shape.ID = tg.ShapeID Then
					shape.IsFilled = True
					shape.Fill.Type = POLARDRAW20Lib.polFillType.pdrFill
					shape.Fill.Color = CUInt(ColorTranslator.ToOle(backColor))
				End If
			Next

			' A required control gets a rule on the form's validation list, one rule per control.
			If required Then
				Dim valRule As MFValidationRule = Nothing
				valRule = MFValidationRule.NewRequiredRule(tg)
				_FormView.Form.ValidationRules.Add(valRule)
			End If
		ElseIf inktext Then
			' Ink edits are single-line unless the multiline child is true; their typeface and
			' size come from the field font.
			Dim inkEdit As MFInkEdit = New MFInkEdit()
			inkEdit.Name = Name
			inkEdit.Description = help
			inkEdit.Required = required
			inkEdit.WebGroup = "Page " & _CurrentPageName.ToString()
			inkEdit.Prefill = defval
			inkEdit.SingleLine = Not multiline
			inkEdit.Typeface = fontFace
			inkEdit.TypeSize = CInt(fontSize)
			If labelObjectRef <> "" Then
				If Not _Labels(labelObjectRef) Is Nothing Then
					inkEdit.Caption = CType(_Labels(labelObjectRef), LabelObject)._Text
				Else
					inkEdit.Caption = inkEdit.Name
				End If
			Else
				inkEdit.Caption = inkEdit.Name
			End If
			' The bounding box has left and top from the converted position and right and bottom
			' from rounded position plus rounded size, as for drawn shapes.
			_FormView.AddBasicShape(inkEdit, Name, CMToTwips(x), CMToTwips(y), Math.Round(CMToTwips(x)) + Math.Round(CMToTwips(w)), Math.Round(CMToTwips(y)) + Math.Round(CMToTwips(h)), True, False)

			If required Then
				Dim valRule As MFValidationRule = Nothing
				valRule = MFValidationRule.NewRequiredRule(inkEdit)
				_FormView.Form.ValidationRules.Add(valRule)
			End If
		ElseIf outputlabel Then
			' Output labels get the field's full font style and colour, which the other controls
			' do not receive; the colour is passed as an ARGB integer.
			Dim staticLabel As MFStatic = New MFStatic()
			staticLabel.Name = Name
			staticLabel.Description = help
			staticLabel.Required = required
			staticLabel.WebGroup = "Page " & _CurrentPageName.ToString()
			staticLabel.Prefill = defval
			staticLabel.Typeface = fontFace
			staticLabel.TypeSize = CInt(fontSize)
			staticLabel.Bold = bold
			staticLabel.Underline = underline
			staticLabel.Italics = italic
			staticLabel.TypeColor = fontColor.ToArgb()
			If labelObjectRef <> "" Then
				If Not _Labels(labelObjectRef) Is Nothing Then
					staticLabel.Caption = CType(_Labels(labelObjectRef), LabelObject)._Text
				Else
					staticLabel.Caption = staticLabel.Name
				End If
			Else
				staticLabel.Caption = staticLabel.Name
			End If
			_FormView.AddBasicShape(staticLabel, Name, CMToTwips(x), CMToTwips(y), Math.Round(CMToTwips(x)) + Math.Round(CMToTwips(w)), Math.Round(CMToTwips(y)) + Math.Round(CMToTwips(h)), True, False)

			If required Then
				Dim valRule As MFValidationRule = Nothing
				valRule = MFValidationRule.NewRequiredRule(staticLabel)
				_FormView.Form.ValidationRules.Add(valRule)
			End If
		Else
			' Every field not handled above, including one with no entrytype, becomes a freeform
			' field with automatic recognition turned on.
			Dim freeform As MFFreeform = New MFFreeform()
			freeform.Name = Name
			freeform.Description = help
			freeform.Required = required
			freeform.WebGroup = "Page " & _CurrentPageName.ToString()
			freeform.Prefill = defval
			freeform.AutoRecognize = True
			If labelObjectRef <> "" Then
				If Not _Labels(labelObjectRef) Is Nothing Then
					freeform.Caption = CType(_Labels(labelObjectRef), LabelObject)._Text
				Else
					freeform.Caption = freeform.Name
				End If
			Else
				freeform.Caption = freeform.Name
			End If
			_FormView.AddBasicShape(freeform, Name, CMToTwips(x), CMToTwips(y), Math.Round(CMToTwips(x)) + Math.Round(CMToTwips(w)), Math.Round(CMToTwips(y)) + Math.Round(CMToTwips(h)), True, False)

			If required Then
				Dim valRule As MFValidationRule = Nothing
				valRule = MFValidationRule.NewRequiredRule(freeform)
				_FormView.Form.ValidationRules.Add(valRule)
			End If
		End If
	End Sub

	' Handles the checkbox elements defined in the XTF file.
	Private Sub HandleCheckbox(ByVal checkboxElement As XmlElement, Optional ByVal prefixName As String = "")
		'Single Toggle
		Dim checkboxAttribute As XmlAttribute
		' Builds a checkbox group holding one box at the element's position. The form's checkbox
		' drawing preferences are saved, then set from the referenced label and the back colour
		' for AddCheckboxGroup, then restored, so the change affects only this checkbox.
		Dim checkboxChildElement As XmlElement
		Dim checkboxGroup As MFCheckboxGroup
		Dim checkbox As MFCheckbox

		Dim checkboxXPos As Double = 0
		Dim checkboxYPos As Double = 0
		Dim checkboxHeight As Double = 0
		Dim checkboxWidth As Double = 0
		Dim backColor As Color = _FieldBackColor
		Dim Name As String = ""
		Dim labelObjectRef As String = ""
		Dim help As String = ""
		Dim printable As Boolean = True
		Dim required As Boolean = False
		Dim readonly1 As Boolean = False
		Dim tab As Integer = 0
		Dim hidden As Boolean = False
		Dim font As String
		Dim size As Integer
		Dim style As Drawing.FontStyle
		Dim filled As Boolean
		Dim fillcolor As Integer
		Dim Created As Boolean

		' Parse attributes
		For Each checkboxAttribute In checkboxElement.Attributes
			If String.Compare(checkboxAttribute.Name, "xs", True) = 0 Then
				checkboxXPos = FIUToCM(Convert.ToInt32(checkboxAttribute.Value))
			ElseIf String.Compare(checkboxAttribute.Name, "ys", True) = 0 Then
				checkboxYPos = FIUToCM(Convert.ToInt32(checkboxAttribute.Value))
			ElseIf String.Compare(checkboxAttribute.Name, "wd", True) = 0 Then
				checkboxWidth = FIUToCM(Convert.ToInt32(checkboxAttribute.Value))
			ElseIf String.Compare(checkboxAttribute.Name, "ht", True) = 0 Then
				checkboxHeight = FIUToCM(Convert.ToInt32(checkboxAttribute.Value))
			ElseIf String.Compare(checkboxAttribute.Name, "name", True) = 0 Then
				If prefixName <> "" Then
					' When prefixName is given, it is joined to the name with an underscore
					' instead of the layout prefix; the page loop calls without it.
					Name = prefixName & "_" & checkboxAttribute.Value
				Else
					Name = _LayoutPrefix & checkboxAttribute.Value
				End If
			ElseIf String.Compare(checkboxAttribute.Name, "tab", True) = 0 Then
				tab = Convert.ToInt32(checkboxAttribute.Value)
			End If
		Next

		backColor = ParseBackColor(checkboxElement, _FieldBackColor)

		' Parse children
		For Each checkboxChildElement In checkboxElement.ChildNodes
			If String.Compare(checkboxChildElement.Name, "help", True) = 0 Then
				help = checkboxChildElement.InnerText
			ElseIf String.Compare(checkboxChildElement.Name, "hidden", True) = 0 Then
				hidden = GetBool(checkboxChildElement.InnerText)
			ElseIf String.Compare(checkboxChildElement.Name, "printable", True) = 0 Then
				printable = GetBool(checkboxChildElement.InnerText)
			ElseIf String.Compare(checkboxChildElement.Name, "readonly", True) = 0 Then
				readonly1 = GetBool(checkboxChildElement.InnerText)
			ElseIf String.Compare(checkboxChildElement.Name, "required", True) = 0 Then
				required = GetBool(checkboxChildElement.InnerText)
			ElseIf String.Compare(checkboxChildElement.Name, "labelobject", True) = 0 Then
				labelObjectRef = checkboxChildElement.InnerText
			End If
		Next

		checkboxGroup = New MFCheckboxGroup()
		' Width and height of the single box, in twips.
		checkboxGroup.SizeX = CMToTwips(checkboxWidth)
		checkboxGroup.SizeY = CMToTwips(checkboxHeight)
		checkboxGroup.Name = Name
		checkboxGroup.Required = required
		checkboxGroup.WebGroup = "Page " & _CurrentPageName.ToString
		checkboxGroup.Description = help

		checkbox = New MFCheckbox()

		'Fill Type - Color to be picked up from drawing prefs
		font = _FormView.Form.DPrefs.CBFontTypeface 'Save to prevent overwrite
		size = _FormView.Form.DPrefs.CBFontSize 'Save to prevent overwrite
		style = _FormView.Form.DPrefs.CBFontStyle 'Save to prevent overwrite
		filled = _FormView.Form.DPrefs.CBFilled 'Save to prevent overwrite
		fillcolor = _FormView.Form.DPrefs.CBFillColor 'Save to prevent overwrite

		Created = True
		If labelObjectRef <> "" Then
			' A single checkbox stores the value 1 in both branches.
			checkbox.Value = "1"
			If Not _Labels(labelObjectRef) Is Nothing Then
				Dim labelTemp As LabelObject = CType(_Labels(labelObjectRef), LabelObject)
				' The label's font is written into the preferences that AddCheckboxGroup reads, so
				' the caption text it draws matches the label.
				_FormView.Form.DPrefs.CBFontSize = CInt(labelTemp._FontSize)
				_FormView.Form.DPrefs.CBFontTypeface = labelTemp._FontFace
				_FormView.Form.DPrefs.CBFontStyle = Drawing.FontStyle.Regular ' clear style flags
				' FontStyle values are separate bits and the style starts from Regular (0), so
				' adding them is the same as combining with Or: bold plus underline gives 1 + 4 =
				' 5.
				If labelTemp._Bold = True Then _FormView.Form.DPrefs.CBFontStyle += FontStyle.Bold
				If labelTemp._Italic = True Then _FormView.Form.DPrefs.CBFontStyle += FontStyle.Italic
				If labelTemp._Underline = True Then _FormView.Form.DPrefs.CBFontStyle += FontStyle.Underline
				' Text with checkbox fill is created in AddCheckboxGroup() below
				checkbox.Caption = labelTemp._Text
				Created = True
			End If
			checkbox.ShowCaption = False
		Else
			checkbox.Value = "1"
			checkbox.Caption = Name
			checkbox.ShowCaption = False
		End If

		'forces fill to be created
		_FormView.Form.DPrefs.CBFilled = True
		' The box's fill colour is passed as ARGB through the preferences rather than on the
		' checkbox.
		_FormView.Form.DPrefs.CBFillColor = backColor.ToArgb()

		checkboxGroup.Checkboxes.Add(checkbox)
		' Pen entry insets the box by 0.1 cm, about 57 twips.
		If _EntryDevice = EntryDevices.Pen Then checkboxGroup.Inset = CMToTwips(0.1)

		' This call must come after the preference changes above and before the restore below,
		' because the group is drawn from the preferences in force at this call.
		_FormView.AddCheckboxGroup(CMToTwips(checkboxXPos), CMToTwips(checkboxYPos), checkboxGroup, False, 1, 0, True, False)
		If Created = True Then 'Restore this explicitly chenged values
			_FormView.Form.DPrefs.CBFontTypeface = font
			_FormView.Form.DPrefs.CBFontSize = size
			_FormView.Form.DPrefs.CBFontStyle = style
		End If
		' The fill settings are restored on every path; the font settings are restored under
		' Created.
		_FormView.Form.DPrefs.CBFilled = filled
		_FormView.Form.DPrefs.CBFillColor = fillcolor

		If required Then
			Dim valRule As MFValidationRule = Nothing
			valRule = MFValidationRule.NewRequiredRule(checkboxGroup)
			_FormView.Form.ValidationRules.Add(valRule)
		End If
	End Sub

	' Handles the radiobutton elements defined in the XTF file.
	Private Function Handleradiobutton(ByVal radiobuttonElement As XmlElement, ByRef x As Double, ByRef y As Double, ByRef w As Double, ByRef h As Double, ByRef bResetPrefs As Boolean, ByRef labelObjectRef As String) As MFCheckbox
		' Parses one radiobutton into a checkbox. Its position and size, in centimetres, are
		' returned through x, y, w and h, and its labelobject name through labelObjectRef. It also
		' writes the button's back colour and label font into the checkbox drawing preferences and
		' sets bResetPrefs so HandleRadiogroup restores them. With several buttons, the last one's
		' values are in force when the group is drawn.
		Dim radiobuttonAttribute As XmlAttribute
		Dim radiobuttonChildElement As XmlElement
		Dim checkbox As MFCheckbox = Nothing

		Dim backColor As Color = _FieldBackColor
		Dim Name As String = ""
		Dim help As String = ""
		Dim hidden As Boolean = False
		Dim printable As Boolean = True
		Dim required As Boolean = False
		Dim readonly1 As Boolean = False
		Dim tab As Integer = 0
		Dim value As String = ""
		Dim caption As String = ""

		bResetPrefs = False

		' Parse attributes
		For Each radiobuttonAttribute In radiobuttonElement.Attributes
			If String.Compare(radiobuttonAttribute.Name, "xs", True) = 0 Then
				x = FIUToCM(Convert.ToInt32(radiobuttonAttribute.Value))
			ElseIf String.Compare(radiobuttonAttribute.Name, "ys", True) = 0 Then
				y = FIUToCM(Convert.ToInt32(radiobuttonAttribute.Value))
			ElseIf String.Compare(radiobuttonAttribute.Name, "wd", True) = 0 Then
				w = FIUToCM(Convert.ToInt32(radiobuttonAttribute.Value))
			ElseIf String.Compare(radiobuttonAttribute.Name, "ht", True) = 0 Then
				h = FIUToCM(Convert.ToInt32(radiobuttonAttribute.Value))
			ElseIf String.Compare(radiobuttonAttribute.Name, "name", True) = 0 Then
				Name = _LayoutPrefix & radiobuttonAttribute.Value
			ElseIf String.Compare(radiobuttonAttribute.Name, "tab", True) = 0 Then
				tab = Convert.ToInt32(radiobuttonAttribute.Value)
			End If
		Next

		backColor = ParseBackColor(radiobuttonElement, _FieldBackColor)

		For Each radiobuttonChildElement In radiobuttonElement.ChildNodes
			If String.Compare(radiobuttonChildElement.Name, "help", True) = 0 Then
				help = CStr(radiobuttonChildElement.InnerText)
			ElseIf String.Compare(radiobuttonChildElement.Name, "hidden", True) = 0 Then
				hidden = GetBool(radiobuttonChildElement.InnerText)
			ElseIf String.Compare(radiobuttonChildElement.Name, "printable", True) = 0 Then
				printable = GetBool(radiobuttonChildElement.InnerText)
			ElseIf String.Compare(radiobuttonChildElement.Name, "readonly", True) = 0 Then
				readonly1 = GetBool(radiobuttonChildElement.InnerText)
			ElseIf String.Compare(radiobuttonChildElement.Name, "required", True) = 0 Then
				required = GetBool(radiobuttonChildElement.InnerText)
			ElseIf String.Compare(radiobuttonChildElement.Name, "value", True) = 0 Then
				value = CStr(radiobuttonChildElement.InnerText)
			ElseIf String.Compare(radiobuttonChildElement.Name, "labelobject", True) = 0 Then
				' The labelobject name is both the caption key and the reference handed back to
				' the caller for text matching.
				caption = CStr(radiobuttonChildElement.InnerText)
				labelObjectRef = CStr(radiobuttonChildElement.InnerText)
			End If
		Next

		' Set once parsing is done and before the preferences change, so the caller restores them
		' even when no label is found.
		bResetPrefs = True

		'forces fill to be created
		_FormView.Form.DPrefs.CBFilled = True
		_FormView.Form.DPrefs.CBFillColor = backColor.ToArgb()

		checkbox = New MFCheckbox()
		checkbox.Value = value
		' X and Y hold twips; the caller keeps the centimetre values for repositioning.
		checkbox.X = CMToTwips(x)
		checkbox.Y = CMToTwips(y)
		If caption <> "" Then
			If Not _Labels(caption) Is Nothing Then
				Dim labelTemp As LabelObject = CType(_Labels(caption), LabelObject)
				_FormView.Form.DPrefs.CBFontSize = CInt(labelTemp._FontSize)
				_FormView.Form.DPrefs.CBFontTypeface = labelTemp._FontFace
				_FormView.Form.DPrefs.CBFontStyle = Drawing.FontStyle.Regular ' clear style flags
				If labelTemp._Bold = True Then _FormView.Form.DPrefs.CBFontStyle += FontStyle.Bold
				If labelTemp._Italic = True Then _FormView.Form.DPrefs.CBFontStyle += FontStyle.Italic
				If labelTemp._Underline = True Then _FormView.Form.DPrefs.CBFontStyle += FontStyle.Underline
				bResetPrefs = True
				' Text with radiogroup fill is created in AddCheckboxGroup()
				checkbox.Caption = CType(_Labels(caption), LabelObject)._Text
				checkbox.Value = CType(_Labels(caption), LabelObject)._Text
			End If
			checkbox.ShowCaption = False
		Else
			' Without a labelobject, value and caption are the control name; with an unknown
			' labelobject, the value stays as read from the value child.
			checkbox.Value = Name
			checkbox.Caption = Name
			checkbox.ShowCaption = False
		End If
		' An explicit value child wins over either source. Example: label text Yes and value Y
		' give caption Yes and value Y.
		If value <> "" Then checkbox.Value = value
		Handleradiobutton = checkbox
	End Function

	' Handles the radiogroup elements defined in the XTF file.
	Private Sub HandleRadiogroup(ByVal radiogroupElement As XmlElement)
		' Collects a group's radiobuttons into one checkbox group and draws it through
		' AddCheckboxGroup at the top-left of the buttons. It then ungroups the drawing, moves
		' each box and caption to the position given in the file, and regroups the parts under the
		' regrouped shape's ID.
		Dim radiogroupAttribute As XmlAttribute
		Dim radiogroupChildElement As XmlElement
		Dim radiobuttonsElement As XmlElement
		Dim radiobuttonElement As XmlElement
		Dim pointList As List(Of System.Drawing.PointF)

		' x and y start at the largest value and w and h at the smallest, so the first button
		' replaces them. Afterwards they hold the smallest position and the largest button size.
		Dim x As Double = Double.MaxValue
		Dim y As Double = Double.MaxValue
		Dim w As Double = Double.MinValue
		Dim h As Double = Double.MinValue

		Dim backColor As Color = _FieldBackColor
		Dim Name As String = ""
		Dim help As String = ""
		Dim hidden As Boolean = False
		Dim printable As Boolean = True
		Dim required As Boolean = False
		Dim readonly1 As Boolean = False

		Dim tab As Integer = 0
		Dim multiselect As Boolean = False
		' Parse attributes
		For Each radiogroupAttribute In radiogroupElement.Attributes
			' Names here are compared by Select Case, not by the case-insensitive String.Compare
			' used by the other handlers.
			Select Case radiogroupAttribute.Name
				Case "name"
					Name = _LayoutPrefix & radiogroupAttribute.Value
				Case "tab"
					tab = Convert.ToInt32(radiogroupAttribute.Value)
			End Select
		Next

		backColor = ParseBackColor(radiogroupElement, _FieldBackColor)

		For Each radiogroupChildElement In radiogroupElement.ChildNodes
			Select Case radiogroupChildElement.Name
				Case "help"
					help = radiogroupChildElement.InnerText
				Case "hidden"
					hidden = GetBool(radiogroupChildElement.InnerText)
				Case "printable"
					printable = GetBool(radiogroupChildElement.InnerText)
				Case "readonly"
					readonly1 = GetBool(radiogroupChildElement.InnerText)
				Case "required"
					required = GetBool(radiogroupChildElement.InnerText)
				Case "multiselect"
					multiselect = GetBool(radiogroupChildElement.InnerText)
			End Select
		Next

		Dim checkboxGroup As MFCheckboxGroup = New MFCheckboxGroup()
		' Buttons are mutually exclusive unless multiselect is true.
		checkboxGroup.Mutex = Not multiselect
		checkboxGroup.Name = Name
		checkboxGroup.Required = required
		checkboxGroup.WebGroup = "Page " & _CurrentPageName.ToString
		checkboxGroup.Description = help

		' Grid counts passed to AddCheckboxGroup; each starts at one.
		Dim xCount As Integer = 1
		Dim yCount As Integer = 1
		radiobuttonsElement = Nothing
		' Only the last radiobuttons child is used.
		For Each radiogroupChildElement In radiogroupElement.ChildNodes
			Select Case radiogroupChildElement.Name
				Case "radiobuttons"
					radiobuttonsElement = radiogroupChildElement
			End Select
		Next

		pointList = New List(Of System.Drawing.PointF)

		Dim labelObjectRef As String

		' The preferences are saved before any button changes them.
		Dim font As String = _FormView.Form.DPrefs.CBFontTypeface 'Save to prevent overwrite
		Dim size As Integer = _FormView.Form.DPrefs.CBFontSize 'Save to prevent overwrite
		Dim style As Drawing.FontStyle = _FormView.Form.DPrefs.CBFontStyle 'Save to prevent overwrite
		Dim Filled As Boolean = _FormView.Form.DPrefs.CBFilled 'Save to prevent overwrite
		Dim FillColor As Integer = _FormView.Form.DPrefs.CBFillColor 'Save to prevent overwrite

		Dim bResetPrefs As Boolean = False
		Dim labelObjects As New Specialized.StringCollection()

		If Not radiobuttonsElement Is Nothing Then
			For Each radiogroupChildElement In radiobuttonsElement.ChildNodes
				Select Case radiogroupChildElement.Name
					Case "radiobutton"
						Dim x2 As Double = 0
						Dim y2 As Double = 0
						Dim w2 As Double = 0
						Dim h2 As Double = 0
						labelObjectRef = ""
						radiobuttonElement = CType(radiogroupChildElement, XmlElement)
						Dim checkbox As MFCheckbox = Handleradiobutton(radiobuttonElement, x2, y2, w2, h2, bResetPrefs, labelObjectRef)

						' The label references collected here limit the caption matching below to
						' this group's own labels.
						If labelObjectRef <> "" Then labelObjects.Add(labelObjectRef)

						checkboxGroup.Checkboxes.Add(checkbox)
						' A button whose coordinate lies beyond the smallest seen so far adds one
						' to the count. Example: buttons at x = 1, 3 and 5 cm on one line give
						' xCount 3 and yCount 1.
						If x2 < x Then x = x2
						If x2 > x Then xCount = xCount + 1
						If y2 < y Then y = y2
						If y2 > y Then yCount = yCount + 1
						If w2 > w Then w = w2
						If h2 > h Then h = h2
						' Positions are kept in centimetres and in document order; the boxes of
						' the drawn group are moved to them in the same order.
						pointList.Add(New System.Drawing.PointF(x2, y2))
				End Select
			Next
		End If
		If checkboxGroup.Checkboxes.Count = 0 Then Exit Sub ' a group without buttons draws nothing
		' The group's cell size is the largest button size.
		checkboxGroup.SizeX = CMToTwips(w)
		checkboxGroup.SizeY = CMToTwips(h)
		checkboxGroup.StyleEx = MFCheckboxGroup.CBStyleType.Ellipses

		If _EntryDevice = EntryDevices.Pen Then checkboxGroup.Inset = CMToTwips(0.1)

		' The group is placed at the top-left button position.
		_FormView.AddCheckboxGroup(CMToTwips(x), CMToTwips(y), checkboxGroup, False, xCount, yCount, True, False)

		' The preferences are restored when a button changed them, which is the case whenever a
		' button was parsed.
		If bResetPrefs = True Then 'Restore explicitly chenged values
			_FormView.Form.DPrefs.CBFontTypeface = font
			_FormView.Form.DPrefs.CBFontSize = size
			_FormView.Form.DPrefs.CBFontStyle = style
			_FormView.Form.DPrefs.CBFilled = Filled
			_FormView.Form.DPrefs.CBFillColor = FillColor
		End If

		' A single button without a visible caption keeps the drawing as created, and every other
		' group is rearranged. Handleradiobutton always hides captions, so only single-button
		' groups are left alone.
		If Not checkboxGroup.Checkboxes.Count > 1 And Not CType(checkboxGroup.Checkboxes.Item(0), MFCheckbox).ShowCaption Then
			'Don't move shapes
		Else
			'Move shapes created in AddCheckboxGroup to the required positions from the xtf
			Dim shapeCount As Integer
			Dim thisShape As POLARDRAW20Lib.Shape
			For shapeCount = 1 To _PDControl.ActivePage.Shapes.Count
				thisShape = _PDControl.ActivePage.Shapes.Item(shapeCount)
				If thisShape.ID = checkboxGroup.ShapeID Then
					' The shape-to-control entry for the old group ID is removed before
					' ungrouping; the regrouped shape's ID is registered again at the end.
					_FormView.m_shapeToControl(_FormView.Form.PageNum).Remove(thisShape.ID)
					_PDControl.ActivePage.Selection.Clear()
					thisShape.AddToSelection()
					thisShape.Ungroupable = False
					' Ungrouping leaves the parts selected, and the loop below walks that
					' selection.
					_PDControl.ActivePage.Selection.ShapeRange.Ungroup(False)

					Dim z2 As Integer = 0
					Dim rangeIndex As Integer
					Dim ScanShape As POLARDRAW20Lib.Shape
					For rangeIndex = 1 To _PDControl.ActivePage.Selection.ShapeRange.Count
						ScanShape = _PDControl.ActivePage.Selection.ShapeRange.Item(rangeIndex)
						' Parts that are not polylines are the boxes. They are moved in order to
						' the button positions, and moving stops once the positions run out.
						If ScanShape.Type <> POLARDRAW20Lib.polShapeType.pdsPolyline Then
							' Not polyline -> checkbox
							z2 = z2 + 1
							If z2 - 1 < pointList.Count Then
								ScanShape.Move(CMToTwips(pointList.Item(z2 - 1).X) - ScanShape.Left, CMToTwips(pointList.Item(z2 - 1).Y) - ScanShape.Top)
							End If
						Else
							' Polyline -> text
							' First try to match text with the radiobutton labels
							Dim doSimpleMove As Boolean = True
							' Caption text is matched to a label by its text, and only labels
							' referenced by this group's buttons qualify, so the same text used
							' elsewhere on the page is not taken.
							For Each labelObj As LabelObject In _Labels.Values
								If labelObj._Text = ScanShape.Text.Plain Then
									If labelObjects.Contains(labelObj._Name) Then ' Make sure its a radiogroup text
										' The caption keeps its size, moves its top-left to the
										' label's position and takes the label's colour.
										Dim w2l As Integer = ScanShape.Width
										ScanShape.Left = CMToTwips(labelObj.X)
										ScanShape.Right = ScanShape.Left + w2l

										Dim h2l As Integer = ScanShape.Height
										ScanShape.Top = CMToTwips(labelObj.Y)
										ScanShape.Bottom = ScanShape.Top + h2l

										ScanShape.Line.Color = CType(ColorTranslator.ToOle(labelObj._FontColor), UInteger)
										doSimpleMove = False
									End If
								End If
							Next
							' Text without a matching label goes to the right of the most recent
							' box, offset by 1.2 times the button width. Example: w = 0.5 cm
							' places it 0.6 cm, about 340 twips, to the right of the box.
							If doSimpleMove Then
								ScanShape.Move(CMToTwips(pointList.Item(z2 - 1).X) - ScanShape.Left + CMToTwips(1.2 * w), CMToTwips(pointList.Item(z2 - 1).Y) - ScanShape.Top)
							End If
						End If
					Next
					' The moved parts are regrouped, marked managed and mapped to the checkbox
					' group again under the new ID.
					thisShape = _PDControl.ActivePage.Selection.ShapeRange.Group()
					thisShape.Ungroupable = True
					thisShape.Managed = True
					checkboxGroup.ShapeID = thisShape.ID
					_FormView.m_shapeToControl(_FormView.Form.PageNum).Add(thisShape.ID, checkboxGroup)
				End If
			Next
		End If
		If required Then
			Dim valRule As MFValidationRule = Nothing
			valRule = MFValidationRule.NewRequiredRule(checkboxGroup)
			_FormView.Form.ValidationRules.Add(valRule)
		End If
	End Sub

	' Handles the label elements defined in the XTF file.
	Private Function HandleLabel(ByVal labelElement As XmlElement, ByVal x As Double, ByVal y As Double) As POLARDRAW20Lib.Shape
		' Draws a label element as a text shape at the given position, in centimetres, and returns
		' the shape. A named label is also registered in _Labels for controls that refer to it.
		Dim labelAttribute As XmlAttribute
		Dim bold As Boolean = False
		Dim fontFace As String = _TextFontFace
		Dim fontSize As Double = _TextFontSize
		Dim fontColor As Color = Color.Black
		Dim italic As Boolean = False
		Dim underline As Boolean = False
		Dim Name As String = ""
		Dim shapeText As POLARDRAW20Lib.Shape

		' Parse attributes
		For Each labelAttribute In labelElement.Attributes
			If String.Compare(labelAttribute.Name, "bold", True) = 0 Then
				bold = GetBool(labelAttribute.Value)
			ElseIf String.Compare(labelAttribute.Name, "font", True) = 0 Then
				fontFace = labelAttribute.Value
			ElseIf String.Compare(labelAttribute.Name, "italic", True) = 0 Then
				italic = GetBool(labelAttribute.Value)
			ElseIf String.Compare(labelAttribute.Name, "size", True) = 0 Then
				fontSize = Culture.ConvertToDouble(labelAttribute.Value)
			ElseIf String.Compare(labelAttribute.Name, "underline", True) = 0 Then
				underline = GetBool(labelAttribute.Value)
			ElseIf String.Compare(labelAttribute.Name, "name", True) = 0 Then
				Name = labelAttribute.Value
			End If
		Next

		' The colour is recorded in the label object; the shape itself is drawn with a black line
		' colour.
		fontColor = ParseFontColor(labelElement, fontColor)

		shapeText = Nothing
		shapeText = _PDControl.ActivePage.Shapes.AddText(labelElement.InnerText, CMToTwips(x), CMToTwips(y))
		shapeText.Line.Color = CUInt(ColorTranslator.ToOle(Color.Black))
		shapeText.Text.Font.Name = fontFace
		shapeText.Text.Font.Size = CInt(fontSize)
		shapeText.Text.Font.Bold = bold
		shapeText.Text.Font.Italic = italic
		shapeText.Text.Font.Underline = underline
		shapeText.Lock.AgainstResize = True
		shapeText.SimpleTextFormat = True 'To prevent multiple spaces

		Dim labelObj As LabelObject = New LabelObject()
		labelObj._Name = Name
		labelObj._Text = labelElement.InnerText
		labelObj._FontFace = fontFace
		labelObj._FontSize = fontSize
		labelObj._FontColor = fontColor
		labelObj._Bold = bold
		labelObj._Underline = underline
		labelObj._Italic = italic
		' Only named labels are kept. A name already present, including one added by PreparseText,
		' makes Hashtable.Add throw and ends the import.
		If labelObj._Name <> "" Then _Labels.Add(Name, labelObj)

		HandleLabel = shapeText
	End Function

	' Handles the button elements defined in the XTF file.
	Private Sub HandleButton(ByVal buttonElement As XmlElement)
		' Draws a button as a filled rectangle, adds a hotspot over the same area, then draws its
		' label child and centres it in the rectangle.
		Dim buttonAttribute As XmlAttribute
		Dim buttonChildElement As XmlElement
		Dim labelShape As POLARDRAW20Lib.Shape
		Dim shapeRectangle As POLARDRAW20Lib.Shape
		Dim hotspot As MFHotspot
		Dim x As Double = Double.MaxValue
		Dim y As Double = Double.MaxValue
		Dim w As Double = Double.MinValue
		Dim h As Double = Double.MinValue
		Dim backColor As Color = _ButtonColor
		Dim help As String = ""
		Dim hidden As Boolean = False
		Dim printable As Boolean = True
		Dim readonly1 As Boolean = False
		Dim required As Boolean = False
		Dim tab As Integer = 0
		Dim Name As String = ""
		Dim labelObjectRef As String = ""

		' Parse attributes
		For Each buttonAttribute In buttonElement.Attributes
			If String.Compare(buttonAttribute.Name, "xs", True) = 0 Then
				x = FIUToCM(Convert.ToInt32(buttonAttribute.Value))
			ElseIf String.Compare(buttonAttribute.Name, "ys", True) = 0 Then
				y = FIUToCM(Convert.ToInt32(buttonAttribute.Value))
			ElseIf String.Compare(buttonAttribute.Name, "wd", True) = 0 Then
				w = FIUToCM(Convert.ToInt32(buttonAttribute.Value))
			ElseIf String.Compare(buttonAttribute.Name, "ht", True) = 0 Then
				h = FIUToCM(Convert.ToInt32(buttonAttribute.Value))
			ElseIf String.Compare(buttonAttribute.Name, "name", True) = 0 Then
				Name = _LayoutPrefix & buttonAttribute.Value
			ElseIf String.Compare(buttonAttribute.Name, "tab", True) = 0 Then
				tab = Convert.ToInt32(buttonAttribute.Value)
			End If
		Next

		backColor = ParseBackColor(buttonElement, _ButtonColor)

		' Parse children
		For Each buttonChildElement In buttonElement.ChildNodes
			If String.Compare(buttonChildElement.Name, "help", True) = 0 Then
				help = buttonChildElement.InnerText
			ElseIf String.Compare(buttonChildElement.Name, "hidden", True) = 0 Then
				hidden = GetBool(buttonChildElement.InnerText)
			ElseIf String.Compare(buttonChildElement.Name, "printable", True) = 0 Then
				printable = GetBool(buttonChildElement.InnerText)
			ElseIf String.Compare(buttonChildElement.Name, "readonly", True) = 0 Then
				readonly1 = GetBool(buttonChildElement.InnerText)
			ElseIf String.Compare(buttonChildElement.Name, "required", True) = 0 Then
				required = GetBool(buttonChildElement.InnerText)
			ElseIf String.Compare(buttonChildElement.Name, "labelobject", True) = 0 Then
				labelObjectRef = buttonChildElement.InnerText
			End If
		Next

		' Process shape
		shapeRectangle = _PDControl.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.pdsRectangle, CMToTwips(x), CMToTwips(y), Math.Round(CMToTwips(x)) + Math.Round(CMToTwips(w)), Math.Round(CMToTwips(y)) + Math.Round(CMToTwips(h)))

		' Buttons never have an outline.
		shapeRectangle.Line.Width = 0
		shapeRectangle.HasLine = False

		If backColor = Color.Transparent Then
			shapeRectangle.IsFilled = False
		Else
			shapeRectangle.IsFilled = True
			shapeRectangle.Fill.Color = CUInt(ColorTranslator.ToOle(backColor))
		End If

		hotspot = New MFHotspot()
		hotspot.Name = Name
		If labelObjectRef <> "" Then
			If Not _Labels(labelObjectRef) Is Nothing Then
				hotspot.Caption = CType(_Labels(labelObjectRef), LabelObject)._Text
			Else
				hotspot.Caption = hotspot.Name
			End If
		Else
			hotspot.Caption = hotspot.Name
		End If
		hotspot.Description = help
		_FormView.AddBasicShape(hotspot, Name, CMToTwips(x), CMToTwips(y), Math.Round(CMToTwips(x)) + Math.Round(CMToTwips(w)), Math.Round(CMToTwips(y)) + Math.Round(CMToTwips(h)), True, False)

		labelShape = Nothing
		' The label starts at the button's top-left corner; with several label children, the last
		' one drawn is the one centred.
		For Each buttonChildElement In buttonElement.ChildNodes
			If String.Compare(buttonChildElement.Name, "label", True) = 0 Then
				labelShape = HandleLabel(CType(buttonChildElement, XmlElement), x, y)
			End If
		Next

		' Center text in Button
		Dim centerX As Integer
		Dim centerY As Integer
		' The label moves by half the free space on each axis. Example: a 3 cm × 1 cm button is
		' 1701 × 567 twips, so a 1000 × 300 twip label moves 350.5 right and 133.5 down.
		If labelShape Is Nothing = False Then
			centerX = CMToTwips(w)
			centerY = CMToTwips(h)
			labelShape.Move((centerX - labelShape.Width) / 2, (centerY - labelShape.Height) / 2)
		End If
	End Sub

	' Handles the combobox elements defined in the XTF file.
	Private Sub HandleCombobox(ByVal comboboxElement As XmlElement)
		' Builds a picklist control from a combobox element. Position and name are read as for
		' other controls, the font comes from the text defaults and the element's attributes, and
		' each choiceitem gives one value tuple.
		Dim comboboxAttribute As XmlAttribute
		Dim comboboxChildElement As XmlElement
		Dim choiceItemElement As XmlElement
		Dim choiceItemChildElement As XmlElement
		Dim pvt As MFPicklistValueTuple
		Dim pvt1 As MFPicklistValueTupleItem
		Dim x As Double = Double.MaxValue
		Dim y As Double = Double.MaxValue
		Dim w As Double = Double.MinValue
		Dim h As Double = Double.MinValue
		Dim backColor As Color = _FieldBackColor
		Dim help As String = ""
		Dim hidden As Boolean = False
		Dim printable As Boolean = True
		Dim readonly1 As Boolean = False
		Dim required As Boolean = False
		Dim tab As Integer = 0
		Dim Name As String = ""
		Dim labelObjectRef As String = ""
		Dim bold As Boolean = False
		Dim fontFace As String = _TextFontFace
		Dim fontSize As Double = _TextFontSize
		Dim fontColor As Color = Color.Black
		Dim italic As Boolean = False
		Dim underline As Boolean = False

		' Parse attributes
		For Each comboboxAttribute In comboboxElement.Attributes
			If String.Compare(comboboxAttribute.Name, "xs", True) = 0 Then
				x = FIUToCM(Convert.ToInt32(comboboxAttribute.Value))
			ElseIf String.Compare(comboboxAttribute.Name, "ys", True) = 0 Then
				y = FIUToCM(Convert.ToInt32(comboboxAttribute.Value))
			ElseIf String.Compare(comboboxAttribute.Name, "wd", True) = 0 Then
				w = FIUToCM(Convert.ToInt32(comboboxAttribute.Value))
			ElseIf String.Compare(comboboxAttribute.Name, "ht", True) = 0 Then
				h = FIUToCM(Convert.ToInt32(comboboxAttribute.Value))
			ElseIf String.Compare(comboboxAttribute.Name, "name", True) = 0 Then
				Name = _LayoutPrefix & comboboxAttribute.Value
			ElseIf String.Compare(comboboxAttribute.Name, "tab", True) = 0 Then
				tab = Convert.ToInt32(comboboxAttribute.Value)
				' Font attributes of the pick list
			ElseIf String.Compare(comboboxAttribute.Name, "bold", True) = 0 Then
				bold = GetBool(comboboxAttribute.Value)
			ElseIf String.Compare(comboboxAttribute.Name, "font", True) = 0 Then
				fontFace = comboboxAttribute.Value
			ElseIf String.Compare(comboboxAttribute.Name, "italic", True) = 0 Then
				italic = GetBool(comboboxAttribute.Value)
			ElseIf String.Compare(comboboxAttribute.Name, "size", True) = 0 Then
				fontSize = Culture.ConvertToDouble(comboboxAttribute.Value)
			ElseIf String.Compare(comboboxAttribute.Name, "underline", True) = 0 Then
				underline = GetBool(comboboxAttribute.Value)
			End If
		Next

		backColor = ParseBackColor(comboboxElement, _FieldBackColor)

		Dim pvl As ArrayList = New ArrayList()

		' Parse children
		For Each comboboxChildElement In comboboxElement.ChildNodes
			If String.Compare(comboboxChildElement.Name, "help", True) = 0 Then
				help = comboboxChildElement.InnerText
			ElseIf String.Compare(comboboxChildElement.Name, "hidden", True) = 0 Then
				hidden = GetBool(comboboxChildElement.InnerText)
			ElseIf String.Compare(comboboxChildElement.Name, "printable", True) = 0 Then
				printable = GetBool(comboboxChildElement.InnerText)
			ElseIf String.Compare(comboboxChildElement.Name, "readonly", True) = 0 Then
				readonly1 = GetBool(comboboxChildElement.InnerText)
			ElseIf String.Compare(comboboxChildElement.Name, "required", True) = 0 Then
				required = GetBool(comboboxChildElement.InnerText)
			ElseIf String.Compare(comboboxChildElement.Name, "choiceitems", True) = 0 Then
				' Each choiceitem gives one tuple holding one item per display child. The display
				' match is case-sensitive, unlike the other names here. A choiceitem without
				' display children still adds an empty tuple.
				For Each choiceItemElement In comboboxChildElement.ChildNodes
					If String.Compare(choiceItemElement.Name, "choiceitem", True) = 0 Then
						pvt = New MFPicklistValueTuple()
						pvl.Add(pvt)
						For Each choiceItemChildElement In choiceItemElement.ChildNodes
							If String.Compare(choiceItemChildElement.Name, "display") = 0 Then
								pvt1 = New MFPicklistValueTupleItem
								pvt1.Value = choiceItemChildElement.InnerText
								pvt.Tuples.Add(pvt1)
							End If
						Next
					End If
				Next
			ElseIf String.Compare(comboboxChildElement.Name, "labelobject", True) = 0 Then
				labelObjectRef = comboboxChildElement.InnerText
			End If
		Next

		Dim picklist As MFPicklist = New MFPicklist()
		picklist.Name = Name
		If labelObjectRef <> "" Then
			If Not _Labels(labelObjectRef) Is Nothing Then
				picklist.Caption = CType(_Labels(labelObjectRef), LabelObject)._Text
			Else
				picklist.Caption = picklist.Name
			End If
		Else
			picklist.Caption = picklist.Name
		End If
		picklist.Description = help
		picklist.Required = required
		picklist.WebGroup = "Page " & _CurrentPageName.ToString
		picklist.Bold = bold
		picklist.Italics = italic
		picklist.Underline = underline
		picklist.Typeface = fontFace
		picklist.TypeSize = CInt(fontSize)

		' Tuples are added in document order.
		For Each pvt In pvl
			picklist.ValueTuples.Add(pvt)
		Next
		' Process shape
		_FormView.AddBasicShape(picklist, Name, CMToTwips(x), CMToTwips(y), Math.Round(CMToTwips(x)) + Math.Round(CMToTwips(w)), Math.Round(CMToTwips(y)) + Math.Round(CMToTwips(h)), True, False)

		If required Then
			Dim valRule As MFValidationRule = Nothing
			valRule = MFValidationRule.NewRequiredRule(picklist)
			_FormView.Form.ValidationRules.Add(valRule)
		End If
	End Sub

	' Handles the listbox elements defined in the XTF file.
	Private Sub HandleListbox(ByVal listboxElement As XmlElement)
		' A listbox is imported exactly as a combobox and becomes a picklist.
		HandleCombobox(listboxElement)
	End Sub

	' Pre-parses the text elements defined in the XTF file.
	' This will glean the field names to which the label's text is to be associated.
	' We will use this label text in any mfc that uses this label name
	Private Sub PreparseText(ByVal textElement As XmlElement)
		' Registers a named text element as a LabelObject without drawing it, so controls handled
		' earlier on the page than the text can still use it as a caption.
		Dim textAttribute As XmlAttribute
		Dim textChildElement As XmlElement
		Dim textChildElementAttribute As XmlAttribute
		Dim Name As String = ""
		Dim textString As String
		Dim bold As Boolean = False
		Dim italic As Boolean = False
		Dim underline As Boolean = False
		Dim fontFace As String = _TextFontFace
		Dim fontSize As Double = _TextFontSize
		Dim fontColor As Color = Color.Black

		' Parse attributes
		For Each textAttribute In textElement.Attributes
			If String.Compare(textAttribute.Name, "name", True) = 0 Then
				Name = CStr(textAttribute.Value)
			End If
		Next

		textString = ""

		Dim x As Double = 0
		Dim y As Double = 0

		' Parse whatever is known for the text element attributes
		For Each textAttribute In textElement.Attributes
			If String.Compare(textAttribute.Name, "xs", True) = 0 Then
				x = FIUToCM(Convert.ToInt32(textAttribute.Value))
			ElseIf String.Compare(textAttribute.Name, "ys", True) = 0 Then
				y = FIUToCM(Convert.ToInt32(textAttribute.Value))
			End If
		Next

		fontColor = ParseFontColor(textElement, fontColor)

		' A direct seg child replaces the collected text and can rename the label and set its font
		' and colour, with later seg children overriding earlier ones. Children inside segs are
		' joined, each followed by a space: First and Name give "First Name ". Font attributes
		' inside segs are not read.
		For Each textChildElement In textElement.ChildNodes
			If String.Compare(textChildElement.Name, "seg", True) = 0 Then
				textString = CStr(textChildElement.InnerText)
				fontColor = ParseFontColor(textChildElement, fontColor)

				For Each textChildElementAttribute In textChildElement.Attributes
					If String.Compare(textChildElementAttribute.Name, "bold", True) = 0 Then
						bold = GetBool(textChildElementAttribute.Value)
					ElseIf String.Compare(textChildElementAttribute.Name, "font", True) = 0 Then
						fontFace = textChildElementAttribute.Value
					ElseIf String.Compare(textChildElementAttribute.Name, "italic", True) = 0 Then
						italic = GetBool(textChildElementAttribute.Value)
					ElseIf String.Compare(textChildElementAttribute.Name, "size", True) = 0 Then
						fontSize = Culture.ConvertToDouble(textChildElementAttribute.Value)
					ElseIf String.Compare(textChildElementAttribute.Name, "underline", True) = 0 Then
						underline = GetBool(textChildElementAttribute.Value)
					ElseIf String.Compare(textChildElementAttribute.Name, "name", True) = 0 Then
						Name = CStr(textChildElementAttribute.Value)
					End If
				Next
			ElseIf String.Compare(textChildElement.Name, "segs", True) = 0 Then
				For Each textChildElementChild As XmlElement In textChildElement.ChildNodes
					If String.Compare(textChildElementChild.Name, "seg", True) = 0 Then
						textString = textString & textChildElementChild.InnerText & " "
					End If
				Next
			End If
		Next

		Dim labelObj As LabelObject = New LabelObject()
		labelObj._Name = Name
		labelObj._Text = textString
		labelObj._FontFace = fontFace
		labelObj._FontSize = fontSize
		labelObj._FontColor = fontColor
		labelObj._Bold = bold
		labelObj._Underline = underline
		labelObj._Italic = italic
		' The position is in centimetres; HandleRadiogroup uses it to place caption text.
		labelObj.X = x
		labelObj.Y = y
		' Unnamed texts are not registered, and a repeated name makes Hashtable.Add throw, which
		' ends the import.
		If Name <> "" Then _Labels.Add(Name, labelObj)
	End Sub

	' Pre-parses the checkbox elements defined in the XTF file.
	' This will glean the text that is not to be displayed.
	' This will be text, where the labelobject is not used to specify a caption
	Private Sub PreparseCheckbox(ByVal textElement As XmlElement)
		' Adds the labelobject names of a checkbox element's children to _NonCreateText, so
		' HandleText leaves those single-segment texts undrawn.
		Dim textChildElement As XmlElement
		Dim textChildElementName As String

		For Each textChildElement In textElement.ChildNodes
			If String.Compare(textChildElement.Name, "labelobject", True) = 0 Then
				textChildElementName = CStr(textChildElement.InnerText)
				_NonCreateText.Add(textChildElementName)
			End If
		Next
	End Sub

	' Pre-parses the radiogroup elements defined in the XTF file.
	' This will glean the text that is not to be displayed.
	' This will be text, where the labelobject is not used to specify a caption
	Private Sub PreparseRadiogroup(ByVal textElement As XmlElement)
		' Works like PreparseCheckbox, for the labelobject children of every radiobutton under
		' radiobuttons.
		Dim textChildElement As XmlElement
		Dim radiobuttonsElement As XmlElement
		Dim radiobuttonElement As XmlElement
		Dim radiobuttonChildElement As XmlElement
		Dim radiobuttonChildElementName As String

		For Each textChildElement In textElement.ChildNodes
			If String.Compare(textChildElement.Name, "radiobuttons", True) = 0 Then
				radiobuttonsElement = CType(textChildElement, XmlElement)
				For Each radiobuttonElement In radiobuttonsElement.ChildNodes
					If String.Compare(radiobuttonElement.Name, "radiobutton", True) = 0 Then
						For Each radiobuttonChildElement In radiobuttonElement.ChildNodes
							If String.Compare(radiobuttonChildElement.Name, "labelobject", True) = 0 Then
								radiobuttonChildElementName = CStr(radiobuttonChildElement.InnerText)
								_NonCreateText.Add(radiobuttonChildElementName)
							End If
						Next
					End If
				Next
			End If
		Next
	End Sub

	' Handles the page elements defined in the XTF file.
	Private Sub HandlePage(ByVal pageElement As XmlElement)
		' The number attribute is the 1-based page within this layout; adding _LayoutPagePrefix
		' gives the page's position across all layouts imported so far.
		Dim pageNumberText As String = CType(pageElement.GetAttribute("number"), String)
		Dim pageNumber As Integer = Convert.ToInt32(pageNumberText)

		' clone a new page if necessary
		If pageNumber + _LayoutPagePrefix > 1 Then
			_FormView.InsertPage(FormView.PageInsertType.Last)
		End If

		' The drawing control is taken from the form view after any insertion, so shapes go onto
		' the newly active page. Rendering and undo recording stay off while the page is built and
		' are switched back on at the end.
		_PDControl = _FormView.PDCtl
		_PDControl.EnableRendering = False
		_PDControl.RecordUndo = False

		Dim pageChildElement As XmlElement
		Dim pageChildChildElement As XmlElement
		Dim pageAttribute As XmlAttribute
		Dim pageChildChildAttribute As XmlAttribute
		Dim parseLayoutElement As XmlElement

		' The default page size is US Letter, 8.5 × 11 inches, expressed in centimetres.
		Dim width As Double = 21.59
		Dim height As Double = 27.94

		' Parse attributes
		For Each pageAttribute In pageElement.Attributes
			If String.Compare(pageAttribute.Name, "name", True) = 0 Then
				' The page index is zero-based.
				_FormView.Form.Pages.Item(pageNumber - 1 + _LayoutPagePrefix).Name = _LayoutPrefix & pageAttribute.Value
				_CurrentPageName = _LayoutPrefix & pageAttribute.Value
			ElseIf String.Compare(pageAttribute.Name, "wd", True) = 0 Then
				width = FIUToCM(Convert.ToInt32(pageAttribute.Value))
			ElseIf String.Compare(pageAttribute.Name, "ht", True) = 0 Then
				height = FIUToCM(Convert.ToInt32(pageAttribute.Value))
			End If
		Next

		' set the page size
		_FormView.Form.CustomPageSize = True
		' The size is set both on the form and on the page object, then applied to the drawing
		' control.
		_FormView.Form.CustomWidth = CMToTwips(width)
		_FormView.Form.CustomHeight = CMToTwips(height)
		CType(_FormView.Form.Pages.Item(pageNumber - 1 + _LayoutPagePrefix), MFFormPage).PaperSizeWidth = CMToTwips(width)
		CType(_FormView.Form.Pages.Item(pageNumber - 1 + _LayoutPagePrefix), MFFormPage).PaperSizeHeight = CMToTwips(height)
		_FormView.SetPageSize(_FormView.PDCtl)

		' Rendering is switched off again after SetPageSize so the shapes below are added without
		' drawing.
		_PDControl.EnableRendering = False

		' Parse children
		parseLayoutElement = Nothing
		' Only the last layout child of the page is used.
		For Each pageChildElement In pageElement.ChildNodes
			If String.Compare(pageChildElement.Name, "layout", True) = 0 Then
				parseLayoutElement = pageChildElement
			End If
		Next

		Dim tabTable As Hashtable = New Hashtable()

		If Not parseLayoutElement Is Nothing Then
			' All text elements are pre-read first, so label captions are known before any field,
			' checkbox or button that refers to them, whatever their order in the document.
			For Each pageChildChildElement In parseLayoutElement.ChildNodes
				If String.Compare(pageChildChildElement.Name, "text", True) = 0 Then
					PreparseText(pageChildChildElement)
				End If
			Next

			' Elements are handled in document order, and unknown element names are skipped.
			For Each pageChildChildElement In parseLayoutElement.ChildNodes
				If String.Compare(pageChildChildElement.Name, "line", True) = 0 Then
					HandleLine(pageChildChildElement)
				ElseIf String.Compare(pageChildChildElement.Name, "rect", True) = 0 Then
					HandleRectangle(pageChildChildElement)
				ElseIf String.Compare(pageChildChildElement.Name, "ellipse", True) = 0 Then
					HandleEllipse(pageChildChildElement)
				ElseIf String.Compare(pageChildChildElement.Name, "text", True) = 0 Then
					HandleText(pageChildChildElement)
				ElseIf String.Compare(pageChildChildElement.Name, "field", True) = 0 Then
					HandleField(pageChildChildElement)
				ElseIf String.Compare(pageChildChildElement.Name, "checkbox", True) = 0 Then
					HandleCheckbox(pageChildChildElement)
				ElseIf String.Compare(pageChildChildElement.Name, "radiogroup", True) = 0 Then
					HandleRadiogroup(pageChildChildElement)
				ElseIf String.Compare(pageChildChildElement.Name, "button", True) = 0 Then
					HandleButton(pageChildChildElement)
				ElseIf String.Compare(pageChildChildElement.Name, "combobox", True) = 0 Then
					HandleCombobox(pageChildChildElement)
				ElseIf String.Compare(pageChildChildElement.Name, "listbox", True) = 0 Then
					HandleListbox(pageChildChildElement)
				ElseIf String.Compare(pageChildChildElement.Name, "image", True) = 0 Then
					HandleImage(pageChildChildElement)
				End If
				' A tab attribute is credited to the last control in the page's control list,
				' which must be the control this element just added. Two entries with the same
				' control name make Hashtable.Add throw and end the import.
				For Each pageChildChildAttribute In pageChildChildElement.Attributes
					Select Case pageChildChildAttribute.Name
						Case "tab"
							Dim p As MFFormPage = CType(_FormView.Form.Pages.Item(pageNumber - 1 + _LayoutPagePrefix), MFFormPage)
							tabTable.Add(p.ControlList.Item(p.ControlList.Count - 1).Name, Convert.ToInt32(pageChildChildAttribute.Value))
					End Select
				Next
			Next
		End If

		Dim pg As MFFormPage = CType(_FormView.Form.Pages.Item(pageNumber - 1 + _LayoutPagePrefix), MFFormPage)
		' Controls with tab numbers come first, in ascending order, and controls without one
		' follow them.
		pg.ControlList.Sort(New TabSorter(tabTable))

		_PDControl.ActivePage.Selection.Clear()
		_PDControl.EnableRendering = True
		_PDControl.RecordUndo = True
	End Sub

	''' <summary>
	''' Orders form controls by the tab numbers recorded for each control name. A control without an
	''' entry compares as Integer.MaxValue and so sorts last.
	''' </summary>
	Private Class TabSorter
		Implements IComparer

		Private _tabTable As Hashtable

		Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
			Dim mff1 As MFFormControl = CType(x, MFFormControl)
			Dim mff2 As MFFormControl = CType(y, MFFormControl)

			Dim tabX As Integer = Integer.MaxValue
			Dim tabXName As String = mff1.Name
			If _tabTable.ContainsKey(tabXName) Then
				tabX = CInt(_tabTable.Item(tabXName))
			End If

			Dim tabY As Integer = Integer.MaxValue
			Dim tabYName As String = mff2.Name
			If _tabTable.ContainsKey(tabYName) Then
				tabY = CInt(_tabTable.Item(tabYName))
			End If

			' Example: tabs 2 and 5 give a negative result, tab 2 against a control without a tab
			' also gives a negative result, and two controls without tabs compare equal.
			Compare = tabX.CompareTo(tabY)
		End Function

		Public Sub New(ByVal tabTable As Hashtable)
			_tabTable = tabTable
		End Sub
	End Class

	' Handles the layout elements defined in the XTF file.
	Private Sub HandleLayout(ByVal layoutElement As XmlElement, ByVal progressBar As ProgressBar)
		' Imports one formlayout: resets the label tables, sets the layout prefix from layouttype,
		' builds each page in order, then advances _LayoutPagePrefix so the next layout appends
		' its pages.
		Dim lCurrentPage As Integer = 0
		Dim layoutChildElement As XmlElement
		Dim parsePagesElement As XmlElement
		Dim parsePageElement As XmlElement
		Dim layoutAttribute As XmlAttribute

		' Labels and suppressed texts are scoped to one layout, so names may repeat across
		' layouts.
		_NonCreateText.Clear()
		_Labels.Clear()

		' Parse attributes
		For Each layoutAttribute In layoutElement.Attributes
			If String.Compare(layoutAttribute.Name, "layouttype", True) = 0 Then
				' The prefix is reset only when layouttype is present; a layout without it keeps
				' the prefix of the previous layout.
				_LayoutPrefix = ""
				If String.Compare(layoutAttribute.Value, "print", True) = 0 Then
					_LayoutType = LayoutType.Print
					' Print layouts prefix names with pl; all and display layouts use no prefix.
					_LayoutPrefix = "pl"
				ElseIf String.Compare(layoutAttribute.Value, "all", True) = 0 Then
					_LayoutType = LayoutType.All
				ElseIf String.Compare(layoutAttribute.Value, "display", True) = 0 Then
					_LayoutType = LayoutType.Display
				End If
			End If
		Next

		' Parse children
		parsePagesElement = Nothing
		For Each layoutChildElement In layoutElement.ChildNodes
			If String.Compare(layoutChildElement.Name, "pages", True) = 0 Then
				parsePagesElement = layoutChildElement
			End If
		Next

		lCurrentPage = 0

		If Not parsePagesElement Is Nothing Then
			For Each parsePageElement In parsePagesElement.ChildNodes
				If String.Compare(parsePageElement.Name, "page", True) = 0 Then
					' DoEvents lets the window repaint and the progress bar update between pages.
					System.Windows.Forms.Application.DoEvents()
					HandlePage(parsePageElement)
					progressBar.PerformStep()
					lCurrentPage = lCurrentPage + 1
				End If
			Next
		End If
		' Example: two layouts of 3 pages each leave the prefix at 3 after the first and at 6
		' after the second.
		_LayoutPagePrefix = _LayoutPagePrefix + lCurrentPage
	End Sub

	' This the class entry point. The xml file is unzipped from the xtf file
	' The fdx file is then mapped to a MiFORMS form
	Public Function Import(ByVal strFile As String, ByVal formView As FormView, ByVal progressBar As ProgressBar, ByVal statusLabel As Label) As Boolean
		_FormView = formView

		' A missing file returns False before anything changes. Every later failure is caught
		' below, which ends the field list update and returns False.
		If File.Exists(strFile) = False Then
			Return False
		End If

		Dim dataFile As FileStream

		Try
			' Field list updates are suspended for the whole import, and every return path ends
			' them again.
			_FormView.FieldList.BeginUpdate()
			Dim data() As Byte
			' The buffer has 65536 bytes but each read asks for 65535; reading stops when Read
			' returns 0 at the end of the file.
			ReDim data(65535)

			Dim bytesRead As Integer
			dataFile = File.OpenRead(strFile)

			Dim ms As MemoryStream = New MemoryStream()
			bytesRead = -1
			While bytesRead <> 0
				bytesRead = dataFile.Read(data, 0, 65535)
				If bytesRead > 0 Then
					ms.Write(data, 0, bytesRead)
				End If
			End While

			dataFile.Close()

			' Scan the Bytes for XTF file info

			Dim C() As Byte = ms.GetBuffer

			' Version of the XTF container file
			Dim strContainerFileVersion As String = ""
			' GetBuffer returns the stream's internal array, which can be longer than the data, so
			' every scan below is bounded by ms.Length. The header is read byte by byte, each byte
			' taken as a character code.
			Dim l As Integer
			' The characters up to the first comma form the container version, and l is moved past
			' the comma so the next scan starts after it. Example: a header starting 1,3, gives
			' container version 1 and definition version 3.
			For l = 0 To ms.Length - 1
				If Char.ConvertFromUtf32(C(l)) <> "," Then
					strContainerFileVersion = strContainerFileVersion & Char.ConvertFromUtf32(C(l))
				Else
					l = l + 1
					Exit For
				End If
			Next
			' A different version only asks the user; answering No ends the import, and Yes goes
			' on with the same parsing.
			If strContainerFileVersion <> _KnownContainerFileVersion Then
				If MFDMsgBox(String.Format(rm.GetString("XTF_ContainerFileVersionQuestion"), strContainerFileVersion, _KnownContainerFileVersion), MsgBoxStyle.YesNo, rm.GetString("XTF_ContainerFileVersion")) = MsgBoxResult.No Then
					_FormView.FieldList.EndUpdate()
					Return False
				End If
				statusLabel.Update()
				System.Windows.Forms.Application.DoEvents()
			End If

			' Version of the formdefinition.
			Dim strFormDefinitionVersionLevel As String = ""
			' For l = l continues from where the previous scan stopped.
			For l = l To ms.Length - 1
				If Char.ConvertFromUtf32(C(l)) <> "," Then
					strFormDefinitionVersionLevel = strFormDefinitionVersionLevel & Char.ConvertFromUtf32(C(l))
				Else
					l = l + 1
					Exit For
				End If
			Next
			If strFormDefinitionVersionLevel <> _KnownFormDefinitionVersionLevel Then
				If MFDMsgBox(String.Format(rm.GetString("XTF_FormDefinitionVersionLevelQuestion"), strFormDefinitionVersionLevel, _KnownFormDefinitionVersionLevel), MsgBoxStyle.YesNo) = MsgBoxResult.No Then
					_FormView.FieldList.EndUpdate()
					Return False
				End If
			End If

			' Binary trailer within the container used to encrypt/decrypt stuff
			Dim strEncryptionTrailer As String = ""
			' The next field runs up to a backslash, and l is again moved past the delimiter.
			For l = l To ms.Length - 1
				If Char.ConvertFromUtf32(C(l)) <> "\" Then
					strEncryptionTrailer = strEncryptionTrailer & Char.ConvertFromUtf32(C(l))
				Else
					l = l + 1
					Exit For
				End If
			Next

			' Key offset used to decode the zip content
			Dim sTemp As String = ""
			Dim iTemp As Integer
			Dim iTemp2 As Integer

			' In the key field each byte is divided by 3 and rounded to give a character, up to a
			' byte whose character is ä. The characters collected must form an integer for
			' Convert.ToInt32.
			For l = l To ms.Length - 1
				If Char.ConvertFromUtf32(C(l)) <> "ä" Then
					sTemp = sTemp & Char.ConvertFromUtf32(CInt(C(l) / 3))
				Else
					l = l + 1
					Exit For
				End If
			Next

			' The starting offset for the byte transform below is derived from the key by the two
			' integer steps that follow.
			iTemp = Convert.ToInt32(sTemp)
			iTemp = iTemp / 65538
			iTemp2 = iTemp Mod Math.Floor(iTemp / 12)

			' The very finally, the XTF contains the MiForm definition and the layout as Zip file
			_XTFPath = Path.Combine(Path.GetTempPath, "XTF_" & System.DateTime.Now.Ticks)
			' The folder name uses the current tick count, so each import gets its own folder
			' under the temp path; it holds form.zip and everything extracted from it.
			Directory.CreateDirectory(_XTFPath)
			dataFile = File.Create(Path.Combine(_XTFPath, "form.zip"))
			'Extract zip file from binary file
			Dim b As Byte
			Dim ib As Integer
			' Every remaining byte is inverted (255 − b), reduced by the running offset and
			' brought back into 0–255 by adding 256; the offset grows by one per byte. Example:
			' byte 200 with offset 60 gives 55 − 60 = −5, written as 251.
			For l = l To ms.Length - 1
				b = C(l)
				b = 255 - b

				ib = b
				ib = ib - iTemp2
				While (ib < 0)
					ib = ib + 256
				End While
				b = CType(ib, Byte)
				iTemp2 = iTemp2 + 1
				dataFile.WriteByte(b)
			Next

			dataFile.Close()
			ms.Close()

			' Extract the MiForm file to be processed by the code below
			Dim FastZip As ICSharpCode.SharpZipLib.Zip.FastZip = New ICSharpCode.SharpZipLib.Zip.FastZip()
			' All entries are extracted into the same folder, next to form.zip; form.fdx and any
			' images must be inside the archive.
			FastZip.ExtractZip(Path.Combine(_XTFPath, "form.zip"), _XTFPath, "")

			' Read the FDX MiFORMS file
			Dim FDXFileName As String = Path.Combine(_XTFPath, "form.fdx")
			Dim fdxDocument As XmlDocument = New XmlDocument()
			fdxDocument.Load(FDXFileName)
			Dim rootElement As XmlElement = Nothing
			rootElement = fdxDocument.DocumentElement

			' Create a new MiForm and 
			' start to create the MiFORMS form layout, etc.
			_FormView.NewMFForm(rm.GetString("FormBridge_Import"), rm.GetString("FormBridge_Form"), "", False, 0, 0)
			' A new form is created before any element is read; the last formlayouts child of the
			' root is the one used.
			Dim formlayoutsElement As XmlElement = Nothing
			Dim parseElement As XmlElement
			Dim parsePageCount As Integer = 0

			For Each parseElement In rootElement.ChildNodes
				If String.Compare(parseElement.Name, "formlayouts", True) = 0 Then
					formlayoutsElement = parseElement
				End If
			Next

			Dim parseLayoutElement As XmlElement
			Dim parsePagesElement As XmlElement
			Dim parsePageElement As XmlElement
			parsePageCount = 0

			' The pages of all layouts are counted first, only to size the progress bar.
			For Each parseLayoutElement In formlayoutsElement.ChildNodes
				If String.Compare(parseLayoutElement.Name, "formlayout", True) = 0 Then
					For Each parsePagesElement In parseLayoutElement.ChildNodes
						If String.Compare(parsePagesElement.Name, "pages", True) = 0 Then
							For Each parsePageElement In parsePagesElement.ChildNodes
								If String.Compare(parsePageElement.Name, "page", True) = 0 Then
									parsePageCount = parsePageCount + 1
								End If
							Next
						End If
					Next
				End If
			Next

			progressBar.Minimum = 0
			' There is one step before the defaults, one per page in HandleLayout and one at the
			' end: three pages give a maximum of 5.
			progressBar.Maximum = parsePageCount + 2
			progressBar.Step = 1
			progressBar.Value = 0
			progressBar.PerformStep()

			Dim formElement As XmlElement
			' Defaults and entry device are applied in a separate pass before any layout, so they
			' affect every page wherever they appear under the root.
			For Each formElement In rootElement.ChildNodes
				If String.Compare(formElement.Name, "formdefaults", True) = 0 Then
					HandleFormDefaults(CType(formElement, XmlElement))
				ElseIf String.Compare(formElement.Name, "entrydevice", True) = 0 Then
					HandleEntryDevice(CType(formElement, XmlElement))
				End If
			Next

			Dim parseLayoutDefinitionElement As XmlElement
			If Not formlayoutsElement Is Nothing Then
				' Layouts are imported in document order, each one appending its pages after those
				' of the previous layout.
				For Each parseLayoutDefinitionElement In formlayoutsElement.ChildNodes
					If String.Compare(parseLayoutDefinitionElement.Name, "formlayout", True) = 0 Then
						HandleLayout(CType(parseLayoutDefinitionElement, XmlElement), progressBar)
					End If
				Next
			End If
		Catch ex As Exception
			' Any exception from parsing, conversion or drawing ends up here; the form is marked
			' not dirty and the import reports failure.
			_FormView.FieldList.EndUpdate()
			_FormView.Dirty = False
			Return False
		End Try

		' With several pages the view returns to the first page; otherwise the single page is
		' rendered.
		If _FormView.NumPages > 1 Then
			_FormView.GotoPage(0, False)
		Else
			_FormView.PDCtl.Render()
		End If

		_FormView.FieldList.EndUpdate()
		_FormView.RefreshFieldList(Nothing)
		progressBar.PerformStep()
		' The temporary folder and its extracted files are removed only after a successful import.
		Directory.Delete(_XTFPath, True)

		Return True
	End Function

End Class
