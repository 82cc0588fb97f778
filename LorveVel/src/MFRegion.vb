' Describes a region control backed by a shape on a PolarDraw page, found by m_nShapeID, with
' flags for locking its controls and for visibility, plus a hide colour. BuildPDFForm turns that
' shape into a text field in a PDF field collection and paints a hidden region's background with
' the hide colour. WriteXML writes a REGION element with the flags, the colour, the shape's
' position and size, and optional preload data. Both methods look the shape up on the drawing's
' active page, so that page must hold the shape when either is called.
Imports AFORMAUTLib

<Serializable()>
Public Class MFRegion
    Inherits LorveVel.MFFormControl




    Private _bLockControls As Boolean = False 'If true, should lock all controls within the region


    Private _bVisible As Boolean = True

    Private _HideColor As System.Drawing.Color = Color.White

#Region "Properties"

    Public Property bLockControls() As Boolean
        Get
            Return _bLockControls
        End Get
        Set(ByVal Value As Boolean)
            _bLockControls = Value
        End Set
    End Property


    Public Property bVisible() As Boolean
        Get
            Return _bVisible
        End Get
        Set(ByVal Value As Boolean)
            _bVisible = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as a signed ARGB integer; the default white reads back as -1.
    ''' </summary>
    Public Property HideColor() As Integer
        Get
            Return _HideColor.ToArgb
        End Get
        Set(ByVal Value As Integer)
            _HideColor = Color.FromArgb(Value)
        End Set
    End Property

#End Region


    Public Sub New()

        m_shapeType = MFForm.ShapeType.Region
        m_strRuntimeTypeName = "Region" 'Note: THIS MUST MATCH THE FRAMEWORK CLASS NAME!!!
        m_nIconIndex = 27

    End Sub

    Public Overrides Function BuildPDFForm(ByRef xfields As Fields, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, ByVal pagenum As Integer, ByVal xprefs As LorveVel.DrawingPrefs) As Boolean

        Dim lFieldLeft, lFieldTop As Integer
        Dim lFieldWidth, lFieldHeight As Integer
        Dim sName As String
        Dim PDFField As Field

        Dim sh As POLARDRAW20Lib.Shape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)

        ' Drawing units are divided by 20. Min takes whichever edge is smaller, so edges stored in
        ' either order work: Left 2000 and Right 1000 give 50.
        lFieldLeft = Math.Min(sh.Left, sh.Right) / 20
        If xpd.ActivePage.Landscape = True Then
            ' The top is measured back from the page height (or from the width in landscape) so
            ' the value counts up from the bottom. For example, height 16000 and top 2000 give
            ' 700.
            lFieldTop = (xpd.ActivePage.Width - (Math.Min(sh.Top, sh.Bottom))) / 20
        Else
            lFieldTop = (xpd.ActivePage.Height - (Math.Min(sh.Top, sh.Bottom))) / 20
        End If


        lFieldWidth = Math.Abs(sh.Width) / 20
        lFieldHeight = Math.Abs(sh.Height) / 20

        sName = GetPDFSafeName()

        ' Bottom is top minus height because y grows upward after that flip; a top of 700 and
        ' height of 100 give a bottom of 600.
        PDFField = xfields.Add(sName, "text", pagenum, lFieldLeft, lFieldTop, lFieldLeft + lFieldWidth, lFieldTop - lFieldHeight)

        If _bVisible = False Then
            ' Colour bytes are scaled to 0..1, so 255 becomes 1.
            PDFField.SetBackgroundColor("RGB", _HideColor.R / 255, _HideColor.G / 255, _HideColor.B / 255, 0)
        End If

        Return True

    End Function

    Public Sub WriteXML(ByVal xfile As System.Xml.XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)

        xfile.WriteStartElement("REGION")

        xfile.WriteAttributeString("NAME", Me.m_strName)

        ' Flags are written only when set; a missing VISIBLE attribute therefore means the region
        ' is hidden.
        If m_bCarryover Then
            xfile.WriteAttributeString("CARRYOVER", "YES")
        End If

        If _bLockControls = True Then
            xfile.WriteAttributeString("LOCKCONTROLS", "YES")
        End If

        If _bVisible = True Then
            xfile.WriteAttributeString("VISIBLE", "YES")
        End If

        ' The colour is always written, as the same signed integer the HideColor property returns.
        xfile.WriteAttributeString("HIDECOLOR", Me._HideColor.ToArgb())


        Dim fLeft As Single
        Dim fTop As Single
        Dim fWidth As Single
        Dim fHeight As Single


        Dim sh As POLARDRAW20Lib.Shape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)

        ' Unlike BuildPDFForm, top is not flipped against the page, and size comes from the edge
        ' difference rather than Width and Height. Every value uses the factor 0.001764, so 1000
        ' drawing units become 1.764.
        fLeft = Math.Min(sh.Left, sh.Right) * 0.001764
        fTop = Math.Min(sh.Top, sh.Bottom) * 0.001764

        fWidth = Math.Abs(sh.Right - sh.Left) * 0.001764
        fHeight = Math.Abs(sh.Bottom - sh.Top) * 0.001764


        ' Values are formatted to two decimals and joined with a comma, so 1.764 becomes "1.76".
        xfile.WriteAttributeString("POSITION", TalroVel.MiForms.Culture.SingleToString(fLeft, "0.00") & "," & TalroVel.MiForms.Culture.SingleToString(fTop, "0.00"))

        xfile.WriteAttributeString("SIZE", TalroVel.MiForms.Culture.SingleToString(fWidth, "0.00") & "," & TalroVel.MiForms.Culture.SingleToString(fHeight, "0.00"))

        ' The prefill delimiter is stripped first. If nothing is left, no DATA element is written.
        Dim sPreFill As String = Me.m_strPrefill.Replace(Globals.PrefillDelimiter, "")
        If sPreFill <> "" Then
            xfile.WriteStartElement("DATA")
            xfile.WriteAttributeString("ENTRY_MODE", "PRELOAD")
            xfile.WriteString(sPreFill)
            xfile.WriteEndElement()
        End If

        xfile.WriteEndElement() 'REGION

    End Sub


End Class
