' Defines a barcode form control on MFFormControl, adding a multiple-input flag and a separator
' string. WriteXML emits a BARCODE element in a fixed order: it writes the identifying and web
' display attributes, then the flags and separator, then a position and size. It measures the
' geometry from the drawing control's shape whose ID is m_nShapeID on the active page, passes the
' same geometry to WriteCommonXML, and finally closes the element.
Imports TalroVel.MiForms

<Serializable()> Public Class MFBarcode
    Inherits MFFormControl

    Private m_bMultipleInput As Boolean = False
    ''' <summary>
    ''' The separator is written verbatim as DATA_SEPARATOR even when MultipleInput is False.
    ''' </summary>
    Private m_strDataSeparator As String = ";"

    ' Property:  MultipleInput
    ' Purpose :  Get or Set the MultipleInput property.  The MultipleInput property 
    '            indicates whether this barcode allows multiple inputs.
    ' ----------------------------------------------------------------------------
    Public Property MultipleInput() As Boolean
        Get
            Return m_bMultipleInput
        End Get
        Set(ByVal oValue As Boolean)
            m_bMultipleInput = oValue
        End Set
    End Property

    ' Property:  DataSeparator
    ' Purpose :  Get or Set the Data Separator property.  The Data Seperator property 
    '            indicates how to separate multiple inputs of this barcode. 
    '-----------------------------------------------------------------------------
    Public Property DataSeparator() As String
        Get
            Return m_strDataSeparator
        End Get
        Set(ByVal strValue As String)
            m_strDataSeparator = strValue
        End Set
    End Property

    ' Constructor: Default constructor.
    ' Purpose : Initializes the object
    ' -------------------------------------
    Sub New()
        MyBase.New()

        'set defaults
        m_shapeType = MFForm.ShapeType.Barcode
        ' Shape type, runtime type name and icon index are base-class fields; this constructor
        ' only sets this control's values.
        m_strRuntimeTypeName = "Barcode"
        m_nIconIndex = 15
    End Sub

    ' Subroutine: WriteXML
    ' Purpose: Adds XML to the file representing the barcode object
    ' -------------------------------------
    Public Overloads Sub WriteXML(ByVal xfile As Xml.XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
        ' Enter it into the stream
        xfile.WriteStartElement("BARCODE")

        ' Write attributes (properties) 
        xfile.WriteAttributeString("NAME", m_strName)
        ' Tab order is written as plain text through CStr.
        xfile.WriteAttributeString("TAB_ORDER", CStr(m_nTabOrder))
        xfile.WriteAttributeString("DESCRIPTION", m_strDescription)
        xfile.WriteAttributeString("CAPTION", m_strCaption)

        xfile.WriteAttributeString("WEBGROUP", m_strWebGroup)
        xfile.WriteAttributeString("WEBDESCRIPTION", m_strWebDescription)
        ' A web description display that is neither Above nor Below writes no attribute. The
        ' caption display below follows the same rule.
        If m_nWebDescriptionDisplay = DescriptionDisplay.Above Then
            xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "ABOVE")
        ElseIf m_nWebDescriptionDisplay = DescriptionDisplay.Below Then
            xfile.WriteAttributeString("WEBDESCRIPTION_DISPLAY", "BELOW")
        End If

        If m_nWebCaptionDisplay = CaptionDisplay.Display Then
            xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "DISPLAY")
        ElseIf m_nWebCaptionDisplay = CaptionDisplay.Hide Then
            xfile.WriteAttributeString("WEBCAPTION_DISPLAY", "HIDE")
        End If

        If m_bWebAutoCorrect Then
            xfile.WriteAttributeString("WEBAUTOCORRECT", "YES")
        Else
            xfile.WriteAttributeString("WEBAUTOCORRECT", "NO")
        End If
        If m_bWebAutoCaps Then
            xfile.WriteAttributeString("WEBAUTOCAPS", "YES")
        Else
            xfile.WriteAttributeString("WEBAUTOCAPS", "NO")
        End If

        If m_bWebAutoExpand Then
            xfile.WriteAttributeString("WEBAUTOEXPAND", "YES")
        Else
            xfile.WriteAttributeString("WEBAUTOEXPAND", "NO")
        End If


        ' CARRYOVER appears only when set; no "NO" value is written, unlike the other flags.
        If m_bCarryover Then
            xfile.WriteAttributeString("CARRYOVER", "YES")
        End If

        If m_bMultipleInput Then
            xfile.WriteAttributeString("MULTIPLE_INPUT", "YES")
        Else
            xfile.WriteAttributeString("MULTIPLE_INPUT", "NO")
        End If

        xfile.WriteAttributeString("DATA_SEPARATOR", m_strDataSeparator)

        ' Get and convert the geometric info (position and size)
        Dim int_left, int_right As Integer
        Dim int_top, int_bottom As Integer
        Dim sng_x As Single
        Dim sng_y As Single
        Dim sng_width As Single
        Dim sng_height As Single
        Dim xshape As POLARDRAW20Lib.Shape
        ' The shape is looked up on the active page only, so that page must be the one holding
        ' this control's shape when WriteXML runs.
        xshape = CType(xpd.ActivePage, POLARDRAW20Lib.IPDPage).Shapes.ItemFromID(m_nShapeID)
        int_left = CType(xshape, POLARDRAW20Lib.IPDShape).Left
        int_right = CType(xshape, POLARDRAW20Lib.IPDShape).Right
        int_top = CType(xshape, POLARDRAW20Lib.IPDShape).Top
        int_bottom = CType(xshape, POLARDRAW20Lib.IPDShape).Bottom

        ' Min and Abs give the top-left corner and a positive size even when the edges are
        ' reversed. With left 1000 and right 500, x = 500 × 0.001764 = 0.882 and width = 0.882,
        ' which are written as "0.88".
        sng_x = Math.Min(int_left, int_right) * 0.001764
        sng_y = Math.Min(int_top, int_bottom) * 0.001764
        sng_width = Math.Abs(int_right - int_left) * 0.001764
        sng_height = Math.Abs(int_bottom - int_top) * 0.001764
        ' Both pairs use two decimals, joined by a comma in x,y and width,height order.
        xfile.WriteAttributeString("POSITION", Culture.SingleToString(sng_x, "0.00") & "," & Culture.SingleToString(sng_y, "0.00"))
        xfile.WriteAttributeString("SIZE", Culture.SingleToString(sng_width, "0.00") & "," & Culture.SingleToString(sng_height, "0.00"))

        ' XPATH is omitted when empty.
        If m_strXPath <> "" Then
            xfile.WriteAttributeString("XPATH", m_strXPath)
        End If
        ' WriteCommonXML gets the same computed geometry and runs before WriteEndElement, so
        ' anything it writes falls inside BARCODE.
        WriteCommonXML(xfile, sng_x, sng_y, sng_width, sng_height, False)
        ' End the element
        xfile.WriteEndElement()
    End Sub

End Class
