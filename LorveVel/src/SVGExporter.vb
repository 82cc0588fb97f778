' Builds a standalone SVG string for one page of a POLARDRAW drawing, plus a helper that prints
' the active page into a bitmap. ExportSVGPage creates a fresh XmlDocument with an svg root and a
' defs node, then walks the page's printable shapes in order and sends each to a per-type builder:
' rectangles and buttons, lines, freeforms, ovals or text. The builders append elements to the
' shared _XMLDoc. Shadows are emitted before the shape so the shape paints over them. Coordinates
' pass through TwipsToCM, so shapes and the viewBox share one scale. Gradients go into defs and
' are referenced by id.
Imports POLARDRAW20Lib
Imports AxPOLARDRAW20Lib
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Xml
Imports System.Drawing
Imports System.IO
Imports TalroVel.MiForms.Designer.MarkupConverter

Public Class SVGExporter

    ''' <summary>
    ''' Page to export; ExportSVGPage reads it without a null check, so it must be set first.
    ''' </summary>
    Private _FormPage As Page
    ''' <summary>
    ''' Control used only by SVGImage, which copies a shape through the clipboard;
    ''' RenderImageToBitmap takes its own control argument instead.
    ''' </summary>
    Private _PolarDraw As AxPOLARDraw
    ''' <summary>
    ''' Document shared by every builder, which all read DocumentElement.NamespaceURI; it is
    ''' replaced on each ExportSVGPage call, so the builders only work during that call.
    ''' </summary>
    Private _XMLDoc As XmlDocument

    Public Property FormPage() As Page
        Get
            Return _FormPage
        End Get
        Set(ByVal value As Page)
            _FormPage = value
        End Set
    End Property

    Public Property PolarDraw() As AxPOLARDraw
        Get
            Return _PolarDraw
        End Get
        Set(ByVal value As AxPOLARDraw)
            _PolarDraw = value
        End Set
    End Property

    ''' <summary>
    ''' Formats a number at 100 times its size with a fixed count of decimals, for attribute values
    ''' that must parse the same in any culture.
    ''' </summary>
    Private Shared Function FormatCM(ByVal value As Double, Optional ByVal decimalPlaces As Integer = 4) As String

        ' Builds a custom format pattern of zeros, for example "0.0000" for the default four
        ' places.
        Dim decimalString As String = New String("0"c, decimalPlaces)
        decimalString = "0." & decimalString

        ' Output is in hundredths of the converted unit. With four places, 2.54 gives "254.0000".
        ' The format always uses a full stop as the decimal separator.
        value = value * 100

        Return value.ToString(decimalString, System.Globalization.CultureInfo.InvariantCulture)

    End Function

    ''' <summary>
    ''' Converts a twips figure through FormView and formats it with FormatCM, giving the unit used
    ''' by every coordinate and by the viewBox.
    ''' </summary>
    Private Shared Function TwipsToCM(ByVal twips As Double, Optional ByVal decimalPlaces As Integer = 4) As String

        ' A zero input is replaced by 1, so a shape at the origin or a zero-width line gets the
        ' figure for one twip, not 0.
        If twips = 0 Then twips = 1

        Dim cmDouble As Double = FormView.ConvertFromTwipsToCM(twips)
        Dim cmString As String = FormatCM(cmDouble, decimalPlaces)
        Return cmString

    End Function

    ''' <summary>
    ''' FromOle reads the value as an OLE colour with red in the low byte, so 255 gives
    ''' "rgb(255,0,0)"; a value above Int32.MaxValue makes CInt throw OverflowException.
    ''' </summary>
    Private Shared Function SVGColor(ByVal polarColor As UInteger) As String

        Dim drawColor As Drawing.Color = Drawing.ColorTranslator.FromOle(CInt(polarColor))
        Dim svgColorValue As String = "rgb(" & drawColor.R & "," & drawColor.G & "," & drawColor.B & ")"
        Return svgColorValue

    End Function

    ''' <summary>
    ''' Same conversion with an alpha channel; the alpha is written in the invariant culture so 0.5
    ''' never becomes "0,5".
    ''' </summary>
    Private Shared Function SVGColor(ByVal polarColor As UInteger, ByVal alpha As Double) As String

        Dim drawColor = Drawing.ColorTranslator.FromOle(CInt(polarColor))
        Dim svgColorValue = "rgba(" & drawColor.R & "," & drawColor.G & "," & drawColor.B & "," & alpha.ToString(System.Globalization.CultureInfo.InvariantCulture) & ")"
        Return svgColorValue

    End Function

    ''' <summary>
    ''' Writes one SVG line from two twips endpoints; note the argument order is x1, x2, y1, y2
    ''' rather than point by point.
    ''' </summary>
    Private Sub SVGLine(ByVal x1 As Double, ByVal x2 As Double, ByVal y1 As Double, ByVal y2 As Double, ByVal strokeWidth As Double, ByVal strokeColor As UInteger, ByVal rotation As Integer, ByVal parentNode As XmlNode)

        ' Elements are created in the root's namespace so they serialise without a redundant xmlns
        ' attribute.
        Dim eLine As XmlNode = _XMLDoc.CreateElement("line", _XMLDoc.DocumentElement.NamespaceURI)
        parentNode.AppendChild(eLine)

        AddAttribute(eLine, "x1", TwipsToCM(x1))
        AddAttribute(eLine, "y1", TwipsToCM(y1))
        AddAttribute(eLine, "x2", TwipsToCM(x2))
        AddAttribute(eLine, "y2", TwipsToCM(y2))
        AddAttribute(eLine, "stroke-width", TwipsToCM(strokeWidth))
        AddAttribute(eLine, "stroke", SVGColor(strokeColor))

        If rotation <> 0 Then
            ' SVG rotates clockwise with y pointing down, so 360 minus the angle turns the other
            ' way; for rotation 90 this writes rotate(270 …) pivoting on the horizontal midpoint
            ' at the y1 height.
            AddAttribute(eLine, "transform", "rotate(" & (360 - rotation).ToString & " " & TwipsToCM((x1 + x2) / 2) & " " & TwipsToCM(y1) & ")")
        End If

    End Sub

    ''' <summary>
    ''' Emits a line shape, with its shadow first when present, using the shape's bounding box
    ''' corners as endpoints.
    ''' </summary>
    Private Sub SVGLine(ByVal polarShape As POLARDRAW20Lib.Shape, ByVal svgNode As XmlNode)

        Dim nodeToUse As XmlNode = svgNode

        ' The shadow and the line share one group, with the shadow appended first so the line
        ' paints on top; the shadow copy is shifted by the full offset and uses the shadow colour.
        If polarShape.HasShadow Then

            Dim gShadow As XmlNode = _XMLDoc.CreateElement("g", _XMLDoc.DocumentElement.NamespaceURI)
            svgNode.AppendChild(gShadow)
            nodeToUse = gShadow

            SVGLine(polarShape.Left + polarShape.Shadow.OffsetX, polarShape.Right + polarShape.Shadow.OffsetX, polarShape.Top + polarShape.Shadow.OffsetY, polarShape.Bottom + polarShape.Shadow.OffsetY, polarShape.Line.Width, polarShape.Shadow.Color, polarShape.Rotation, nodeToUse)

        End If

        SVGLine(polarShape.Left, polarShape.Right, polarShape.Top, polarShape.Bottom, polarShape.Line.Width, polarShape.Line.Color, polarShape.Rotation, nodeToUse)

    End Sub

    ''' <summary>
    ''' Prints the active page into a 24-bit bitmap at nImgRes dots per unit of 1440 page units; for
    ''' example a page dimension of 16838 at 96 gives CInt(1122.53) = 1123 pixels. bUseTiff is not
    ''' read.
    ''' </summary>
    Public Function RenderImageToBitmap(ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, ByVal nImgRes As Integer, ByVal bUseTiff As Boolean) As Bitmap

        'create empty image, clear
        Dim oH As IntPtr

        Dim height As Integer
        Dim width As Integer

        ' The Bitmap constructor takes width first, so the value named height becomes the bitmap
        ' width: in landscape the bitmap is Height-derived wide, otherwise Width-derived wide.
        If xpd.ActivePage.Landscape Then
            height = CInt(xpd.ActivePage.Height * nImgRes / 1440)
            width = CInt(xpd.ActivePage.Width * nImgRes / 1440)
        Else
            height = CInt(xpd.ActivePage.Width * nImgRes / 1440)
            width = CInt(xpd.ActivePage.Height * nImgRes / 1440)
        End If

        ' The fill to white gives a blank background because the control only draws its shapes
        ' onto the device context.
        Dim newBitmap = New Bitmap(height, width, PixelFormat.Format24bppRgb)
        Dim g = Graphics.FromImage(newBitmap)
        g.FillRectangle(Brushes.White, 0, 0, newBitmap.Width, newBitmap.Height)
        ' While the HDC is held, the Graphics object must not be used; it is released before the
        ' bitmap is returned.
        oH = g.GetHdc

        'print page to buffer
        xpd.EnableRendering = True
        ' Rendering is switched on only around the print call and switched off again afterwards.
        xpd.PrintToHDC(oH.ToInt64, nImgRes)
        xpd.EnableRendering = False

        'release the device context so that the buffer is usable
        g.ReleaseHdc(oH)

        'create the image
        g.Dispose()
        ' Stamping the resolution lets readers of the bitmap recover its physical size from pixel
        ' counts.
        newBitmap.SetResolution(nImgRes, nImgRes)

        Return newBitmap
    End Function

    ''' <summary>
    ''' Writes x, y, width and height, normalising a negative size by moving the origin: x 1000 with
    ''' width -400 becomes x 600, width 400.
    ''' </summary>
    Private Sub SetBoxAttributes(ByVal xmlNode As XmlNode, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)

        Dim actualX As Double
        Dim actualWidth As Double
        If width < 0 Then
            actualX = x + width
            actualWidth = -1 * width
        Else
            actualX = x
            actualWidth = width
        End If
        Dim actualY As Double
        Dim actualHeight As Double
        If height < 0 Then
            actualY = y + height
            actualHeight = -1 * height
        Else
            actualY = y
            actualHeight = height
        End If

        AddAttribute(xmlNode, "x", TwipsToCM(actualX))
        AddAttribute(xmlNode, "y", TwipsToCM(actualY))
        AddAttribute(xmlNode, "width", TwipsToCM(actualWidth))
        AddAttribute(xmlNode, "height", TwipsToCM(actualHeight))
    End Sub

    ''' <summary>
    ''' Emits an image element holding a PNG of the shape, captured by copying it to the clipboard
    ''' from the control.
    ''' </summary>
    Private Sub SVGImage(ByVal polarShape As POLARDRAW20Lib.Shape, ByVal svgNode As XmlNode, ByVal yOffset As Double)

        Dim imgShape As XmlNode = _XMLDoc.CreateElement("image", _XMLDoc.DocumentElement.NamespaceURI)
        svgNode.AppendChild(imgShape)
        ' The box attributes set here are required: the width, height and y values are looked up
        ' by name and overwritten below.
        SetBoxAttributes(imgShape, polarShape.Left, polarShape.Top, polarShape.Width, polarShape.Height)

        'Take polaroid, convert in to bitmap, and save to stream
        _PolarDraw.ActivePage.Selection.Clear()
        polarShape.AddToSelection()
        _PolarDraw.Copy(False)

        ' If no bitmap is found, the image element stays with its box attributes but no href.
        If Clipboard.GetDataObject IsNot Nothing Then
            Dim data As IDataObject = Clipboard.GetDataObject()

            If data.GetDataPresent(DataFormats.Bitmap) Then
                Dim bm As Bitmap = CType(data.GetData(DataFormats.Bitmap, True), Bitmap)

                ' The same read is tried once more before giving up and returning.
                If bm Is Nothing Then
                    bm = CType(data.GetData(DataFormats.Bitmap, True), Bitmap)
                End If
                If bm Is Nothing Then Return

                Dim bmHeight As Double
                Dim bmWidth As Double
                Dim bmData As String

                Dim ms As New MemoryStream()
                ' White is made transparent only when the shape carries rich text; SVGRectangle
                ' calls this method only when the text is empty.
                If Not polarShape.Text.RTFText = "" Then

                    bm.MakeTransparent(Color.White)

                End If

                bm.Save(ms, Imaging.ImageFormat.Png)

                ' The whole memory buffer is base64 encoded into a data URI below, so the PNG
                ' travels inside the SVG.
                bmData = Convert.ToBase64String(ms.GetBuffer)
                'Need height and width ratio to build SVG image tag
                bmWidth = bm.Width / (bm.HorizontalResolution / 2.54) * 100
                bmHeight = bm.Height / (bm.VerticalResolution / 2.54) * 100

                ' These lookups return the attributes SetBoxAttributes created, so the picture's
                ' own size replaces the shape's box size.
                Dim aAttr As XmlAttribute = imgShape.Attributes("width")
                aAttr.Value = bmWidth.ToString(System.Globalization.CultureInfo.InvariantCulture)
                aAttr = imgShape.Attributes("height")
                aAttr.Value = bmHeight.ToString(System.Globalization.CultureInfo.InvariantCulture)

                'HACK ALERT!!!!!!
                'Y Value gets fucked with during export make the change here
                If yOffset <> 0 Then
                    aAttr = imgShape.Attributes("y")
                    aAttr.Value = (Convert.ToDouble(aAttr.Value, System.Globalization.CultureInfo.InvariantCulture) + yOffset).ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If

                bm.Dispose()
                ms.Dispose()

                'Now add the embedded image to the svg image tag
                AddAttribute(imgShape, "xlink", "data:image/png;base64," & bmData, "href")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds a two-stop linearGradient to defs with id "grad" plus the shape ID, which the callers
    ''' reference as url(#grad…); it runs from BackColor at 0% to Color at 100%.
    ''' </summary>
    Private Sub CreateGradient(ByVal ID As String, ByVal polarGradient As Fill, ByVal defsNode As XmlNode)

        Dim gradientNode As XmlNode = _XMLDoc.CreateElement("linearGradient", _XMLDoc.DocumentElement.NamespaceURI)
        defsNode.AppendChild(gradientNode)

        Dim x1, x2, y1, y2 As Double

        ' Each 90-degree quadrant picks which end sits at a corner. An angle below 0 matches no
        ' branch and leaves all four coordinates at 0.
        If polarGradient.GradientAngle >= 0 And polarGradient.GradientAngle <= 90 Then
            x1 = 0
            y1 = 0

            ' The free end is scaled so its larger coordinate reaches 100%. At 45 degrees x2 = y2
            ' = 50 and scale = 2, giving 100%, 100%. At 0 degrees 100/0 is Infinity, so Min picks
            ' 1 and the vector is (0, 100).
            x2 = 100 * (polarGradient.GradientAngle / 90)
            y2 = 100 - (100 * (polarGradient.GradientAngle / 90))

            ' Double division by zero yields Infinity rather than throwing, so the boundary angles
            ' 0, 90, 180 and 270 fall through Math.Min safely.
            Dim scale As Double = Math.Min(100 / x2, 100 / y2)
            x2 *= scale
            y2 *= scale

        ElseIf polarGradient.GradientAngle > 90 And polarGradient.GradientAngle <= 180 Then
            x1 = 0
            y2 = 0

            x2 = 100 - (100 * ((polarGradient.GradientAngle - 90) / 90))
            y1 = 100 * ((polarGradient.GradientAngle - 90) / 90)

            Dim scale As Double = Math.Min(100 / x2, 100 / y1)
            x2 *= scale
            y1 *= scale

        ElseIf polarGradient.GradientAngle > 180 And polarGradient.GradientAngle <= 270 Then
            x2 = 0
            y2 = 0

            x1 = 100 * ((polarGradient.GradientAngle - 180) / 90)
            y1 = 100 - (100 * ((polarGradient.GradientAngle - 180) / 90))

            Dim scale As Double = Math.Min(100 / x1, 100 / y1)
            x1 *= scale
            y1 *= scale

        ElseIf polarGradient.GradientAngle > 270 Then
            x2 = 0
            y1 = 0

            x1 = 100 - (100 * ((polarGradient.GradientAngle - 270) / 90))
            y2 = 100 * ((polarGradient.GradientAngle - 270) / 90)

            Dim scale As Double = Math.Min(100 / x1, 100 / y2)
            x1 *= scale
            y2 *= scale


        End If

        ' Percentages use two decimals and the invariant culture, so 135 degrees writes x1 0.00%,
        ' y1 100.00%, x2 100.00%, y2 0.00%.
        AddAttribute(gradientNode, "id", "grad" & ID)
        AddAttribute(gradientNode, "x1", x1.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) & "%")
        AddAttribute(gradientNode, "x2", x2.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) & "%")
        AddAttribute(gradientNode, "y1", y1.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) & "%")
        AddAttribute(gradientNode, "y2", y2.ToString("0.00", System.Globalization.CultureInfo.InvariantCulture) & "%")

        Dim stopNode As XmlNode = _XMLDoc.CreateElement("stop", _XMLDoc.DocumentElement.NamespaceURI)
        gradientNode.AppendChild(stopNode)
        AddAttribute(stopNode, "offset", "0%")
        AddAttribute(stopNode, "style", "stop-color:" & SVGColor(polarGradient.BackColor))

        stopNode = _XMLDoc.CreateElement("stop", _XMLDoc.DocumentElement.NamespaceURI)
        gradientNode.AppendChild(stopNode)
        AddAttribute(stopNode, "offset", "100%")
        AddAttribute(stopNode, "style", "stop-color:" & SVGColor(polarGradient.Color))

    End Sub

    ''' <summary>
    ''' Draws an unstroked filled rectangle, used for shadow copies. rx and ry are written as given,
    ''' not converted, so callers pass values already in exported units.
    ''' </summary>
    Private Sub SVGRectangle(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double, ByVal fillColor As UInteger, ByVal alpha As Double, ByVal rx As Double, ByVal ry As Double, ByVal rotation As Integer, ByVal parentNode As XmlNode)

        Dim eRect As XmlNode = _XMLDoc.CreateElement("rect", _XMLDoc.DocumentElement.NamespaceURI)
        parentNode.AppendChild(eRect)

        SetBoxAttributes(eRect, x, y, width, height)
        AddAttribute(eRect, "stroke", "none")

        Dim aFill As XmlAttribute
        aFill = AddAttribute(eRect, "fill", SVGColor(fillColor, alpha))

        If rx > 0 Then
            AddAttribute(eRect, "rx", rx.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If

        If ry > 0 Then
            AddAttribute(eRect, "ry", ry.ToString(System.Globalization.CultureInfo.InvariantCulture))
        End If

        ' The pivot is the box centre in twips before conversion, so the shadow turns about its
        ' own centre.
        If rotation <> 0 Then
            AddAttribute(eRect, "transform", "rotate(" & (360 - rotation).ToString & " " & TwipsToCM(x + width / 2) & " " & TwipsToCM(y + height / 2) & ")")
        End If


    End Sub

    ''' <summary>
    ''' Rewrites font-size numbers inside STYLE attributes of a node and all its descendants,
    ''' children first.
    ''' </summary>
    Private Sub FixFonts(ByVal xmlNode As XmlNode)

        For Each child As XmlNode In xmlNode
            FixFonts(child)
        Next

        If xmlNode.Attributes IsNot Nothing Then
            For Each attr As XmlAttribute In xmlNode.Attributes

                ' Only an attribute named exactly "STYLE" is handled; lower-case "style" is left
                ' alone.
                If attr.Name = "STYLE" Then
                    Dim fontSizeStart As Integer = attr.Value.IndexOf("font-size:")

                    If fontSizeStart > -1 Then
                        Dim currentSize As String = attr.Value.Substring(fontSizeStart + 10, attr.Value.IndexOf(";", fontSizeStart) - fontSizeStart - 10)

                        ' The number is divided by 1.33333 and multiplied by 3.5, matching the 3.5
                        ' factor SVGText uses for plain fonts: 12 becomes about 31.50008.
                        Dim fontPixels As Double = Convert.ToDouble(currentSize, System.Globalization.CultureInfo.InvariantCulture)
                        fontPixels /= 1.33333
                        fontPixels *= 3.5

                        ' String Replace swaps every occurrence of the old number text in the
                        ' style value, not just the font-size one.
                        attr.Value = attr.Value.Replace(currentSize, fontPixels.ToString(System.Globalization.CultureInfo.InvariantCulture))

                    End If

                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Places converted rich text into a foreignObject sized to the shape, one div per CR-separated
    ''' paragraph.
    ''' </summary>
    Private Sub SVGRichText(ByVal polarShape As POLARDRAW20Lib.Shape, ByVal svgNode As XmlNode, ByVal html As String)

        ' The group keeps the foreignObject and its paragraphs together under the parent node.
        Dim svgGNode As XmlNode = _XMLDoc.CreateElement("g", _XMLDoc.DocumentElement.NamespaceURI)
        svgNode.AppendChild(svgGNode)

        Dim foreignNode As XmlNode = _XMLDoc.CreateElement("foreignObject", _XMLDoc.DocumentElement.NamespaceURI)
        svgGNode.AppendChild(foreignNode)

        SetBoxAttributes(foreignNode, polarShape.Left, polarShape.Top, polarShape.Width, polarShape.Height)

        ' Parse line breaks...
        Dim htmlSplit() As String = html.Split(New Char() {ControlChars.Cr})

        ' Each piece is parsed as its own document so its root element can be inspected and
        ' copied.
        For i As Integer = 0 To htmlSplit.Length - 1

            Dim paraDoc As New XmlDocument
            ' XML defines only five predefined entities, so &nbsp; must be replaced before
            ' LoadXml. Each piece must be a single well-formed element, and an empty piece, such
            ' as one after a final CR, makes LoadXml throw.
            paraDoc.LoadXml(htmlSplit(i).Replace("&nbsp;", " "))

            ' Pieces whose root is not DIV are dropped.
            If paraDoc.FirstChild.Name = "DIV" Then

                ' A node from paraDoc cannot be appended to _XMLDoc directly, so a new div is
                ' built in _XMLDoc and given the inner markup and attributes by value. Created
                ' without a namespace, it serialises with xmlns="" inside the svg.
                Dim divElement As XmlNode = _XMLDoc.CreateElement("div")
                divElement.InnerXml = paraDoc.FirstChild.InnerXml

                For Each attr As XmlAttribute In paraDoc.FirstChild.Attributes
                    Dim newAttr As XmlAttribute = _XMLDoc.CreateAttribute(attr.Name)
                    newAttr.Value = attr.Value
                    divElement.Attributes.Append(newAttr)
                Next

                foreignNode.AppendChild(divElement)

                ' Fonts are fixed after the div is attached, on the copied attributes, so the copy
                ' holds the rewritten sizes.
                FixFonts(divElement)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Emits a rectangle or button shape. A shadow group comes first, then either rich text, a
    ''' captured picture, or a styled rect inside the same group.
    ''' </summary>
    Private Sub SVGRectangle(ByVal polarShape As POLARDRAW20Lib.Shape, ByVal svgNode As XmlNode, ByVal defsNode As XmlNode)

        Dim nodeToUse As XmlNode = svgNode

        If polarShape.HasShadow Then

            Dim gShadow As XmlNode = _XMLDoc.CreateElement("g", _XMLDoc.DocumentElement.NamespaceURI)
            svgNode.AppendChild(gShadow)
            nodeToUse = gShadow

            ' A button's corner radius is a quarter of its height. It is converted and parsed back
            ' to a number because the primitive SVGRectangle writes rx and ry without converting
            ' them.
            Dim radius As Double = 0
            If polarShape.Type = polShapeTypes.polButton Then
                radius = Double.Parse(TwipsToCM(polarShape.Height * 0.25), System.Globalization.CultureInfo.InvariantCulture)
            End If

            ' Drop shadow draws one opaque copy at the offset. Embossed adds an opaque copy at
            ' half the offset and a half-alpha copy at the full offset. Relief pairs an opaque
            ' copy at half the offset with a half-alpha copy at half the offset in the opposite
            ' direction.
            Select Case polarShape.Shadow.Type
                Case polShadowType.polShadowDropBottomRight
                    SVGRectangle(polarShape.Left + polarShape.Shadow.OffsetX, polarShape.Top + polarShape.Shadow.OffsetY, polarShape.Width, polarShape.Height, polarShape.Shadow.Color, 1, radius, radius, polarShape.Rotation, nodeToUse)
                Case polShadowType.polShadowEmbossed
                    SVGRectangle(polarShape.Left + (polarShape.Shadow.OffsetX / 2), polarShape.Top + (polarShape.Shadow.OffsetY / 2), polarShape.Width, polarShape.Height, polarShape.Shadow.Color, 1, radius, radius, polarShape.Rotation, nodeToUse)
                    SVGRectangle(polarShape.Left + polarShape.Shadow.OffsetX, polarShape.Top + polarShape.Shadow.OffsetY, polarShape.Width, polarShape.Height, polarShape.Shadow.Color, 0.5, radius, radius, polarShape.Rotation, nodeToUse)
                Case polShadowType.polShadowNone
                Case polShadowType.polShadowRelief
                    SVGRectangle(polarShape.Left + (polarShape.Shadow.OffsetX / 2), polarShape.Top + (polarShape.Shadow.OffsetY / 2), polarShape.Width, polarShape.Height, polarShape.Shadow.Color, 1, radius, radius, polarShape.Rotation, nodeToUse)
                    SVGRectangle(polarShape.Left - (polarShape.Shadow.OffsetX / 2), polarShape.Top - (polarShape.Shadow.OffsetY / 2), polarShape.Width, polarShape.Height, polarShape.Shadow.Color, 0.5, radius, radius, polarShape.Rotation, nodeToUse)
            End Select

        End If

        ' Text wins over a picture fill: a shape with RTF text is exported as rich text even when
        ' its fill is a picture.
        If polarShape.Fill.Type = polFillType.polFillPicture Or Not polarShape.Text.RTFText = "" Then

            If Not polarShape.Text.RTFText = "" Then

                Dim mc As New MarkupConverter

                Dim htmlString As String = mc.ConvertRtfToHtml(polarShape.Text.RTFText)

                ' Solid border styles are removed from the converted markup before it is placed in
                ' the SVG.
                htmlString = htmlString.Replace("border-style:solid;", "")

                SVGRichText(polarShape, nodeToUse, htmlString)

            Else
                SVGImage(polarShape, nodeToUse, 0)
            End If

        Else

            ' Plain case: one rect carrying stroke, fill, corner radius and rotation.
            Dim rect As XmlNode = _XMLDoc.CreateElement("rect", _XMLDoc.DocumentElement.NamespaceURI)
            nodeToUse.AppendChild(rect)
            SetBoxAttributes(rect, polarShape.Left, polarShape.Top, polarShape.Width, polarShape.Height)
            If polarShape.HasLine Then
                AddAttribute(rect, "stroke", SVGColor(polarShape.Line.Color))
                AddAttribute(rect, "stroke-width", TwipsToCM(polarShape.Line.Width))
            Else
                AddAttribute(rect, "stroke", "none")
            End If

            If polarShape.IsFilled Then
                ' Only a vertical-gradient fill gets a defs entry; any other fill type exports its
                ' single Fill.Color.
                If polarShape.Fill.Type = polFillType.polGradientVert Then

                    CreateGradient(polarShape.ID.ToString, polarShape.Fill, defsNode)
                    AddAttribute(rect, "fill", "url(#grad" & polarShape.ID.ToString & ")")

                Else
                    AddAttribute(rect, "fill", SVGColor(polarShape.Fill.Color))
                End If
            Else
                AddAttribute(rect, "fill", "none")
            End If

            ' Here the radius is written as the formatted string directly, the same figure the
            ' shadow path parses to a number.
            If polarShape.Type = polShapeTypes.polButton Then
                AddAttribute(rect, "rx", TwipsToCM(polarShape.Height * 0.25))
                AddAttribute(rect, "ry", TwipsToCM(polarShape.Height * 0.25))
            End If

            ' Rotation pivots on the box centre, matching the shadow rectangles.
            If polarShape.Rotation <> 0 Then
                AddAttribute(rect, "transform", "rotate(" & (360 - polarShape.Rotation).ToString & " " & TwipsToCM(polarShape.Left + polarShape.Width / 2) & " " & TwipsToCM(polarShape.Top + polarShape.Height / 2) & ")")
            End If

        End If

    End Sub

    ''' <summary>
    ''' Appends a new attribute to a node and returns it. A non-empty attrNameSpace makes attrName
    ''' the prefix and attrNameSpace the local name, in the xlink namespace.
    ''' </summary>
    Private Function AddAttribute(ByVal xmlNode As XmlNode, ByVal attrName As String, ByVal attrValue As String, Optional ByVal attrNameSpace As String = "") As XmlAttribute

        Dim attr As XmlAttribute
        If attrNameSpace <> "" Then
            ' SVGImage calls this with "xlink" and "href", producing xlink:href, which serialises
            ' against the xlink declaration on the root.
            attr = _XMLDoc.CreateAttribute(attrName, attrNameSpace, "http://www.w3.org/1999/xlink")
        Else
            attr = _XMLDoc.CreateAttribute(attrName)
        End If

        attr.Value = attrValue
        xmlNode.Attributes.Append(attr)

        Return attr

    End Function

    ''' <summary>
    ''' Draws a freeform as straight segments between consecutive vertices, inside a group of its
    ''' own; there is no shadow, no rotation and no closing segment back to the first vertex.
    ''' </summary>
    Private Sub SVGFreeform(ByVal polarShape As Shape, ByVal svgNode As XmlNode)

        Dim nodeToUse As XmlNode = svgNode
        Dim gShape As XmlNode = _XMLDoc.CreateElement("g", _XMLDoc.DocumentElement.NamespaceURI)
        svgNode.AppendChild(gShape)
        nodeToUse = gShape

        ' Vertex coordinates are fractions of 65535 across the shape's box, so x = 65535 lands on
        ' Left + Width; the collection is indexed from 1.
        Dim prevX As Double = polarShape.Left + (polarShape.Vertices.Item(1).x / 65535) * polarShape.Width
        Dim prevY As Double = polarShape.Top + (polarShape.Vertices.Item(1).y / 65535) * polarShape.Height

        ' With a single vertex the loop does not run and the group stays empty.
        For j As Integer = 2 To polarShape.Vertices.Count
            Dim vertex As POLARDRAW20Lib.Vertex = polarShape.Vertices.Item(j)

            Dim nextVertexX As Double = polarShape.Left + (vertex.x / 65535) * polarShape.Width
            Dim nextVertexY As Double = polarShape.Top + (vertex.y / 65535) * polarShape.Height

            ' Each segment has rotation 0, so the shape's own Rotation is not applied to
            ' freeforms.
            SVGLine(prevX, nextVertexX, prevY, nextVertexY, polarShape.Line.Width, polarShape.Line.Color, 0, nodeToUse)
            prevX = nextVertexX
            prevY = nextVertexY
        Next

    End Sub

    ''' <summary>
    ''' Draws an unstroked filled ellipse filling the given box, used for shadow copies.
    ''' </summary>
    Private Sub SVGEllipse(ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double, ByVal fillColor As UInteger, ByVal alpha As Double, ByVal parentNode As XmlNode)

        Dim eEllipse As XmlNode = _XMLDoc.CreateElement("ellipse", _XMLDoc.DocumentElement.NamespaceURI)
        parentNode.AppendChild(eEllipse)

        ' Centre and radii come from the box: x 1000, width 2000 gives a centre at 2000 and a
        ' radius of 1000, both then converted.
        AddAttribute(eEllipse, "cx", TwipsToCM(x + width / 2))
        AddAttribute(eEllipse, "cy", TwipsToCM(y + height / 2))
        AddAttribute(eEllipse, "rx", TwipsToCM(width / 2))
        AddAttribute(eEllipse, "ry", TwipsToCM(height / 2))
        AddAttribute(eEllipse, "stroke", "none")
        AddAttribute(eEllipse, "fill", SVGColor(fillColor, alpha))

    End Sub

    ''' <summary>
    ''' Emits an oval shape: shadow copies first in a shared group, then the ellipse with its stroke
    ''' and fill. The shape's Rotation is not applied.
    ''' </summary>
    Private Sub SVGEllipse(ByVal polarShape As POLARDRAW20Lib.Shape, ByVal svgNode As XmlNode, ByVal defsNode As XmlNode)

        Dim nodeToUse As XmlNode = svgNode

        ' The shadow styles match SVGRectangle's, drawn with unstroked ellipses.
        If polarShape.HasShadow Then

            Dim gShadow As XmlNode = _XMLDoc.CreateElement("g", _XMLDoc.DocumentElement.NamespaceURI)
            svgNode.AppendChild(gShadow)
            nodeToUse = gShadow
            Select Case polarShape.Shadow.Type
                Case polShadowType.polShadowDropBottomRight
                    SVGEllipse(polarShape.Left + polarShape.Shadow.OffsetX, polarShape.Top + polarShape.Shadow.OffsetY, polarShape.Width, polarShape.Height, polarShape.Shadow.Color, 1, nodeToUse)
                Case polShadowType.polShadowEmbossed
                    SVGEllipse(polarShape.Left + (polarShape.Shadow.OffsetX / 2), polarShape.Top + (polarShape.Shadow.OffsetY / 2), polarShape.Width, polarShape.Height, polarShape.Shadow.Color, 1, nodeToUse)
                    SVGEllipse(polarShape.Left + polarShape.Shadow.OffsetX, polarShape.Top + polarShape.Shadow.OffsetY, polarShape.Width, polarShape.Height, polarShape.Shadow.Color, 0.5, nodeToUse)
                Case polShadowType.polShadowNone
                Case polShadowType.polShadowRelief
                    SVGEllipse(polarShape.Left + (polarShape.Shadow.OffsetX / 2), polarShape.Top + (polarShape.Shadow.OffsetY / 2), polarShape.Width, polarShape.Height, polarShape.Shadow.Color, 1, nodeToUse)
                    SVGEllipse(polarShape.Left - (polarShape.Shadow.OffsetX / 2), polarShape.Top - (polarShape.Shadow.OffsetY / 2), polarShape.Width, polarShape.Height, polarShape.Shadow.Color, 0.5, nodeToUse)
            End Select

        End If

        ' The main ellipse joins the shadow group when there is one, so it paints over its
        ' shadows.
        Dim eEllipse As XmlNode = _XMLDoc.CreateElement("ellipse", _XMLDoc.DocumentElement.NamespaceURI)
        nodeToUse.AppendChild(eEllipse)

        AddAttribute(eEllipse, "cx", TwipsToCM(polarShape.Left + polarShape.Width / 2))
        AddAttribute(eEllipse, "cy", TwipsToCM(polarShape.Top + polarShape.Height / 2))
        AddAttribute(eEllipse, "rx", TwipsToCM(polarShape.Width / 2))
        AddAttribute(eEllipse, "ry", TwipsToCM(polarShape.Height / 2))

        If polarShape.HasLine Then
            AddAttribute(eEllipse, "stroke", SVGColor(polarShape.Line.Color))
            AddAttribute(eEllipse, "stroke-width", TwipsToCM(polarShape.Line.Width))
        Else
            AddAttribute(eEllipse, "stroke", "none")
        End If
        ' Fill handling matches the rectangle path, with gradients registered in defs by shape ID.
        If polarShape.IsFilled Then
            If polarShape.Fill.Type = polFillType.polGradientVert Then

                CreateGradient(polarShape.ID.ToString, polarShape.Fill, defsNode)
                AddAttribute(eEllipse, "fill", "url(#grad" & polarShape.ID.ToString & ")")

            Else
                AddAttribute(eEllipse, "fill", SVGColor(polarShape.Fill.Color))
            End If
        Else
            AddAttribute(eEllipse, "fill", "none")
        End If


    End Sub

    ''' <summary>
    ''' Writes a single-line text element from a twips box, with the baseline placed a quarter of
    ''' the height below the middle. The right edge is not used.
    ''' </summary>
    Private Sub SVGText(ByVal left As Double, ByVal right As Double, ByVal top As Double, ByVal bottom As Double, ByVal font As POLARDRAW20Lib.Font, ByVal fillColor As UInteger, ByVal alpha As Double, ByVal text As String, ByVal rotation As Integer, ByVal parentNode As XmlNode)

        Dim txtNode As XmlNode = _XMLDoc.CreateElement("text", _XMLDoc.DocumentElement.NamespaceURI)
        parentNode.AppendChild(txtNode)

        AddAttribute(txtNode, "x", TwipsToCM(left))
        ' For top 1000 and bottom 1400, the baseline is at 1200 + 100 = 1300, three quarters of
        ' the way down the box.
        AddAttribute(txtNode, "y", TwipsToCM((bottom + top) / 2 + (bottom - top) * 0.25))
        AddAttribute(txtNode, "font-family", font.Name)
        ' Font size is Size times 3.5, written unconverted, the same factor FixFonts applies to
        ' rich text.
        AddAttribute(txtNode, "font-size", (font.Size * 3.5).ToString(System.Globalization.CultureInfo.InvariantCulture))

        If font.Bold Then
            AddAttribute(txtNode, "font-weight", "bold")
        End If

        If font.Italic Then
            AddAttribute(txtNode, "font-style", "italic")
        End If

        AddAttribute(txtNode, "stroke", "none")

        ' Opaque text gets plain rgb and only translucent shadow copies get rgba.
        If alpha <> 1 Then
            AddAttribute(txtNode, "fill", SVGColor(fillColor, alpha))
        Else
            AddAttribute(txtNode, "fill", SVGColor(fillColor))
        End If

        If rotation <> 0 Then
            ' Text rotates about its lower-left corner, not about the box centre as rectangles do.
            AddAttribute(txtNode, "transform", "rotate(" & (360 - rotation).ToString & " " & TwipsToCM(left) & " " & TwipsToCM(bottom) & ")")
        End If

        ' InnerText escapes markup characters, so the plain text cannot inject elements.
        txtNode.InnerText = text

    End Sub

    ''' <summary>
    ''' Emits a text shape, with shadow copies before it in a shared group. The text colour comes
    ''' from Fill.Color, not from the font.
    ''' </summary>
    Private Sub SVGText(ByVal polarShape As POLARDRAW20Lib.Shape, ByVal svgNode As XmlNode)

        Dim nodeToUse As XmlNode = svgNode

        If polarShape.HasShadow Then

            Dim gShadow As XmlNode = _XMLDoc.CreateElement("g", _XMLDoc.DocumentElement.NamespaceURI)
            svgNode.AppendChild(gShadow)
            nodeToUse = gShadow
            Select Case polarShape.Shadow.Type
                Case polShadowType.polShadowDropBottomRight
                    SVGText(polarShape.Left + polarShape.Shadow.OffsetX, polarShape.Right + polarShape.Shadow.OffsetX, polarShape.Top + polarShape.Shadow.OffsetY, polarShape.Bottom + polarShape.Shadow.OffsetY, polarShape.Text.Font, polarShape.Shadow.Color, 1, polarShape.Text.Plain, polarShape.Rotation, nodeToUse)
                Case polShadowType.polShadowEmbossed
                    SVGText(polarShape.Left + (polarShape.Shadow.OffsetX / 2), polarShape.Right + (polarShape.Shadow.OffsetX / 2), polarShape.Top + (polarShape.Shadow.OffsetY / 2), polarShape.Bottom + (polarShape.Shadow.OffsetY / 2), polarShape.Text.Font, polarShape.Shadow.Color, 1, polarShape.Text.Plain, polarShape.Rotation, nodeToUse)
                    SVGText(polarShape.Left + polarShape.Shadow.OffsetX, polarShape.Right + polarShape.Shadow.OffsetX, polarShape.Top + polarShape.Shadow.OffsetY, polarShape.Bottom + polarShape.Shadow.OffsetY, polarShape.Text.Font, polarShape.Shadow.Color, 0.5, polarShape.Text.Plain, polarShape.Rotation, nodeToUse)
                Case polShadowType.polShadowNone
                Case polShadowType.polShadowRelief
                    SVGText(polarShape.Left + (polarShape.Shadow.OffsetX / 2), polarShape.Right + (polarShape.Shadow.OffsetX / 2), polarShape.Top + (polarShape.Shadow.OffsetY / 2), polarShape.Bottom + (polarShape.Shadow.OffsetY / 2), polarShape.Text.Font, polarShape.Shadow.Color, 1, polarShape.Text.Plain, polarShape.Rotation, nodeToUse)
                    SVGText(polarShape.Left - (polarShape.Shadow.OffsetX / 2), polarShape.Right - (polarShape.Shadow.OffsetX / 2), polarShape.Top - (polarShape.Shadow.OffsetY / 2), polarShape.Bottom - (polarShape.Shadow.OffsetY / 2), polarShape.Text.Font, polarShape.Shadow.Color, 0.5, polarShape.Text.Plain, polarShape.Rotation, nodeToUse)
            End Select

        End If

        ' The main copy is drawn last and fully opaque so it sits above any shadow copies.
        SVGText(polarShape.Left, polarShape.Right, polarShape.Top, polarShape.Bottom, polarShape.Text.Font, polarShape.Fill.Color, 1, polarShape.Text.Plain, polarShape.Rotation, nodeToUse)

    End Sub

    ''' <summary>
    ''' Entry point: FormPage must be set before the call. Returns the serialised SVG for that page,
    ''' with pageNum used only in the root id.
    ''' </summary>
    Public Function ExportSVGPage(ByVal pageNum As Integer) As String

        ' A new document per call discards the previous page's nodes and lets the builders rely on
        ' this root namespace.
        _XMLDoc = New XmlDocument()
        _XMLDoc.LoadXml("<svg xmlns=""http://www.w3.org/2000/svg"" xmlns:xlink=""http://www.w3.org/1999/xlink""></svg>")

        ' The root svg element is the first child because LoadXml was given no declaration.
        Dim svgNode As XmlNode = _XMLDoc.ChildNodes(0)
        AddAttribute(svgNode, "version", "1.1")
        AddAttribute(svgNode, "id", "svgPage" & pageNum.ToString)

        ' defs is appended before any shape, so gradient definitions precede the elements that use
        ' them.
        Dim defsNode As XmlNode = _XMLDoc.CreateElement("defs", _XMLDoc.DocumentElement.NamespaceURI)
        svgNode.AppendChild(defsNode)

        ' In landscape the page's Height becomes the SVG width. Dividing by 100 before TwipsToCM
        ' cancels FormatCM's multiplication for the physical size, while the viewBox uses the
        ' undivided scale that every shape coordinate uses.
        If FormPage.Landscape Then
            AddAttribute(svgNode, "width", TwipsToCM(FormPage.Height / 100) & "cm")
            AddAttribute(svgNode, "height", TwipsToCM(FormPage.Width / 100) & "cm")
            ' Convert.ToInt32 rounds the formatted figure to a whole number, with halves going to
            ' even, so the viewBox can differ from the page size by up to half a unit. The string
            ' is parsed back in the same invariant culture it was formatted in.
            AddAttribute(svgNode, "viewBox", "0 0 " & Convert.ToInt32(Convert.ToDouble(TwipsToCM(FormPage.Height), System.Globalization.CultureInfo.InvariantCulture)) & " " & Convert.ToInt32(Convert.ToDouble(TwipsToCM(FormPage.Width), System.Globalization.CultureInfo.InvariantCulture)))
            AddAttribute(svgNode, "preserveAspectRatio", "xMinYMin meet")
        Else
            AddAttribute(svgNode, "width", TwipsToCM(FormPage.Width / 100) & "cm")
            AddAttribute(svgNode, "height", TwipsToCM(FormPage.Height / 100) & "cm")
            AddAttribute(svgNode, "viewBox", "0 0 " & Convert.ToInt32(Convert.ToDouble(TwipsToCM(FormPage.Width), System.Globalization.CultureInfo.InvariantCulture)) & " " & Convert.ToInt32(Convert.ToDouble(TwipsToCM(FormPage.Height), System.Globalization.CultureInfo.InvariantCulture)))
            AddAttribute(svgNode, "preserveAspectRatio", "xMinYMin meet")
        End If

        ' Shapes are exported in collection order from 1, and that order is the SVG paint order.
        For i As Integer = 1 To FormPage.Shapes.Count

            Dim polarShape As Shape = FormPage.Shapes.Item(i)

            ' Non-printable shapes are skipped entirely.
            If (polarShape.Printable) Then

                ' Types with no branch here produce no output.
                If polarShape.Type = polShapeTypes.polRect Then

                    SVGRectangle(polarShape, svgNode, defsNode)

                ElseIf polarShape.Type = polShapeTypes.polButton Then
                    SVGRectangle(polarShape, svgNode, defsNode)

                ElseIf polarShape.Type = polShapeTypes.polLine Then
                    SVGLine(polarShape, svgNode)

                ElseIf polarShape.Type = polShapeTypes.polFreeForm Then
                    SVGFreeform(polarShape, svgNode)

                ElseIf polarShape.Type = polShapeTypes.polOval Then
                    SVGEllipse(polarShape, svgNode, defsNode)

                ElseIf polarShape.Type = polShapeTypes.polText Then
                    SVGText(polarShape, svgNode)

                End If

            End If

        Next

        ' Saving to a StringWriter adds an XML declaration naming UTF-16, the writer's encoding.
        Dim sw As System.IO.StringWriter = New StringWriter()
        _XMLDoc.Save(sw)
        ' Cutting at the first "<svg" drops that declaration, so the string can be embedded in
        ' other markup.
        Dim svgString As String = sw.ToString()

        'Find and strip the grandular "xml" wrapper.
        svgString = svgString.Substring(svgString.IndexOf("<svg"))

        Return svgString

    End Function

End Class
