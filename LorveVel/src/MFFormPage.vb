' Holds one page of a form: its name, paper size, margins, the controls placed on it, a byte
' stream that the PolarDraw control reads, optional EPS bytes and lock flags. BuildPDFForm and
' WriteXML both begin with LoadVectorRepresentation, which loads this page into the shared drawing
' control. They then ungroup its shapes and let each control emit itself from that loaded page.
' WriteXML writes one PAGE element. It holds the controls in list order, then either one
' rasterized page (Version4_x) or an optional SVG plus one PNG per resolution of the owning form,
' and then any EPS data. SetForm links the owning form, which rename notifications and the non-4.x
' export path dereference.
#Region "Imports"
Imports System.Xml
Imports System.IO
Imports System.Text
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports TalroVel.MiForms
#End Region

<Serializable()> Public Class MFFormPage
#Region "GdiHelpers"
	Declare Function GetDeviceCaps Lib "gdi32" (ByVal hdc As Integer, ByVal nIndex As Integer) As Integer

#End Region

	Public Property Name() As String
		Get
			Return m_strName
		End Get
		Set(value As String)
			' The owning form is told only when an existing name really changes, and it hears
			' before the field is overwritten, so it receives both old and new names. In VB a
			' Nothing string equals "", so the first assignment on a new page notifies nobody.
			If m_strName <> "" And m_strName <> value Then
				If m_xForm IsNot Nothing Then
					m_xForm.PageNameChange(m_strName, value)
				End If
			End If
			m_strName = value
		End Set
	End Property

	Public Property PaperSizeWidth() As Long
		Get
			Return m_nPaperSizeWidth
		End Get
		Set(value As Long)
			m_nPaperSizeWidth = value
		End Set
	End Property

	Public Property PaperSizeHeight() As Long
		Get
			Return m_nPaperSizeHeight
		End Get
		Set(value As Long)
			m_nPaperSizeHeight = value
		End Set
	End Property

	Public Property PaperSizeName() As String
		Get
			Return m_strPaperSizeName
		End Get
		Set(value As String)
			m_strPaperSizeName = value
		End Set
	End Property

	Public Property LMargin() As Single
		Get
			Return m_nLMargin
		End Get
		Set(value As Single)
			m_nLMargin = value
		End Set
	End Property

	Public Property RMargin() As Single
		Get
			Return m_nRMargin
		End Get
		Set(value As Single)
			m_nRMargin = value
		End Set
	End Property

	Public Property TMargin() As Single
		Get
			Return m_nTMargin
		End Get
		Set(value As Single)
			m_nTMargin = value
		End Set
	End Property

	Public Property BMargin() As Single
		Get
			Return m_nBMargin
		End Get
		Set(value As Single)
			m_nBMargin = value
		End Set
	End Property

	Public Property ControlList() As ArrayList
		Get
			Return m_controls
		End Get
		Set(value As ArrayList)
			m_controls = value
		End Set
	End Property

	Public Property Zmap() As ArrayList
		Get
			Return m_zmap
		End Get
		Set(value As ArrayList)
			m_zmap = value
		End Set
	End Property

	Public Property VectorRepresentation() As Byte()
		Get
			Dim b() As Byte
			' Arrays are reference types, so callers get the page's own buffer, and changing its
			' bytes changes what LoadVectorRepresentation later writes.
			b = m_vectorRep
			Return b
		End Get
		Set(value As Byte())
			m_vectorRep = value
		End Set
	End Property

	Public Property EPSData() As Byte()
		Get
			Return m_bEPS
		End Get
		Set(value As Byte())
			m_bEPS = value
		End Set
	End Property

#Region "Public Lock Properties"
	'Default Field Lock Settings
	Public Property FormLock_LockDelete() As Boolean
		Get
			Return m_LockDelete
		End Get
		Set(ByVal Value As Boolean)
			m_LockDelete = Value
		End Set
	End Property
	Public Property FormLock_LockEdit() As Boolean
		Get
			Return m_LockEdit
		End Get
		Set(ByVal Value As Boolean)
			m_LockEdit = Value
		End Set
	End Property
	Public Property FormLock_LockPageOrder() As Boolean
		Get
			Return m_LockPageOrder
		End Get
		Set(ByVal Value As Boolean)
			m_LockPageOrder = Value
		End Set
	End Property
#End Region

#Region "Constructor/Destructor"
	Public Sub New()
		' Starts the stream as a one-byte array so LoadVectorRepresentation never sees Nothing; an
		' untouched page writes a single zero byte.
		ReDim m_vectorRep(0)
	End Sub

#End Region

#Region "Methods"
	' ****************************************************************************************
	'   Form Page Setup
	' ****************************************************************************************
	Public Sub SetForm(xform As MFForm)
		m_xForm = xform
	End Sub

	Public Sub AddFormControl(ByRef fc As MFFormControl)
		m_controls.Add(fc)
	End Sub

	Public Sub RemoveFormControl(ByRef fc As MFFormControl)
		m_controls.Remove(fc)
	End Sub

	Public Function LoadVectorRepresentation(ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw) As Boolean
		Dim strVectorFile As String
		'Create temporary file
		strVectorFile = System.IO.Path.GetTempFileName
		Dim fsTempFile As System.IO.FileStream
		Dim bVectorImage() As Byte
		Dim nID As Integer
		Try
			fsTempFile = New System.IO.FileStream(strVectorFile, IO.FileMode.Create, IO.FileAccess.Write)
		Catch
			Return False
		End Try
		' Write the file to disk
		bVectorImage = m_vectorRep
		nID = bVectorImage.GetLength(0)
		Try
			fsTempFile.Write(bVectorImage, 0, nID)
			' The stream must be closed before xpd.Read so all bytes are on disk when the drawing
			' control opens the file.
			fsTempFile.Close()
			xpd.Read(strVectorFile)
			' The temp file is removed after a successful read as well as in the failure branch
			' below.
			IO.File.Delete(strVectorFile)
		Catch
			IO.File.Delete(strVectorFile)
			Return False
		End Try
		Return True
	End Function

	Public Function BuildPDFForm(ByRef xfields As AFORMAUTLib.Fields, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, pagenum As Integer, xprefs As DrawingPrefs) As Boolean

		' Fails only when the page cannot be loaded; the results of the per-control BuildPDFForm
		' calls are ignored and True is returned.
		If Me.LoadVectorRepresentation(xpd) = False Then Return False

		'--- hotspots not rendered, but transparency is handled outside of this call
		xpd.ActivePage.Shapes.SelectAll()
		' Shapes are ungrouped before any control looks up its shape by ID on the active page.
		xpd.ActivePage.Selection.ShapeRange.Ungroup(True)
		Dim i As Integer
		Dim xctl As MFFormControl
		For i = 0 To m_controls.Count - 1
			xctl = CType(m_controls(i), MFFormControl)
			Select Case xctl.ShapeType
				' Types not listed here, such as Hidden, GPS, Barcode or Hotspot, add no PDF
				' field.
				Case MFForm.ShapeType.Checkbox, MFForm.ShapeType.RadioButton
					'Already Handled Elsewhere
				Case MFForm.ShapeType.CTextGroup, MFForm.ShapeType.CheckboxGroup, MFForm.ShapeType.Freeform, MFForm.ShapeType.Picklist, MFForm.ShapeType.InkEdit, MFForm.ShapeType.DynamicLabel
					Globals.LogLine("Building Control: " & xctl.Name)
					xctl.BuildPDFForm(xfields, xpd, pagenum, xprefs)
					Globals.LogLine("Finished Control: " & xctl.Name)
			End Select
		Next

		Return True
	End Function

	Public Function WriteXML(xfile As XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, seqnum As Integer, nImgRes As Long, bUseTiff As Boolean, nSysVersion As MFForm.SystemVersions, wpfExport As Boolean) As Boolean
		Dim strRenderedPageFile As String = "", strXmlString As String, blob() As Byte
		Dim fsTempFile As FileStream
		Dim nNextFormControl As Integer
		Dim ctlFormControl As MFFormControl
		Dim i As Integer, nLeft As Integer, nRight As Integer, nTop As Integer, nBottom As Integer
		Dim n As UInteger
		If Not LoadVectorRepresentation(xpd) Then Return False

		Dim fPageWidthCm As Single, fPageHeightCm As Single, fTemp As Single

		Dim strXmlBackground As String = ""
		Dim alUngroupedShapes As New ArrayList
		Dim nExpectedShapes As Integer, j As Integer
		'Do the MiForms 4.x Rendering here
		If nSysVersion = MFForm.SystemVersions.Version4_x Then
			'Build a rendered image at the specified DPI, and cache that for later use
			strRenderedPageFile = System.IO.Path.GetTempFileName
			' Only the unique name is kept; RenderImageToFile appends ".png" or ".tiff" and
			' returns that longer path, which is read back later. Rendering happens before the
			' ungrouping below.
			System.IO.File.Delete(strRenderedPageFile)
			strRenderedPageFile = RenderImageToFile(xpd, CInt(nImgRes), strRenderedPageFile, bUseTiff)
		End If

		'--- create a background from the form page, then ungroup the shapes
		xpd.ActivePage.Shapes.SelectAll()
		xpd.ActivePage.Selection.ShapeRange.Ungroup(True)

		'--- Get the page width also, to determine if we need to convert the size value to landscape
		fPageWidthCm = CSng(xpd.ActivePage.Width * 0.001764)
		fPageHeightCm = CSng(xpd.ActivePage.Height * 0.001764)

		If xpd.Landscape Then
			'Swap Values
			fTemp = fPageWidthCm
			fPageWidthCm = fPageHeightCm
			fPageHeightCm = fTemp
		End If
		xfile.WriteStartElement("PAGE")
		xfile.WriteAttributeString("SEQ_NUM", CStr(seqnum))
		xfile.WriteAttributeString("SIZE", Culture.SingleToString(fPageWidthCm, "0.00") & "," & Culture.SingleToString(fPageHeightCm, "0.00"))
		' Only non-4.x exports carry the page name.
		If nSysVersion <> MFForm.SystemVersions.Version4_x Then
			xfile.WriteAttributeString("NAME", m_strName)
		End If

		For i = 0 To m_controls.Count - 1
			ctlFormControl = CType(m_controls(i), MFFormControl)
			'Set TabOrder to Correlate to our actions here
			ctlFormControl.TabOrder = i + 1
			Try
				Select Case ctlFormControl.ShapeType
					Case MFForm.ShapeType.CTextGroup
						CType(ctlFormControl, MFCTextGroup).WriteXML(xfile, xpd)
					' Checkbox and RadioButton cases are empty, so those controls get a tab order
					' but no element of their own here.
					Case MFForm.ShapeType.Checkbox
					Case MFForm.ShapeType.CheckboxGroup
						CType(ctlFormControl, MFCheckboxGroup).WriteXML(xfile, xpd)
					Case MFForm.ShapeType.Freeform
						CType(ctlFormControl, MFFreeform).WriteXML(xfile, xpd)
					Case MFForm.ShapeType.RadioButton
					Case MFForm.ShapeType.Hidden
						CType(ctlFormControl, MFHidden).WriteXML(xfile, xpd)
					Case MFForm.ShapeType.Picklist
						CType(ctlFormControl, MFPicklist).WriteXML(xfile, xpd)
					Case MFForm.ShapeType.GPS
						CType(ctlFormControl, MFGPS).WriteXML(xfile, xpd)
					Case MFForm.ShapeType.Barcode
						CType(ctlFormControl, MFBarcode).WriteXML(xfile, xpd)
					Case MFForm.ShapeType.Hotspot
						CType(ctlFormControl, MFHotspot).WriteXML(xfile, xpd)
					Case MFForm.ShapeType.InkEdit
						CType(ctlFormControl, MFInkEdit).WriteXML(xfile, xpd)
					Case MFForm.ShapeType.AudioAnnotation
						CType(ctlFormControl, MFAudioAnnotation).WriteXML(xfile, xpd)
					Case MFForm.ShapeType.DynamicLabel
						CType(ctlFormControl, MFStatic).WriteXML(xfile, xpd)
					Case MFForm.ShapeType.ImageAnnotation
						CType(ctlFormControl, MFImageAnnotation).WriteXML(xfile, xpd)
					Case MFForm.ShapeType.Grid
						CType(ctlFormControl, MFGrid).WriteXML(xfile, xpd)
					Case MFForm.ShapeType.Region
						CType(ctlFormControl, MFRegion).WriteXML(xfile, xpd)
				End Select
			Catch excp As Exception
				' Any control's exception ends the whole page export with False; the PAGE element
				' is not closed in xfile.
				MFDMsgBox(String.Format(rm.GetString("Err_FileExportFailed"), excp.ToString), MsgBoxStyle.Critical)
				DumpException(excp)
				Return False
			End Try
		Next

		'Now, write our rendered background here
		If nSysVersion = MFForm.SystemVersions.Version4_x Then
			Try
				'NOTE: We are intentionally not exporting the InkObjectMetaFile for speed purposes, and because
				'it is not supported in the mobile client at all, not even 4.x
				fsTempFile = New FileStream(strRenderedPageFile, IO.FileMode.Open, IO.FileAccess.Read)
				' The byte count must fit in an Integer; CInt throws on larger files, and the
				' Catch below reports it as a render failure.
				nNextFormControl = CInt(fsTempFile.Length)
				ReDim blob(nNextFormControl - 1)
				fsTempFile.Read(blob, 0, nNextFormControl)
				strXmlString = Convert.ToBase64String(blob)
				fsTempFile.Close()
				' The rendered file is deleted once it has been Base64-encoded.
				IO.File.Delete(strRenderedPageFile)
			Catch excp As Exception
				MFDMsgBox(String.Format(rm.GetString("Err_CouldNotRenderBackground"), seqnum), MsgBoxStyle.OkOnly)
				IO.File.Delete(strRenderedPageFile)
				DumpException(excp)
				Return False
			End Try
			xfile.WriteStartElement("RENDERED_PAGE")
			xfile.WriteString(strXmlString)
			xfile.WriteEndElement()
		Else
			'Write SVG
			If m_xForm.AlloweWebSVG Then
				' The extra ungrouping is wrapped in one undo step, ended after the SVG export.
				xpd.BeginUndoStep()
				xpd.ActivePage.Selection.ShapeRange.Ungroup(True)

				'--- for g3s you cannot ungroupable a shape from a group when that
				'--- shape is a member of multiple groups. In this case loop through
				'--- the shapes until no shapes can be further ungrouped.
				nExpectedShapes = 0
				alUngroupedShapes = New ArrayList
				Dim xshape As POLARDRAW20Lib.Shape
				' Each pass visits every shape but skips IDs already ungrouped. If a pass starts
				' with 5 shapes and ends with 8, another pass runs and acts only on the 3 new
				' ones; it stops when a pass adds none.
				Do
					nExpectedShapes = xpd.ActivePage.Shapes.Count

					For j = 1 To xpd.ActivePage.Shapes.Count
						xshape = xpd.ActivePage.Shapes.Item(j)
						If alUngroupedShapes.Contains(xshape.ID) = False Then
							xshape.Ungroupable = False
							xshape.Ungroup(True)
							alUngroupedShapes.Add(xshape.ID)
						End If
					Next
					' Continue loop until no more shapes can be ungrouped
				Loop While nExpectedShapes <> xpd.ActivePage.Shapes.Count

				xfile.WriteStartElement("BACKGROUND_VECTOR_IMAGE")
				xfile.WriteAttributeString("TYPE", "SVG")
				Dim svgEx As New SVGExporter()
				svgEx.PolarDraw = xpd
				svgEx.FormPage = xpd.ActivePage
				strXmlBackground = svgEx.ExportSVGPage(seqnum)

				' The SVG text is encoded as UTF-8 and then Base64 so it can sit as element text.
				xfile.WriteString(Convert.ToBase64String(Encoding.UTF8.GetBytes(strXmlBackground)))
				xfile.WriteEndElement()
				xpd.FinishUndoStep()
			End If
			' Build Background Image that Enterprise Web can use
			For Each n In m_xForm.BGResolutions
				Dim nBackgroundImgRes As Integer = CInt(n)
				Dim bm As Bitmap = RenderImageToBitmap(xpd, nBackgroundImgRes, False)

				Dim memStream As New MemoryStream
				bm.Save(memStream, System.Drawing.Imaging.ImageFormat.Png)
				bm.Dispose()

				strXmlBackground = Convert.ToBase64String(memStream.ToArray())

				' The resolution is taken as dots per inch and written as pixels per cm, so 300
				' becomes 118.11.
				Dim fPixelsPerCm As Single = CSng(nBackgroundImgRes / 2.54)
				' Write element
				xfile.WriteStartElement("BACKGROUND_IMAGE")
				xfile.WriteAttributeString("RESOLUTION", Culture.SingleToString(fPixelsPerCm, "0.00"))
				xfile.WriteString(strXmlBackground)
				xfile.WriteEndElement()
			Next
		End If

		'Handle EPS
		If m_bEPS IsNot Nothing Then
			xfile.WriteStartElement("EPS_IMAGE")
			xfile.WriteString(Convert.ToBase64String(m_bEPS))
			xfile.WriteEndElement()
		End If

		xfile.WriteEndElement() 'PAGE
		Return True

	End Function

	''' <summary>
	''' Builds a bitmap the size of the section and copies that pixel rectangle of the source to its
	''' origin.
	''' </summary>
	Public Function CropImage(source As Bitmap, section As Rectangle) As Bitmap
		' Create the new bitmap and associated graphics object
		Dim bmp As New Bitmap(section.Width, section.Height)
		Dim g As Graphics = Graphics.FromImage(bmp)

		' Draw the specified section of the source bitmap to the new one
		g.DrawImage(source, 0, 0, section, GraphicsUnit.Pixel)

		' Return the bitmap
		Return bmp
	End Function

	''' <summary>
	''' Pixel size is page units / 1440 × resolution, so 12240 × 15840 at 200 becomes 1700 × 2200.
	''' Landscape pages swap height and width.
	''' </summary>
	Public Function RenderImageToFile(ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, nImgRes As Integer, strFilebase As String, bUseTiff As Boolean) As String
		Dim nWidth As Integer, nHeight As Integer, strFilename As String

		If xpd.ActivePage.Landscape Then
			nWidth = CInt(xpd.ActivePage.Height * nImgRes / 1440)
			nHeight = CInt(xpd.ActivePage.Width * nImgRes / 1440)
		Else
			nWidth = CInt(xpd.ActivePage.Width * nImgRes / 1440)
			nHeight = CInt(xpd.ActivePage.Height * nImgRes / 1440)
		End If

		Dim bmpImage As New Bitmap(nWidth, nHeight, PixelFormat.Format24bppRgb)
		Dim g As Graphics = Graphics.FromImage(bmpImage)
		' Pre-fills white so areas the drawing does not paint are white, not the bitmap's initial
		' black.
		g.FillRectangle(Brushes.White, 0, 0, bmpImage.Width, bmpImage.Height)

		Dim hdc As IntPtr = g.GetHdc()
		xpd.EnableRendering = True
		xpd.PrintToHDC(hdc.ToInt64, nImgRes)
		' Rendering is switched on only around the print, so the control is left with it disabled.
		xpd.EnableRendering = False
		' The HDC has to be released before the Graphics is disposed or the bitmap is saved; GDI+
		' blocks the Graphics while the HDC is held.
		g.ReleaseHdc(hdc)
		g.Dispose()
		' Stores the resolution in the saved image's metadata.
		bmpImage.SetResolution(nImgRes, nImgRes)
		If bUseTiff Then
			' The returned path is the base plus the extension; the caller reads it back from this
			' value.
			strFilename = strFilebase & ".tiff"
			bmpImage.Save(strFilename, ImageFormat.Tiff)
		Else
			strFilename = strFilebase & ".png"
			bmpImage.Save(strFilename, ImageFormat.Png)
		End If
		bmpImage.Dispose()
		Return strFilename
	End Function

	''' <summary>
	''' Sizes and renders the same way as RenderImageToFile but returns the bitmap, which the caller
	''' disposes, as WriteXML does after saving it as PNG.
	''' </summary>
	Public Function RenderImageToBitmap(ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, nImgRes As Integer, bUseTiff As Boolean) As Bitmap
		Dim nWidth As Integer, nHeight As Integer

		If xpd.ActivePage.Landscape Then
			nWidth = CInt(xpd.ActivePage.Height * nImgRes / 1440)
			nHeight = CInt(xpd.ActivePage.Width * nImgRes / 1440)
		Else
			nWidth = CInt(xpd.ActivePage.Width * nImgRes / 1440)
			nHeight = CInt(xpd.ActivePage.Height * nImgRes / 1440)
		End If

		Dim bmpImage As New Bitmap(nWidth, nHeight, PixelFormat.Format24bppRgb)
		Dim g As Graphics = Graphics.FromImage(bmpImage)
		g.FillRectangle(Brushes.White, 0, 0, bmpImage.Width, bmpImage.Height)

		Dim hdc As IntPtr = g.GetHdc()
		xpd.EnableRendering = True
		xpd.PrintToHDC(hdc.ToInt64, nImgRes)
		xpd.EnableRendering = False
		g.ReleaseHdc(hdc)
		g.Dispose()
		bmpImage.SetResolution(nImgRes, nImgRes)
		Return bmpImage
	End Function
#End Region

#Region "Private_Members"
	Private m_strName As String
	''' <summary>
	''' List order sets both PDF build order and exported tab order.
	''' </summary>
	Private m_controls As New ArrayList

	Private m_vectorRep() As Byte 'PolarDraw XML Stream (misnamed currently, we apparently used to save it as an actual vector image)
	Private m_zmap As New ArrayList
	Private m_nLMargin As Single = 576
	Private m_nRMargin As Single = 576
	Private m_nTMargin As Single = 576
	Private m_nBMargin As Single = 576
	Private m_strPaperSizeName As String = ""
	Private m_nPaperSizeWidth As Long
	Private m_nPaperSizeHeight As Long

	''' <summary>
	''' Stays Nothing until SetForm is called.
	''' </summary>
	Protected m_xForm As MFForm = Nothing
	Private m_bEPS As Byte() = Nothing
	Private m_LockDelete As Boolean = False
	Private m_LockEdit As Boolean = False
	Private m_LockPageOrder As Boolean = False
#End Region

End Class
