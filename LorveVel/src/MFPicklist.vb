Imports System
Imports System.IO
Imports System.Xml
Imports System.Drawing
Imports System.Windows.Forms
Imports TalroVel.MiForms

''' <summary>
''' Saved as a PICKLIST element and exported as a PDF combo box that lists the first item of each
''' value tuple.
''' </summary>
<Serializable()> _
Public Class MFPicklist
	Inherits MFFormControl
	' Represents a drop-down combo box that contains 
	' values selected from a picklist.


	' The picklist can either be fetched via the use of 
	' lookups from a file on the machine, such as a db file
	' or by an external request to a server, with the user
	' supplied input as the criteria. The result set must be 
	' a result set with a fixed number of columns, but 
	' a variable number of rows. The value of the first column
	' in the row is placed in the picklist control. Upon 
	' selecting a row from the picklist, all of the return values
	' from the row are placed in the datamapped fields.

#Region " Private Member Variables "
	''' <summary>
	''' KEEP_ALIVE is always written, as YES or NO. TTL is written as its number, 0 by default.
	''' </summary>
	Private m_bKeepAlive As Boolean = False
	Private m_nTTL As Int32 = 0
	Private m_strTypeface As String = "Arial"
	Private m_nTypesize As Int32 = "12"
	Private m_nTypeColor As Color = Color.Black
	Private _bBold As Boolean = False
	Private _bItalics As Boolean = False
	Private _bUnderline As Boolean = False
	Private _bStrike As Boolean = False
	' VERSION 3.51 updates
	Private m_aryValueTuples As New ArrayList
#End Region

#Region " Public Methods "
#End Region

#Region " Public Properties "
	''' <summary>
	''' Overloads hides the base Name only for this type. When set through an MFFormControl
	''' reference, the base Name runs and the datamaps are not renamed. The datamaps are renamed
	''' before m_strName changes, because the lookup needs the old name.
	''' </summary>
	Public Overloads Property Name() As String
		Get
			Return m_strName
		End Get
		Set(ByVal Value As String)
			' Perform a global update of the MiField name in all Datapath objects:
			UpdateSelfDatamap(m_strName, Value)
			m_strName = Value
		End Set
	End Property

	' must match content in Datamap
	Public Property KeepAlive() As Boolean
		Get
			Return m_bKeepAlive
		End Get
		Set(ByVal Value As Boolean)
			m_bKeepAlive = Value
		End Set
	End Property

	' must match content in Datamap
	Public Property TTL() As Int32
		Get
			Return m_nTTL
		End Get
		Set(ByVal Value As Int32)
			m_nTTL = Value
		End Set
	End Property

	''' <summary>
	''' Returns the live list, so callers add and remove tuples on this instance directly.
	''' </summary>
	Public ReadOnly Property ValueTuples() As ArrayList
		Get
			Return m_aryValueTuples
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
		' this implementation defines how MFPicklist 
		' handles creating new instances of 
		' itself

		' Specify Shape-specific attributes
		m_shapeType = MFForm.ShapeType.Picklist
		' Set directly, bypassing the Name setter, so no datamap is touched at construction.
		m_strName = rm.GetString("New_Picklist")
		m_strRuntimeTypeName = "Picklist"
		m_nIconIndex = 12
	End Sub

#Region " Other Methods "
	''' <summary>
	''' Acts only when there is exactly one datapath; with none or several, nothing is renamed.
	''' Every datamap of that datapath whose MiField equals the old name gets the new one.
	''' </summary>
	Private Sub UpdateSelfDatamap(ByVal strOld As String, ByVal strNew As String)
		If m_aryDatapaths.Count <> 1 Then Return

		Dim xdatapath As MFDatapath = CType(m_aryDatapaths(0), MFDatapath)
		Dim i As Integer
		For i = 0 To xdatapath.Datamaps.Count - 1
			Dim xdatamap As MFDatamap = CType(xdatapath.Datamaps(i), MFDatamap)
			If xdatamap.MiField = strOld Then
				xdatamap.MiField = strNew
			End If
		Next

	End Sub

	Public Overrides Function BuildPDFForm(ByRef xfields As AFORMAUTLib.Fields, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, ByVal pagenum As Integer, ByVal xprefs As DrawingPrefs) As Boolean
		Dim l As Integer
		Dim t As Integer
		Dim w As Integer
		Dim h As Integer

		Dim xshape As POLARDRAW20Lib.Shape
		xshape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)

		l = Math.Min(xshape.Left, xshape.Right) / TwipsPerPoint
		If xpd.ActivePage.Landscape Then
			t = (xpd.ActivePage.Width - Math.Min(xshape.Top, xshape.Bottom)) / TwipsPerPoint
		Else
			t = (xpd.ActivePage.Height - Math.Min(xshape.Top, xshape.Bottom)) / TwipsPerPoint
		End If
		w = Math.Abs(xshape.Width) / TwipsPerPoint
		h = Math.Abs(xshape.Height) / TwipsPerPoint

		Dim xfield As AFORMAUTLib.Field
		xfield = xfields.Add(GetPDFSafeName(), "combobox", CType(pagenum, Short), l, t, l + w, t - h)

		Dim iIndex As Integer
		' With no tuples this declares an empty array with upper bound -1, and the populate call
		' below is skipped.
		Dim strPicks(m_aryValueTuples.Count - 1) As String
		For iIndex = 0 To m_aryValueTuples.Count - 1
			Dim xTuple As MFPicklistValueTuple
			xTuple = m_aryValueTuples(iIndex)
			' Each tuple must hold at least one item. Only the first item's value becomes a list
			' entry.
			Dim xTupleItem As MFPicklistValueTupleItem = xTuple.Tuples(0)
			strPicks(iIndex) = xTupleItem.Value
		Next
		If m_aryValueTuples.Count > 0 Then
			' The same array serves as both display text and export value.
			xfield.PopulateListOrComboBox(strPicks, strPicks)
		End If

		' Every exported picklist gets a solid black border one unit wide.
		xfield.SetBorderColor("RGB", 0, 0, 0, 0)
		xfield.BorderStyle = "solid"
		xfield.BorderWidth = 1

		' The font comes from the drawing preferences, not from this control's Typeface or
		' TypeSize.
		xfield.TextFont = GetPDFSafeFont(xprefs.FontTypeface)
		xfield.TextSize = CType(xprefs.FontSize, Short)

		Return True
	End Function

	Public Sub WriteXML(ByVal xfile As XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
		' VERSION 3.5 Updates

		xfile.WriteStartElement("PICKLIST")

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

		' * CARRYOVER [String, optional] 
		'      Choices: YES
		If m_bCarryover Then
			xfile.WriteAttributeString("CARRYOVER", "YES")
		End If

		' * KEEP_ALIVE [String, optional] 
		'      Choices: YES, NO
		If m_bKeepAlive Then
			xfile.WriteAttributeString("KEEP_ALIVE", "YES")
		Else
			xfile.WriteAttributeString("KEEP_ALIVE", "NO")
		End If

		' * TTL [Integer, optional] 
		xfile.WriteAttributeString("TTL", m_nTTL)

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

		Dim xshape As POLARDRAW20Lib.Shape
		xshape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)
		Dim sX As Single
		Dim sY As Single
		Dim sW As Single
		Dim sH As Single
		' Same conversion as for ink edits, read straight from the shape. Min and Abs keep a
		' reversed shape positive, and each unit is scaled by 0.001764.
		sX = Math.Min(xshape.Left, xshape.Right) * 0.001764
		sY = Math.Min(xshape.Top, xshape.Bottom) * 0.001764
		sW = Math.Abs(xshape.Right - xshape.Left) * 0.001764
		sH = Math.Abs(xshape.Bottom - xshape.Top) * 0.001764

		' * POSITION [Single, in Inches, both values required] 
		xfile.WriteAttributeString("POSITION", Culture.SingleToString(sX, "0.00") & "," & Culture.SingleToString(sY, "0.00"))

		' * SIZE [Single, in Inches, both values required] 
		xfile.WriteAttributeString("SIZE", Culture.SingleToString(sW, "0.00") & "," & Culture.SingleToString(sH, "0.00"))

		' XPATH
		If m_strXPath <> "" Then
			xfile.WriteAttributeString("XPATH", m_strXPath)
		End If

		Dim i As Integer
		' Tuples are written as child elements, so every PICKLIST attribute must be written before
		' this loop. XmlTextWriter accepts no attributes after element content.
		For i = 0 To m_aryValueTuples.Count - 1
			Dim xValueTuple As MFPicklistValueTuple
			xValueTuple = CType(m_aryValueTuples(i), MFPicklistValueTuple)
			xValueTuple.WriteXML(xfile)
		Next

		' to avoid versioning breakages for the moment, in 3.53 move the database info
		' to the first datapath and clear it from the supplemental txt file.
		If m_aryValueTuples.Count > 0 AndAlso m_aryDatapaths.Count > 0 Then
			Dim xdp As MFDatapath = CType(m_aryDatapaths.Item(0), MFDatapath)
			xdp.DatabaseName = ""
		End If

		WriteCommonXML(xfile, sX, sY, sW, sH, False)

		xfile.WriteEndElement()
	End Sub
#End Region

End Class
