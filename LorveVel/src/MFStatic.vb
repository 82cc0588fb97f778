' Defines a form label control with font face, size, colour and style flags, drawn as a shape on a
' drawing page. BuildPDFForm reads that shape's bounds to place a PDF text field with the same
' font, size and colour. WriteXML serialises the label's settings and the shape's position and
' size as a STATIC element, passing the computed geometry on to WriteCommonXML. Both look up the
' shape by m_nShapeID on the active page, so that page must hold the shape when they run.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Xml
Imports TalroVel.MiForms

<Serializable()> _
Public Class MFStatic
    Inherits MFFormControl

    Dim m_strTypeface As String = "Arial"
    ''' <summary>
    ''' The string "12" is converted implicitly to the Integer 12.
    ''' </summary>
    Dim m_nTypesize As Integer = "12"
    Dim m_nTypeColor As Color = Color.Black
    Dim _bBold As Boolean = False
    Dim _bItalics As Boolean = False
    Dim _bUnderline As Boolean = False
    Dim _bStrike As Boolean = False

#Region "Properties"
    Public Property Typeface() As String
        Get
            Typeface = m_strTypeface
        End Get
        Set(ByVal Value As String)
            m_strTypeface = Value
        End Set
    End Property

    Public Property TypeSize() As Integer
        Get
            TypeSize = m_nTypesize
        End Get
        Set(ByVal Value As Integer)
            m_nTypesize = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as a packed ARGB Integer; setting it rebuilds the Color from that value, alpha
    ''' included.
    ''' </summary>
    Public Property TypeColor() As Integer
        Get
            TypeColor = m_nTypeColor.ToArgb
        End Get
        Set(ByVal Value As Integer)
            m_nTypeColor = Color.FromArgb(Value)
        End Set
    End Property

    Public Property Bold() As Boolean
        Get
            Bold = _bBold
        End Get
        Set(ByVal Value As Boolean)
            _bBold = Value
        End Set
    End Property

    Public Property Italics() As Boolean
        Get
            Italics = _bItalics
        End Get
        Set(ByVal Value As Boolean)
            _bItalics = Value
        End Set
    End Property

    Public Property Underline() As Boolean
        Get
            Underline = _bUnderline
        End Get
        Set(ByVal Value As Boolean)
            _bUnderline = Value
        End Set
    End Property

    Public Property StrikeOut() As Boolean
        Get
            StrikeOut = _bStrike
        End Get
        Set(ByVal Value As Boolean)
            _bStrike = Value
        End Set
    End Property

#End Region   'Properties

#Region " Methods "

    ''' <summary>
    ''' Sets the shape type to DynamicLabel, the runtime type name, and the icon slot.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_shapeType = MFForm.ShapeType.DynamicLabel
        m_strRuntimeTypeName = "DynamicLabel"
        m_nIconIndex = 21
    End Sub

    Public Overrides Function BuildPDFForm(ByRef xfields As AFORMAUTLib.Fields, _
                                              ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, _
                                              ByVal pagenum As Integer, _
                                              ByVal xprefs As DrawingPrefs) As Boolean

        Dim nLeft As Integer
        Dim nTop As Integer
        Dim nWidth As Integer
        Dim nHeight As Integer

        Dim xShape As POLARDRAW20Lib.Shape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)
        ' Shape coordinates are divided by 20, and the Double quotient is rounded when stored as
        ' Integer; Left 200 and Right 1000 give nLeft 10 and nWidth 40.
        nLeft = Math.Min(xShape.Left, xShape.Right) / 20
        ' The vertical axis is flipped by subtracting the shape's smaller vertical coordinate from
        ' the page width in landscape, or from the height otherwise; with height 15840 and Top
        ' 1000, nTop is 742.
        If CType(xpd.ActivePage, POLARDRAW20Lib.IPDPage).Landscape = True Then
            nTop = (CType(xpd.ActivePage, POLARDRAW20Lib.IPDPage).Width - Math.Min(xShape.Top, xShape.Bottom)) / 20
        Else
            nTop = (CType(xpd.ActivePage, POLARDRAW20Lib.IPDPage).Height - Math.Min(xShape.Top, xShape.Bottom)) / 20
        End If
        nWidth = Math.Abs(xShape.Width) / 20
        nHeight = Math.Abs(xShape.Height) / 20

        ' The rectangle runs from nTop down to nTop minus nHeight, so a shape 50 tall at 742 spans
        ' 692 to 742.
        Dim txtr As AFORMAUTLib.Field = xfields.Add(GetPDFSafeName, "text", pagenum, nLeft, nTop, nLeft + nWidth, nTop - nHeight)
        ' Multiline once more than one and a half lines fit: at size 12 the cut-off is 18, so a
        ' height of 50 makes the field multiline.
        If nHeight > (1.5 * m_nTypesize) Then
            txtr.IsMultiline = True
        Else
            txtr.IsMultiline = False
        End If
        txtr.TextFont = GetPDFSafeFont(m_strTypeface)
        txtr.TextSize = CType(m_nTypesize, Short)

        Dim xcolor As Color = Color.FromArgb(TypeColor)
        ' Channels are scaled from 0–255 to 0–1, so red 255 becomes 1.0; the last argument is
        ' passed as 0.
        txtr.SetForegroundColor("RGB", xcolor.R / 255.0F, xcolor.G / 255.0F, xcolor.B / 255.0F, 0)

        Return True
    End Function

    Public Sub WriteXML(ByVal xfile As XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
        xfile.WriteStartElement("STATIC")

        xfile.WriteAttributeString("NAME", m_strName)
        xfile.WriteAttributeString("DESCRIPTION", m_strDescription)
        xfile.WriteAttributeString("CAPTION", m_strCaption)
        xfile.WriteAttributeString("WEBGROUP", m_strWebGroup)
        xfile.WriteAttributeString("WEBDESCRIPTION", m_strWebDescription)
        ' Values other than 0 or 1 write no attribute; the caption display below follows the same
        ' rule.
        If m_nWebDescriptionDisplay = 0 Then
            xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "ABOVE")
        ElseIf m_nWebDescriptionDisplay = 1 Then
            xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "BELOW")
        End If
        If m_nWebCaptionDisplay = 0 Then
            xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "DISPLAY")
        ElseIf m_nWebCaptionDisplay = 1 Then
            xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "HIDE")
        End If
        If m_bCarryover = True Then
            xfile.WriteAttributeString("CARRYOVER", "YES")
        End If
        xfile.WriteAttributeString("TYPEFACE", m_strTypeface)
        xfile.WriteAttributeString("TYPESIZE", CStr(m_nTypesize))
        ' Written as decimal R,G,B without alpha, e.g. "0,0,0" for the default black.
        xfile.WriteAttributeString("COLOR", CStr(m_nTypeColor.R) & "," & CStr(m_nTypeColor.G) & "," & CStr(m_nTypeColor.B))
        If _bBold = True Then
            xfile.WriteAttributeString("BOLD", "YES")
        End If
        If _bItalics = True Then
            xfile.WriteAttributeString("ITALICS", "YES")
        End If
        If _bUnderline = True Then
            xfile.WriteAttributeString("UNDERLINE", "YES")
        End If
        If _bStrike = True Then
            xfile.WriteAttributeString("STRIKE", "YES")
        End If

        Dim xshape As POLARDRAW20Lib.Shape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)
        Dim nL As Integer = xshape.Left
        Dim nR As Integer = xshape.Right
        Dim nT As Integer = xshape.Top
        Dim nB As Integer = xshape.Bottom
        ' Shape units are scaled by 0.001764 and formatted with two decimals; a Left of 1000
        ' becomes "1.76".
        Dim fX As Single = CType(Math.Min(nL, nR) * 0.001764, Single)
        Dim fY As Single = CType(Math.Min(nT, nB) * 0.001764, Single)
        Dim fWidth As Single = Math.Abs(nR - nL) * 0.001764
        Dim fHeight As Single = Math.Abs(nB - nT) * 0.001764
        xfile.WriteAttributeString("POSITION", Culture.SingleToString(fX, "0.00") + "," + _
                                        Culture.SingleToString(fY, "0.00"))
        xfile.WriteAttributeString("SIZE", Culture.SingleToString(fWidth, "0.00") + "," + _
                                    Culture.SingleToString(fHeight, "0.00"))
        If m_strXPath <> "" Then
            xfile.WriteAttributeString("XPATH", m_strXPath)
        End If

        ' Every attribute comes before this call, since XmlTextWriter accepts attributes only
        ' until element content begins.
        WriteCommonXML(xfile, fX, fY, fWidth, fHeight, False)

        xfile.WriteEndElement()
    End Sub

#End Region   'Methods

End Class
