' Holds the state common to every form control: geometry, captions, prefill, web display settings,
' grid placement, lock flags and the lists of datapaths, business rules and feedback. A control is
' tied to its owning form through SetForm, which also draws an ID from the form when none is set,
' and renaming a control reports the change to that form. WriteCommonXML emits geometry, preload
' data and then each child list. InstantiateManagedObjects draws the control's frame and optional
' caption on a drawing surface, while ConvertBizRules4xTo5xScripts and BuildAutoScript turn rules
' and the Required flag into script text. Serialize produces bytes without the form reference, so
' SetForm must be called again on any copy read back.
Imports System.IO
Imports System.Text
Imports System.Runtime.Serialization.Formatters.Binary
Imports TalroVel.MiForms
Imports System.Text.RegularExpressions
Imports System.Xml

''' <summary>
''' Marked Serializable so BinaryFormatter copies every field, including the lists and the form
''' reference, which is why Serialize clears that reference first.
''' </summary>
<Serializable()> Public Class MFFormControl

    ''' <summary>
    ''' Zero means no ID has been given yet; SetForm replaces zero with the form's next ID but keeps
    ''' any non-zero value, such as one read from XML.
    ''' </summary>
    Protected _FormControlID As Long
    ''' <summary>
    ''' Display modes are stored as plain integers with no range check; the meaning of each value is
    ''' decided by whatever reads them.
    ''' </summary>
    Protected m_nWebDescriptionDisplay As Integer 'Web Captions
    Protected m_nWebCaptionDisplay As Integer 'Web Captions
    Protected m_bWebAutoCorrect As Boolean
    Protected m_bWebAutoCaps As Boolean
    Protected m_nWebKeyboard As Integer 'Keyboard Type
    Protected m_bWebAutoExpand As Boolean
    Protected m_bWebTextBox As Boolean

    Public ReadOnly Property IconIndex() As Integer
        Get
            Return m_nIconIndex
        End Get
    End Property

    Public ReadOnly Property ShapeType() As MFForm.ShapeType
        Get
            Return m_shapeType
        End Get
    End Property

    Public ReadOnly Property ShapeTypeNameString() As String
        Get
            Dim strShape As String
            ' Maps the shape type to a localized name through a resource lookup; any type not
            ' listed here yields an empty string. DynamicLabel uses the "FS_Static" key rather
            ' than a key of its own name.
            Select Case m_shapeType
                Case MFForm.ShapeType.AudioAnnotation
                    strShape = rm.GetString("FS_AudioAnnotation")
                Case MFForm.ShapeType.Barcode
                    strShape = rm.GetString("FS_Barcode")
                Case MFForm.ShapeType.CheckboxGroup
                    strShape = rm.GetString("FS_CheckboxGroup")
                Case MFForm.ShapeType.CTextGroup
                    strShape = rm.GetString("FS_CTextGroup")
                Case MFForm.ShapeType.Freeform
                    strShape = rm.GetString("FS_Freeform")
                Case MFForm.ShapeType.GPS
                    strShape = rm.GetString("FS_GPS")
                Case MFForm.ShapeType.Hidden
                    strShape = rm.GetString("FS_Hidden")
                Case MFForm.ShapeType.Hotspot
                    strShape = rm.GetString("FS_Hotspot")
                Case MFForm.ShapeType.InkEdit
                    strShape = rm.GetString("FS_InkEdit")
                Case MFForm.ShapeType.DynamicLabel
                    strShape = rm.GetString("FS_Static")
                Case MFForm.ShapeType.Picklist
                    strShape = rm.GetString("FS_Picklist")
                Case MFForm.ShapeType.ImageAnnotation
                    strShape = rm.GetString("FS_ImageAnnotation")
                Case MFForm.ShapeType.Region
                    strShape = rm.GetString("FS_Region")
                Case Else
                    strShape = ""
            End Select
            Return strShape
        End Get
    End Property

    Public ReadOnly Property RuntimeTypeName() As String
        Get
            Return m_strRuntimeTypeName
        End Get
    End Property

    Public Property ShapeID() As Integer
        Get
            Return m_nShapeID
        End Get

        Set(ByVal Value As Integer)
            m_nShapeID = Value
        End Set
    End Property

    Public Overridable Property Name() As String
        Get
            Return m_strName
        End Get
        Set(value As String)
            ' The form is told only when the control is attached, the old name is non-empty and
            ' the name really changes. For example "A" to "B" calls ControlNameChange("A","B"),
            ' but "" to "A" on first naming does not. The call runs before assignment, so the
            ' field still holds the old name during it.
            If (Not (m_xForm Is Nothing)) AndAlso ((m_strName <> "") And (m_strName <> value)) Then
                m_xForm.ControlNameChange(m_strName, value)
            End If
            m_strName = value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return m_strCaption
        End Get

        Set(ByVal Value As String)
            m_strCaption = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_strDescription
        End Get

        Set(ByVal Value As String)
            m_strDescription = Value
        End Set
    End Property

    Public Property WebGroup() As String
        Get
            Return m_strWebGroup
        End Get
        Set(value As String)
            m_strWebGroup = value
        End Set
    End Property

    Public Property TabOrder() As Integer
        Get
            Return m_nTabOrder
        End Get

        Set(ByVal Value As Integer)
            m_nTabOrder = Value
        End Set
    End Property

    Public Property Carryover() As Boolean
        Get
            Return m_bCarryover
        End Get

        Set(ByVal Value As Boolean)
            m_bCarryover = Value
        End Set
    End Property

    Public ReadOnly Property PrefillClean() As String
        Get
            ' Removes every occurrence of the delimiter, not just the leading one, giving the text
            ' that WriteCommonXML writes as preload data.
            Return m_strPrefill.Replace(PrefillDelimiter, "")
        End Get
    End Property

    Public Property Prefill() As String
        Get
            Return m_strPrefill
        End Get
        Set(value As String)
            ' Keeps the rule that the stored prefill always starts with the delimiter: "abc" is
            ' stored as the delimiter followed by "abc", and a value that already starts with it
            ' is stored unchanged.
            If value.StartsWith(PrefillDelimiter) Then
                m_strPrefill = value
            Else
                m_strPrefill = PrefillDelimiter & value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the live list rather than a copy, so callers add and remove entries directly;
    ''' WriteCommonXML calls WriteXML on every item, so each entry must provide that method.
    ''' </summary>
    Public ReadOnly Property Datapaths() As ArrayList
        Get
            Return m_aryDatapaths
        End Get
    End Property

    Public ReadOnly Property BusinessRules() As ArrayList
        Get
            Return m_aryBusinessRules
        End Get
    End Property

    Public ReadOnly Property Feedback() As ArrayList
        Get
            Return m_aryFeedback
        End Get
    End Property

    Public Property Required() As Boolean
        Get
            Return m_bRequired
        End Get

        Set(ByVal Value As Boolean)
            m_bRequired = Value
        End Set
    End Property

    Public Property X() As Integer
        Get
            Return m_nX
        End Get

        Set(ByVal Value As Integer)
            m_nX = Value
        End Set
    End Property

    Public Property Y() As Integer
        Get
            Return m_nY
        End Get

        Set(ByVal Value As Integer)
            m_nY = Value
        End Set
    End Property

    Public Property W() As Integer
        Get
            Return m_nW
        End Get

        Set(ByVal Value As Integer)
            m_nW = Value
        End Set
    End Property

    Public Property H() As Integer
        Get
            Return m_nH
        End Get

        Set(ByVal Value As Integer)
            m_nH = Value
        End Set
    End Property

    Public Property MachineCreated() As Boolean
        Get
            Return m_bMachineCreated
        End Get

        Set(ByVal Value As Boolean)
            m_bMachineCreated = Value
        End Set
    End Property

    Public Property XPath() As String
        Get
            Return m_strXPath
        End Get

        Set(ByVal Value As String)
            m_strXPath = Value
        End Set
    End Property

    Public Property FixedValue() As String
        Get
            Return m_strFixedValue
        End Get

        Set(ByVal Value As String)
            m_strFixedValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Must be called after deserializing, since Serialize leaves the form out. The zero check
    ''' keeps IDs already assigned, so calling this twice does not consume a second ID.
    ''' </summary>
    Public Overridable Overloads Sub SetForm(ByVal xform As MFForm)
        m_xForm = xform

        ' Assign a FormControlID if it hasn't been assigned already (e.g., while reading it from an xml file).
        If Me._FormControlID = 0 Then
            Me._FormControlID = xform.GetNextFormControlID()
        End If
    End Sub

    Public Property FormControlID As Long
        Get
            Return _FormControlID
        End Get
        Set(value As Long)
            _FormControlID = value
        End Set
    End Property

    ''' <summary>
    ''' Lock flags, size and position are only stored here; nothing in this class checks them before
    ''' moving, resizing or deleting.
    ''' </summary>
    Protected m_FormLock_LockMove As Boolean
    Protected m_FormLock_LockResize As Boolean
    Protected m_FormLock_LockEdit As Boolean
    Protected m_FormLock_LockDelete As Boolean
    Protected m_FormLock_LockTabOrder As Boolean
    Protected m_FormLock_LockedSize As Size
    Protected m_FormLock_LockedPosition As Point

    Public Property FormLock_LockMove As Boolean
        Get
            Return m_FormLock_LockMove
        End Get
        Set(value As Boolean)
            m_FormLock_LockMove = value
        End Set
    End Property
    Public Property FormLock_LockResize As Boolean
        Get
            Return m_FormLock_LockResize
        End Get
        Set(value As Boolean)
            m_FormLock_LockResize = value
        End Set
    End Property

    Public Property FormLock_LockEdit As Boolean
        Get
            Return m_FormLock_LockEdit
        End Get
        Set(value As Boolean)
            m_FormLock_LockEdit = value
        End Set
    End Property
    Public Property FormLock_LockDelete As Boolean
        Get
            Return m_FormLock_LockDelete
        End Get
        Set(value As Boolean)
            m_FormLock_LockDelete = value
        End Set
    End Property

    Public Property FormLock_LockTabOrder As Boolean
        Get
            Return m_FormLock_LockTabOrder
        End Get
        Set(value As Boolean)
            m_FormLock_LockTabOrder = value
        End Set
    End Property
    Public Property FormLock_LockedSize As Size
        Get
            Return m_FormLock_LockedSize
        End Get
        Set(value As Size)
            m_FormLock_LockedSize = value
        End Set
    End Property
    Public Property FormLock_LockedPosition As Point
        Get
            Return m_FormLock_LockedPosition
        End Get
        Set(value As Point)
            m_FormLock_LockedPosition = value
        End Set
    End Property

    'Web
    Public Property WebDescription() As String
        Get
            Return m_strWebDescription
        End Get
        Set(ByVal Value As String)
            m_strWebDescription = Value
        End Set
    End Property

    '=UFD='UFD|Show Label\\UFD|Show Label,Hide Label, Show Label on All Pages\\UFD|Show Label\\UFD|Show Label\\UFD'=UFD=
    Public Property WebDescriptionDisplay() As Integer
        Get
            Return m_nWebDescriptionDisplay
        End Get
        Set(ByVal Value As Integer)
            m_nWebDescriptionDisplay = Value
        End Set
    End Property
    '=UFD='UFD|Show Label\\UFD|Show Label,Hide Label, Show Label on All Pages\\UFD|Show Label\\UFD|Show Label\\UFD'=UFD=
    Public Property WebCaptionDisplay() As Integer
        Get
            Return m_nWebCaptionDisplay
        End Get
        Set(ByVal Value As Integer)
            m_nWebCaptionDisplay = Value
        End Set
    End Property
    '=UFD='UFD|Auto Correct\\UFD|Controls Auto Correct\\UFD|Auto Correct\\UFD|Auto Correct\\UFD|Auto Correct\\UFD'=UFD=
    Public Property WebAutoCorrect() As Boolean
        Get
            Return m_bWebAutoCorrect
        End Get
        Set(ByVal Value As Boolean)
            m_bWebAutoCorrect = Value
        End Set
    End Property
    '=UFD='UFD|Auto Caps\\UFD|Auto Capitalization\\UFD|Auto Caps\\UFD|Auto Caps\\UFD|Auto Caps\\UFD'=UFD=
    Public Property WebAutoCaps() As Boolean
        Get
            Return m_bWebAutoCaps
        End Get
        Set(ByVal Value As Boolean)
            m_bWebAutoCaps = Value
        End Set
    End Property

    Public Property WebKeyboard() As Integer
        Get
            Return m_nWebKeyboard
        End Get
        Set(ByVal Value As Integer)
            m_nWebKeyboard = Value
        End Set
    End Property

    '=UFD='UFD|Auto Expand\\UFD|Some controls will grow or shrink as necessary\\UFD|Auto Expand\\UFD|Auto Expand\\UFD|Auto Expand\\UFD'=UFD=
    Public Property WebAutoExpand() As Boolean
        Get
            Return m_bWebAutoExpand
        End Get
        Set(ByVal Value As Boolean)
            m_bWebAutoExpand = Value
        End Set
    End Property

    Public Property WebTextBox() As Boolean
        Get
            Return m_bWebTextBox
        End Get
        Set(ByVal Value As Boolean)
            m_bWebTextBox = Value
        End Set
    End Property

#Region "Grid Layout Props"

    ''' <summary>
    ''' Grid placement starts at 1 for each value, and WriteCommonXML writes all four unless told to
    ''' skip them.
    ''' </summary>
    Protected _Row As Integer = 1
    Protected _RowHeight As Integer = 1
    Protected _Column As Integer = 1
    Protected _ColumnWidth As Integer = 1


    Public Property Row As Integer
        Get
            Return _Row
        End Get
        Set(value As Integer)
            _Row = value
        End Set
    End Property

    Public Property RowHeight As Integer
        Get
            Return _RowHeight
        End Get
        Set(value As Integer)
            _RowHeight = value
        End Set
    End Property

    Public Property Column As Integer
        Get
            Return _Column
        End Get
        Set(value As Integer)
            _Column = value
        End Set
    End Property

    Public Property ColumnWidth As Integer
        Get
            Return _ColumnWidth
        End Get
        Set(value As Integer)
            _ColumnWidth = value
        End Set
    End Property


#End Region

#Region "Variables"

    'Major
    Protected m_shapeType As MFForm.ShapeType
    Protected m_nShapeID As Integer
    Protected m_strRuntimeTypeName As String
    Protected m_nIconIndex As Integer
    ''' <summary>
    ''' Name, caption and description start empty rather than Nothing, so the "" comparisons in the
    ''' Name setter and in InstantiateManagedObjects work from the start.
    ''' </summary>
    Protected m_strName As String = ""
    Protected m_strCaption As String = ""
    Protected m_strDescription As String = ""
    Protected m_bCarryover As Boolean
    Protected m_nTabOrder As Integer
    Protected m_bRequired As Boolean
    Protected m_strWebGroup As String
    ''' <summary>
    ''' Starts as the delimiter alone, which PrefillClean turns into "", meaning no prefill, and
    ''' which keeps the leading-delimiter rule true before the setter is ever used.
    ''' </summary>
    Protected m_strPrefill As String = PrefillDelimiter
    ''' <summary>
    ''' Back reference to the owning form; it is Nothing until SetForm runs and is briefly cleared
    ''' while Serialize runs.
    ''' </summary>
    Protected m_xForm As MFForm
    ''' <summary>
    ''' The three lists are created with the object, so loops over them run zero times rather than
    ''' fail when nothing has been added.
    ''' </summary>
    Protected m_aryDatapaths As New ArrayList
    Protected m_aryBusinessRules As New ArrayList
    Protected m_aryFeedback As New ArrayList
    Protected m_nX As Integer
    Protected m_nY As Integer
    Protected m_nW As Integer
    Protected m_nH As Integer
    Protected m_bMachineCreated As Boolean
    Protected m_strXPath As String
    Protected m_strFixedValue As String
    Protected m_strWebDescription As String

#End Region

#Region "Base Class Control Management"

    Public Function GetCaptionVSpace(ByVal xprefs As DrawingPrefs) As Integer
        ' Height reserved above the frame for a caption, at 26 units per font size unit, so a
        ' FontSize of 10 gives 260 and 8.5 gives 221 after CInt rounding.
        ' InstantiateManagedObjects uses the same factor inline, so the two must change together.
        Return CInt(26 * xprefs.FontSize)
    End Function

    Public Function GetPDFSafeName() As String
        ' Replaces each character outside A-Z, a-z, 0-9 and underscore with an underscore and
        ' keeps the length, so "First Name-2" becomes "First_Name_2". Different names can give the
        ' same result, for example "a b" and "a-b".
        Return Regex.Replace(m_strName, "[^A-Za-z0-9_]", "_")
    End Function

    Public Function GetPDFSafeFont(ByVal strFont As String) As String
        Dim strFontSafe As String

        ' Case-sensitive substring tests are checked in order and the first match wins, so "Arial
        ' Black" maps to Helvetica and "Times New Roman" maps to Times-Roman. "Times" without
        ' "Roman", lowercase "arial" and any unknown face all fall through to Courier.
        If ((strFont.IndexOf("Courier") > -1)) Then
            strFontSafe = "Courier"
        ElseIf ((strFont.IndexOf("Arial") > -1)) Then
            strFontSafe = "Helvetica"
        ElseIf ((strFont.IndexOf("Helvetica") > -1)) Then
            strFontSafe = "Helvetica"
        ElseIf ((strFont.IndexOf("Tahoma") > -1)) Then
            strFontSafe = "Helvetica"
        ElseIf ((strFont.IndexOf("Times") > -1) And (strFont.IndexOf("Roman") > -1)) Then
            strFontSafe = "Times-Roman"
        Else
            strFontSafe = "Courier"
        End If
        Return strFontSafe
    End Function

    'Serialize excludes the parent form control, so
    'you must call SetForm yourself after deserialize
    Public Function Serialize(ByVal xbf As BinaryFormatter) As Byte()
        Dim ms As New MemoryStream
        Dim xform As MFForm

        ' BinaryFormatter walks the whole object graph, so clearing the form field keeps the form
        ' out of the bytes. Restoring it afterwards leaves this object as it was, while the
        ' deserialized copy has no form.
        xform = m_xForm
        m_xForm = Nothing 'avoid infinite recursion
        xbf.Serialize(ms, Me)
        m_xForm = xform
        Return ms.ToArray

    End Function

    Public Sub InstantiateManagedObjects(ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, ByVal l As Long, ByVal t As Long, ByVal r As Long, ByVal b As Long, ByVal bCaption As Boolean, ByVal xprefs As DrawingPrefs, Optional ByVal bPrintable As Boolean = False, Optional ByVal bLockAgainstStyle As Boolean = True, Optional ByVal cColor As UInteger = 9639167UI)

        Dim s As POLARDRAW20Lib.Shape
        Dim xT As POLARDRAW20Lib.Shape
        Dim xTF As POLARDRAW20Lib.Font
        Dim cColorFont As Color = Color.FromArgb(xprefs.FontColorInt)

        ' Deletes every shape on the active page first, so the surface holds only the shapes this
        ' call adds.
        xpd.ActivePage.Shapes.Delete()

        ' With a caption, the frame's top moves down by the caption space. For example, t = 100
        ' with FontSize 10 becomes 360, and the caption box then spans from 100 to 361 above it.
        If bCaption And (m_strCaption <> "") Then
            t = t + CInt(26 * xprefs.FontSize)
        End If

        ' The frame is unfilled, drawn in cColor, marked managed and locked against rotation;
        ' style locking and printability follow the optional arguments.
        s = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polShapeRectangle, l, t, r, b)
        s.IsFilled = False
        s.Line.Color = cColor
        s.Managed = True
        s.Printable = bPrintable
        s.Lock.AgainstRotation = True
        s.Lock.AgainstStyle = bLockAgainstStyle
        s.AddToSelection()

        If bCaption And (m_strCaption <> "") Then
            'add the caption TextBlock
            xT = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polShapeTextRectangle, l, t - CInt(26 * xprefs.FontSize), l + 1, t + 1)

            'Use the .Plain property, rather than .Text, because the Caption
            'has to be text only.  (Text("blah") sets your font to black).
            'Important: DO NOT change the below line back to .Text.  It does not work.  It only sets the first letter, and 
            'sets the rest of the text as part of the font, which renders the Font object useless.
            xT.Text.Plain = m_strCaption
            ' The caption box is locked against resize, and its font takes typeface, size, bold
            ' and italic from the prefs, reading the last two as bit flags of FontStyle.
            xT.Lock.AgainstResize = True

            xTF = xT.Text.Font
            xTF.Name = xprefs.FontTypeface
            If (xprefs.FontStyle And Drawing.FontStyle.Bold) <> 0 Then xTF.Bold = True Else xTF.Bold = False
            If (xprefs.FontStyle And Drawing.FontStyle.Italic) <> 0 Then xTF.Italic = True Else xTF.Italic = False
            xTF.Strikethrough = False 'FontStyle.Strikeout, not enum in PD20 lib
            xTF.Size = xprefs.FontSize
            xTF = Nothing

            xT.SimpleTextFormat = True
            ' ToOle gives the OLE color integer that the drawing library expects, converted to an
            ' unsigned value for its Color property.
            xT.Line.Color = Convert.ToUInt32(ColorTranslator.ToOle(cColorFont))
            ' Line width in prefs is in points and is scaled by TwipsPerPoint into the twips the
            ' library uses.
            xT.Line.Width = CInt(xprefs.LineWidth * TwipsPerPoint) 'in twips
            xT.AddToSelection()

        End If

    End Sub

    Public Sub WriteCommonXML(ByVal xfile As XmlTextWriter, Optional ByVal x As Single = 0.0, Optional ByVal y As Single = 0.0, Optional ByVal width As Single = 0.0, Optional ByVal height As Single = 0.0, Optional ByVal SkipRowColumn As Boolean = False)

        ' Geometry comes from the arguments, not from the X, Y, W and H properties, so the caller
        ' decides the units and values written. Each number is formatted with the "0.00" pattern.
        xfile.WriteStartElement("GEOMETRY")
        If Not SkipRowColumn Then
            xfile.WriteAttributeString("ROW", Row.ToString)
            xfile.WriteAttributeString("ROWHEIGHT", RowHeight.ToString)
            xfile.WriteAttributeString("COLUMN", Column.ToString)
            xfile.WriteAttributeString("COLUMNWIDTH", ColumnWidth.ToString)
        End If
        xfile.WriteAttributeString("X", Culture.SingleToString(x, "0.00"))
        xfile.WriteAttributeString("Y", Culture.SingleToString(y, "0.00"))
        xfile.WriteAttributeString("WIDTH", Culture.SingleToString(width, "0.00"))
        xfile.WriteAttributeString("HEIGHT", Culture.SingleToString(height, "0.00"))
        xfile.WriteEndElement() 'geometry

        Dim strPrefixToWrite As String
        strPrefixToWrite = m_strPrefill.Replace(PrefillDelimiter, "")
        ' A DATA element with ENTRY_MODE PRELOAD is written only when the prefill is non-empty
        ' after the delimiter is removed, so the default prefill writes nothing.
        If strPrefixToWrite <> "" Then
            xfile.WriteStartElement("DATA")
            xfile.WriteAttributeString("ENTRY_MODE", "PRELOAD")
            xfile.WriteString(strPrefixToWrite)
            xfile.WriteEndElement()
        End If

        Dim ii As Integer
        For ii = 0 To m_aryDatapaths.Count - 1
            ' Items are ArrayList entries of type Object, so WriteXML is found by late binding at
            ' run time, and an item without it fails here. Datapaths, rules and feedback are
            ' written in that order, each in list order.
            m_aryDatapaths(ii).WriteXML(xfile)
        Next

        For ii = 0 To m_aryBusinessRules.Count - 1
            m_aryBusinessRules(ii).WriteXML(xfile)
        Next

        For ii = 0 To m_aryFeedback.Count - 1
            m_aryFeedback(ii).WriteXML(xfile)
        Next

    End Sub

    ''' <summary>
    ''' The base version adds no fields and reports success; controls that appear in PDF output
    ''' override it.
    ''' </summary>
    Public Overridable Function BuildPDFForm(ByRef xfields As AFORMAUTLib.Fields, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, ByVal pagenum As Integer, ByVal xprefs As DrawingPrefs) As Boolean
        'Default version, ignores us
        Return True
    End Function

    Public Function GetBoundingBox(ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw) As Rectangle

        ' Finds the drawn shape by the stored ShapeID, so ShapeID must match a shape on the active
        ' page.
        Dim xs As POLARDRAW20Lib.Shape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)
        Dim r As New Rectangle

        ' Math.Min and Math.Abs give a correct rectangle even when a shape's corners are reversed;
        ' for example, Left 200 and Right 50 gives X 50.
        r.X = Math.Min(xs.Left, xs.Right)
        r.Y = Math.Min(xs.Top, xs.Bottom)
        r.Width = Math.Abs(xs.Width)
        r.Height = Math.Abs(xs.Height)
        Return r

    End Function

    ''' <summary>
    '''     Converts the business rules of this shape to 5.x business rules
    ''' </summary>
    Public Sub ConvertBizRules4xTo5xScripts(ByVal aScript As MFScript)

        Dim brl As New ArrayList

        ' Each rule becomes a spec that takes its expression, name, fields and flags, and stores
        ' its type as the enum member name, for example "Validation".
        For Each rule As MFBusinessRule In BusinessRules

            Dim brs As New TalroVel.MiForms.BizRules.BusinessRuleSpec()
            brs.Expression = rule.Expression
            brs.Name = rule.Name
            If rule.Feedback.Count > 0 Then
                Dim Feedback As MFFeedback = rule.Feedback(0)
                brs.Description = Feedback.Text
            End If
            ' VB string equality treats Nothing as "", so the rule's own description is used
            ' whether the first feedback text is empty or missing.
            If brs.Description = "" Then
                brs.Description = rule.Description
            End If

            brs.IsNonCritical = rule.NonCritical
            brs.ResultField = rule.ResultField
            brs.SourceField = rule.SourceField
            brs.Type = [Enum].GetName(GetType(MFBusinessRule.BusinessRuleType), rule.Type)

            ' Action is semi-supported. We use it to control behavior of a control.
            If rule.Type = MFBusinessRule.BusinessRuleType.Validation Then
                brl.Add(brs)
            End If
            If rule.Type = MFBusinessRule.BusinessRuleType.Assignment Then
                brl.Add(brs)
            End If
            If rule.Type = MFBusinessRule.BusinessRuleType.TextAssignment Then
                brl.Add(brs)
            End If
            If rule.Type = MFBusinessRule.BusinessRuleType.Action Then
                brl.Add(brs)
            End If

        Next

        ' All kept rules go into one script attached to this control's AfterSetData handler. Any
        ' exception is logged and not rethrown, so on failure no handler is added and the caller
        ' continues.
        If brl.Count > 0 Then

            ' Create a single script from all business rules which is
            ' added after SetData().
            Try
                Dim s As New Text.StringBuilder
                Dim c As New TalroVel.MiForms.BizRules.BizRuleToVbScriptConverter()
                c.AppendControlAfterSetDataScript(s, brl)
                aScript.AppendControlEventHandler(Me, "AfterSetData", s.ToString())
            Catch ex As Exception
                LogLine(ex.Message)
            End Try


        End If

    End Sub


    ''' <summary>
    '''     Builds auto script code for the control with the defined
    '''     properties.
    ''' </summary>
    Public Overridable Function BuildAutoScript() As String
        ' Overridable so subclasses can add their own script. The base version emits one line only
        ' when Required is set; for Name "Age" that line is Me.FormControlRequired(_Age,
        ' (_Age.Value <> "")), indented seven spaces and ending in CRLF. Otherwise it returns an
        ' empty string.
        Dim s As New Text.StringBuilder

        If Me.Required Then
            s.Append("       Me.FormControlRequired(_" & Me.m_strName & ", (_" & Me.m_strName & ".Value <> """"))" & vbCrLf)
        End If

        Return s.ToString()
    End Function

#End Region

End Class
