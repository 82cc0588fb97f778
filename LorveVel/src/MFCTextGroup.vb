' Defines a form control drawn as a grid of single-character boxes laid out from a character
' template, and outputs it as designer shapes, a PDF text field, XML and script text. The Template
' setter parses the template into m_aryCharSpecs. Layout, the expanded template text, the numeric,
' date and template checks, the per-box XML and the PDF character limit all read that list rather
' than the raw string. InstantiateManagedObjects draws one cell per spec and groups the result.
' ReInstantiateManagedObjects first copies line, fill, shadow and font styling from the existing
' group so the rebuilt group keeps it. WriteXML writes one group element and then one CTEXT
' element per non-literal spec, with the prefill split across boxes by FormatPrefill and
' GetBoxPrefill.
Imports System.Text
Imports System.Drawing.Text
Imports System.Xml
Imports System.Text.RegularExpressions
Imports TalroVel.MiForms

<Serializable()> Public Class MFCTextGroup
    Inherits MFFormControl

    ''' <summary>
    ''' Shape drawn in each non-literal cell. Rectangle, RoundedRectangle and Ellipses are closed
    ''' shapes inset within the cell. CombLower marks only the bottom of the cell, and
    ''' CombLowerUpper also marks the top.
    ''' </summary>
    Enum StyleType
        Rectangle
        RoundedRectangle
        CombLower
        CombLowerUpper
        Ellipses
    End Enum

    ''' <summary>
    ''' Entry hint for the field, written to XML as LEXICON through LexiconToString. Custom also
    ''' writes the CustomLexicon text as CUSTOM_LEXICON.
    ''' </summary>
    Enum CTextFieldLexicon
        None
        City
        Country
        DateLex
        Email
        FirstName
        Free
        LastName
        Math
        Nationality
        Number
        PhoneNumber
        Price
        Time
        URL
        USState
        USStateAbbreviation
        Zipcode
        Custom
        Text
    End Enum

    ''' <summary>
    ''' Backing field for both Style (exposed as Integer) and StyleEx (exposed as the enum), so
    ''' either property changes the drawing style.
    ''' </summary>
    Private m_nStyle As StyleType = StyleType.Rectangle
    ''' <summary>
    ''' Width and height of one cell in drawing units. Each row advances by m_fSizeY and each column
    ''' by m_fSizeX, both in layout and in the XML geometry.
    ''' </summary>
    Private m_fSizeX As Single
    Private m_fSizeY As Single
    ''' <summary>
    ''' Margin taken off every side of a cell before its target shape is drawn. It also shrinks the
    ''' literal font height, which is 85% of m_fSizeY minus twice this value.
    ''' </summary>
    Private m_fInset As Single
    ''' <summary>
    ''' Comb mark height is this percentage of the inner cell height. For example, a 300-unit cell
    ''' with a 30-unit inset at 20% gives (300 - 60) * 20 / 100 = 48.
    ''' </summary>
    Private m_fCombPercent As Single = 20           '% of target height
    ''' <summary>
    ''' Cell height and inset from the last InstantiateManagedObjects run. A rebuild compares them
    ''' with the current values to decide whether a restored literal font must be resized.
    ''' </summary>
    Private m_fOldSizeY As Single
    Private m_fOldInset As Single

    Private m_strTemplate As String = ""
    ''' <summary>
    ''' One CharSpec per template position, literal characters included. It is replaced as a whole
    ''' whenever Template is assigned, so it always matches m_strTemplate.
    ''' </summary>
    Private m_aryCharSpecs As New ArrayList()     'Base 0,element 0 to TemplateLength
    Private m_strDateFormat As String = ""
    Private m_bAllowExtended As Boolean = False 'convert all templates to use extended set
    Private m_bTreatAsNumber As Boolean = False 'right justified with dec places
    Private m_bIncludeTemplateChars As Boolean = False 'can someone enter the template chars?
    Private m_nLexicon As CTextFieldLexicon = CTextFieldLexicon.None
    REM ''''''''''''''''''''''''''''''''''
    REM Custom Lexicon
    REM ''''''''''''''''''''''''''''''''''
    Private m_strCustomLexicon As String = ""
    ''' <summary>
    ''' Styling copied from the first shape named Target* and the first named Template* in the
    ''' previous group. It is reapplied to every new target or literal shape while the matching flag
    ''' below is set.
    ''' </summary>
    Private m_targetLine As LineProp
    Private m_targetFill As FillProp
    Private m_targetShadow As ShadowProp
    Private m_templateFont As FontProp
    Private m_bFoundTarget As Boolean
    Private m_bFoundTemplate As Boolean
    ''' <summary>
    ''' Number of rows the cells wrap onto. Each row holds Ceiling(spec count / m_nRows) cells, so
    ''' the layout and the XML geometry assume at least one row.
    ''' </summary>
    Private m_nRows As Integer = 1
    Private m_fRowGap As Single = 0

    Private m_nWebCalendarMode As Integer = 0       'WEB_CALENDAR_DISPLAY
    Private m_CalendarType As CalendarType = LorveVel.CalendarType.Picker

    ''' <summary>
    ''' Rewrites an old-style template into the current syntax. Bracketed character sets collapse to
    ''' X, and lowercase n, a and x become uppercase.
    ''' </summary>
    Public Shared Function Convert4xTemplate(strTemplate As String) As String
        REM ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        REM If the xBase char is in the [], convert to X, and leave
        REM ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        strTemplate = Regex.Replace(strTemplate, "\[.+?\]", "X")

        REM ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        REM Convert legacy char expressions to Extended char expressions
        REM ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        strTemplate = Regex.Replace(strTemplate, "n", "N")
        strTemplate = Regex.Replace(strTemplate, "a", "A")
        strTemplate = Regex.Replace(strTemplate, "x", "X")

        Return strTemplate
    End Function

    ''' <summary>
    ''' Reassigns Template after the base call. A template stored while no form was attached
    ''' therefore goes through the 4.x conversion once the form reports SystemVersion 4.x.
    ''' </summary>
    Overrides Sub SetForm(xform As MFForm)
        MyBase.SetForm(xform)
        If m_xForm Is Nothing Then Exit Sub
        If m_xForm.SystemVersion = MFForm.SystemVersions.Version4_x Then
            Me.Template = m_strTemplate
        End If
    End Sub

    ''' <summary>
    ''' The setter stores the template, converting it only when the attached form is 4.x, and then
    ''' reparses it. Writing m_strTemplate directly would leave m_aryCharSpecs out of step.
    ''' </summary>
    Property Template As String
        Get
            Template = m_strTemplate
        End Get
        Set(Value As String)
            If Not m_xForm Is Nothing Then
                If m_xForm.SystemVersion = MFForm.SystemVersions.Version4_x Then
                    '
                    'ElroVel 4.x used single chars for matching symbols. 
                    'Convert to 5.0 style
                    '
                    m_strTemplate = Convert4xTemplate(Value)
                Else
                    m_strTemplate = Value
                End If
            Else
                m_strTemplate = Value
            End If
            ' Parses the stored (possibly converted) text, not Value. The spec list therefore
            ' reflects exactly what Template returns.
            m_aryCharSpecs = CharSpec.GetCharSpecs(m_strTemplate)
        End Set
    End Property


    ''' <summary>
    ''' Rebuilds template text from the parsed specs. Legacy formats are written as uppercase
    ''' letters, extended formats as lowercase, and custom sets inside brackets. Consecutive
    ''' literals share one pair of double quotes, so specs N, N, '-', '-', n give NN"--"n.
    ''' </summary>
    ReadOnly Property ExpandedTemplateString As String
        Get
            Dim strTemplate As String = ""
            Dim bInLiteral As Boolean = False
            Dim xchar As CharSpec
            For Each xchar In m_aryCharSpecs
                ' A non-literal spec closes any open quoted run before its own symbol is added.
                If bInLiteral And xchar.CharFmt <> CharSpec.CharFormat.Literal Then
                    strTemplate = strTemplate & Chr(34)
                    bInLiteral = False
                End If
                Select Case xchar.CharFmt
                    Case CharSpec.CharFormat.AlphaLegacy : strTemplate = strTemplate & "A"
                    Case CharSpec.CharFormat.AlphaExt : strTemplate = strTemplate & "a"
                    Case CharSpec.CharFormat.NumLegacy : strTemplate = strTemplate & "N"
                    Case CharSpec.CharFormat.NumExt : strTemplate = strTemplate & "n"
                    Case CharSpec.CharFormat.AlphaNumericLegacy : strTemplate = strTemplate & "X"
                    Case CharSpec.CharFormat.AlphaNumericExt : strTemplate = strTemplate & "x"
                    Case CharSpec.CharFormat.Custom : strTemplate = strTemplate & "[" & xchar.CustomCharSet & "]"
                    Case CharSpec.CharFormat.Literal
                        If Not bInLiteral Then
                            bInLiteral = True
                            strTemplate = strTemplate & Chr(34)
                        End If
                        strTemplate = strTemplate & xchar.Literal
                End Select
            Next
            ' Closes a quoted run that reaches the end of the template. Without this, a template
            ' ending in a literal would have an unbalanced quote.
            If bInLiteral Then strTemplate = strTemplate & Chr(34)
            ExpandedTemplateString = strTemplate
        End Get
    End Property

    ''' <summary>
    ''' Counts every spec, literals included. BuildPDFForm uses it as the PDF character limit.
    ''' </summary>
    ReadOnly Property TemplateLength As Integer
        Get
            TemplateLength = m_aryCharSpecs.Count
        End Get
    End Property

    Property DateFormat As String
        Get
            DateFormat = m_strDateFormat
        End Get
        Set(Value As String)
            m_strDateFormat = Value
        End Set
    End Property

    Property TreatAsNumber As Boolean
        Get
            TreatAsNumber = m_bTreatAsNumber
        End Get
        Set(Value As Boolean)
            m_bTreatAsNumber = Value
        End Set
    End Property

    Property IncludeTemplateChars As Boolean
        Get
            IncludeTemplateChars = m_bIncludeTemplateChars
        End Get
        Set(value As Boolean)
            m_bIncludeTemplateChars = value
        End Set
    End Property

    ''' <summary>
    ''' Integer view of the same style as StyleEx. Any integer is stored without a range check, and
    ''' values outside StyleType match no drawing branch.
    ''' </summary>
    Property Style As Integer
        Get
            Style = m_nStyle
        End Get
        Set(Value As Integer)
            m_nStyle = Value
        End Set
    End Property

    Property StyleEx As StyleType
        Get
            StyleEx = m_nStyle
        End Get
        Set(Value As StyleType)
            m_nStyle = Value
        End Set
    End Property

    Property SizeX As Single
        Get
            SizeX = m_fSizeX
        End Get
        Set(Value As Single)
            m_fSizeX = Value
        End Set
    End Property

    Property SizeY As Single
        Get
            SizeY = m_fSizeY
        End Get
        Set(Value As Single)
            m_fSizeY = Value
        End Set
    End Property

    Property Inset As Single
        Get
            Inset = m_fInset
        End Get
        Set(Value As Single)
            m_fInset = Value
        End Set
    End Property

    Property CombPercent As Single
        Get
            CombPercent = m_fCombPercent
        End Get
        Set(Value As Single)
            m_fCombPercent = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting True rewrites A, N and X to a, n and x in the stored template and reparses it
    ''' through Template. Setting False leaves the template unchanged.
    ''' </summary>
    Property AllowExtended As Boolean
        Get
            AllowExtended = m_bAllowExtended
        End Get
        Set(Value As Boolean)
            Dim strNewTemplate As String
            If Value Then
                strNewTemplate = m_strTemplate
                strNewTemplate = strNewTemplate.Replace("A", "a")
                strNewTemplate = strNewTemplate.Replace("N", "n")
                strNewTemplate = strNewTemplate.Replace("X", "x")
                Me.Template = strNewTemplate
            End If
        End Set
    End Property

    Property Lexicon As CTextFieldLexicon
        Get
            Lexicon = m_nLexicon
        End Get
        Set(Value As CTextFieldLexicon)
            m_nLexicon = Value
        End Set
    End Property

    ''' <summary>
    ''' Read by both InstantiateManagedObjects and WriteXML to wrap cells. The two must agree so
    ''' that the XML box positions match the drawn cells.
    ''' </summary>
    Property Rows As Integer
        Get
            Rows = m_nRows
        End Get
        Set(Value As Integer)
            m_nRows = Value
        End Set
    End Property

    Property RowGap As Single
        Get
            RowGap = m_fRowGap
        End Get
        Set(Value As Single)
            m_fRowGap = Value
        End Set
    End Property

    ''' <summary>
    ''' WriteXML writes 0 as DISPLAY and 1 as HIDE. Any other value writes no WEBCALENDARMODE
    ''' attribute.
    ''' </summary>
    Property WebCalendarMode As Integer
        Get
            WebCalendarMode = m_nWebCalendarMode
        End Get
        Set(Value As Integer)
            m_nWebCalendarMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the uppercase token written to XML. The names run together without spaces, such as
    ''' FIRSTNAME. None and any value not listed fall through to "NONE".
    ''' </summary>
    Shared Function LexiconToString(xLexicon As CTextFieldLexicon) As String
        Select Case xLexicon
            Case CTextFieldLexicon.City : Return "CITY"
            Case CTextFieldLexicon.Country : Return "COUNTRY"
            Case CTextFieldLexicon.Custom : Return "CUSTOM"
            Case CTextFieldLexicon.DateLex : Return "DATE"
            Case CTextFieldLexicon.Email : Return "EMAIL"
            Case CTextFieldLexicon.FirstName : Return "FIRSTNAME"
            Case CTextFieldLexicon.Free : Return "FREE"
            Case CTextFieldLexicon.LastName : Return "LASTNAME"
            Case CTextFieldLexicon.Math : Return "MATH"
            Case CTextFieldLexicon.Nationality : Return "NATIONALITY"
            Case CTextFieldLexicon.Number : Return "NUMBER"
            Case CTextFieldLexicon.PhoneNumber : Return "PHONENUMBER"
            Case CTextFieldLexicon.Text : Return "TEXT"
            Case CTextFieldLexicon.Price : Return "PRICE"
            Case CTextFieldLexicon.Time : Return "TIME"
            Case CTextFieldLexicon.URL : Return "URL"
            Case CTextFieldLexicon.USState : Return "USSTATE"
            Case CTextFieldLexicon.USStateAbbreviation : Return "USSTATEABBREVIATION"
            Case CTextFieldLexicon.Zipcode : Return "ZIPCODE"
        End Select
        Return "NONE"
    End Function

    ''' <summary>
    ''' Returns the user-facing name with spaces, such as "First Name". Unlisted values give "None".
    ''' </summary>
    Shared Function LexiconToDisplayString(xLexicon As CTextFieldLexicon) As String
        Select Case xLexicon
            Case CTextFieldLexicon.City : Return "City"
            Case CTextFieldLexicon.Country : Return "Country"
            Case CTextFieldLexicon.Custom : Return "Custom"
            Case CTextFieldLexicon.DateLex : Return "Date"
            Case CTextFieldLexicon.Email : Return "Email"
            Case CTextFieldLexicon.FirstName : Return "First Name"
            Case CTextFieldLexicon.Free : Return "Free"
            Case CTextFieldLexicon.LastName : Return "Last Name"
            Case CTextFieldLexicon.Math : Return "Math"
            Case CTextFieldLexicon.Nationality : Return "Nationality"
            Case CTextFieldLexicon.Number : Return "Number"
            Case CTextFieldLexicon.PhoneNumber : Return "Phone Number"
            Case CTextFieldLexicon.Text : Return "Text"
            Case CTextFieldLexicon.Price : Return "Price"
            Case CTextFieldLexicon.Time : Return "Time"
            Case CTextFieldLexicon.URL : Return "URL"
            Case CTextFieldLexicon.USState : Return "US State"
            Case CTextFieldLexicon.USStateAbbreviation : Return "US State Abbreviation"
            Case CTextFieldLexicon.Zipcode : Return "Zipcode"
        End Select
        Return "None"
    End Function
    ''' <summary>
    ''' Matches case-insensitively against the spaced names, so the output of LexiconToDisplayString
    ''' maps back. An unmatched string reaches End Function with no Return, which yields the enum
    ''' default, None (0). A Nothing argument fails on ToUpper.
    ''' </summary>
    Shared Function StringToLexicon(strLexicon As String) As CTextFieldLexicon
        strLexicon = strLexicon.ToUpper
        Select Case strLexicon
            Case "CITY" : Return CTextFieldLexicon.City
            Case "COUNTRY" : Return CTextFieldLexicon.Country
            Case "CUSTOM" : Return CTextFieldLexicon.Custom
            Case "DATE" : Return CTextFieldLexicon.DateLex
            Case "EMAIL" : Return CTextFieldLexicon.Email
            Case "FIRST NAME" : Return CTextFieldLexicon.FirstName
            Case "FREE" : Return CTextFieldLexicon.Free
            Case "LAST NAME" : Return CTextFieldLexicon.LastName
            Case "MATH" : Return CTextFieldLexicon.Math
            Case "NATIONALITY" : Return CTextFieldLexicon.Nationality
            Case "NONE" : Return CTextFieldLexicon.None
            Case "NUMBER" : Return CTextFieldLexicon.Number
            Case "PHONE NUMBER" : Return CTextFieldLexicon.PhoneNumber
            Case "PRICE" : Return CTextFieldLexicon.Price
            Case "TEXT" : Return CTextFieldLexicon.Text
            Case "TIME" : Return CTextFieldLexicon.Time
            Case "URL" : Return CTextFieldLexicon.URL
            Case "US STATE" : Return CTextFieldLexicon.USState
            Case "US STATE ABBREVIATION" : Return CTextFieldLexicon.USStateAbbreviation
            Case "ZIPCODE" : Return CTextFieldLexicon.Zipcode
        End Select
    End Function

    ReadOnly Property LexiconString As String
        Get
            LexiconString = LexiconToString(m_nLexicon)
        End Get
    End Property

    Property CustomLexicon As String
        Get
            CustomLexicon = m_strCustomLexicon
        End Get
        Set(Value As String)
            m_strCustomLexicon = Value
        End Set
    End Property

    Property CalendarType As CalendarType
        Get
            Return m_CalendarType
        End Get
        Set(value As CalendarType)
            m_CalendarType = value
        End Set
    End Property
    ''' <summary>
    ''' Fixes the identity this control reports: its shape type, the runtime type name "CTextField",
    ''' and icon 0.
    ''' </summary>
    Public Sub New()
        m_shapeType = MFForm.ShapeType.CTextGroup
        m_strRuntimeTypeName = "CTextField"
        m_nIconIndex = 0
    End Sub
    ''' <summary>
    ''' Rebuilds the group in place. It expects the existing group to be the only selected shape,
    ''' ungroups it, copies styling from its parts, clears the page and draws again at the same
    ''' position without a caption.
    ''' </summary>
    Sub ReInstantiateManagedObjects(ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, ByRef xg As System.Drawing.Graphics, ByRef xshape As POLARDRAW20Lib.Shape, ByVal xprefs As DrawingPrefs)
        Dim xgtarget As POLARDRAW20Lib.Shape
        Dim i As Integer
        Dim xstring As String
        Dim nshapecount As Integer
        ' Position is read before anything is ungrouped or deleted. The shape passed in is removed
        ' later, and the rebuild still needs its coordinates.
        Dim x As Integer = xshape.Left
        Dim y As Integer = xshape.Top
        nshapecount = xpd.ActivePage.Selection.ShapeRange.Count
        '
        ' if not 1, we have delete target before. punt
        '
        If nshapecount <> 1 Then
            InstantiateManagedObjects(xpd, xg, xshape.Left, xshape.Top, False, xprefs)
            Exit Sub
        End If
        xgtarget = xpd.ActivePage.Selection.ShapeRange.Item(1)

        xgtarget.Ungroupable = False

        ' After ungrouping, the selection holds the individual cell shapes, so the loop below
        ' walks the parts rather than the group.
        xgtarget.Ungroup(True)
        nshapecount = xpd.ActivePage.Selection.ShapeRange.Count
        m_bFoundTarget = False
        m_bFoundTemplate = False
        For i = 1 To nshapecount
            xgtarget = xpd.ActivePage.Selection.ShapeRange.Item(i)
            xstring = xgtarget.Name
            ' Only the first Target* and the first Template* shape supply styling. The loop stops
            ' as soon as both are found, and later shapes are ignored.
            If xstring.StartsWith("Target") And Not m_bFoundTarget Then
                SaveLine(xgtarget, m_targetLine)
                SaveFill(xgtarget, m_targetFill)
                SaveShadow(xgtarget, m_targetShadow)
                m_bFoundTarget = True
            ElseIf xstring.StartsWith("Template") And Not m_bFoundTemplate Then
                SaveFont(xgtarget, m_templateFont)
                m_bFoundTemplate = True
            End If
            If m_bFoundTarget And m_bFoundTemplate Then Exit For
        Next
        ' Every shape on the active page is deleted, not only this group's parts.
        ' InstantiateManagedObjects also clears the page before drawing.
        xpd.ActivePage.Shapes.Delete()
        InstantiateManagedObjects(xpd, xg, x, y, False, xprefs)

    End Sub

    ''' <summary>
    ''' Clears the page and draws one cell per spec, row by row. Literals become centred text and
    ''' other specs become target shapes in the current style. A non-printing bounding rectangle is
    ''' added behind them, everything selected is grouped, and an optional caption goes above.
    ''' </summary>
    Sub InstantiateManagedObjects(ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, ByRef xg As System.Drawing.Graphics, ByVal x As Long, ByVal y As Long, ByVal bCaption As Boolean, ByVal xprefs As DrawingPrefs)

        Dim ngroupcomponentcount As Integer
        Dim nboxcount As Integer
        Dim xgpd As POLARDRAW20Lib.Shape = Nothing
        Dim rngraphicsbounds As Rectangle
        Dim xstring As String
        Dim xgvar As POLARDRAW20Lib.Shape
        Dim lncaptiony As Long
        Dim fx, fy, fcharwidth As Single
        Dim xcolor As Color
        Dim xgfont As Font
        Dim xsf As StringFormat

        xg.PageUnit = GraphicsUnit.Point
        xg.TextRenderingHint = TextRenderingHint.AntiAlias
        ' Uses a clone of the typographic format plus MeasureTrailingSpaces so a literal space has
        ' a real width for centring. The clone is owned here and disposed at the end.
        xsf = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
        xsf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        ' The font used for measuring and sizing literals is 85% of the inner cell height
        ' converted to points. The same size is given to literal text shapes that take their font
        ' from the preferences.
        xgfont = New Font("Arial", (m_fSizeY - (m_fInset * 2)) / TwipsPerPoint * 0.85)

        xpd.ActivePage.Shapes.Delete()

        ngroupcomponentcount = 0
        ' When a caption is drawn, the grid moves down by the caption space. The caption itself is
        ' placed above the shifted y, which is saved in lncaptiony.
        If bCaption And m_strCaption <> "" Then y = y + GetCaptionVSpace(xprefs)
        rngraphicsbounds.X = x
        rngraphicsbounds.Y = y

        ' Total grid height is the rows plus the gaps between them. For example, 2 rows of 300
        ' with a gap of 50 give 300 * 2 + 50 = 650.
        rngraphicsbounds.Height = m_fSizeY * m_nRows + m_fRowGap * (m_nRows - 1)

        lncaptiony = y
        nboxcount = 0
        ' Starts one cell to the left, so the first pass, which adds m_fSizeX, lands exactly on x.
        fx = x - m_fSizeX           'increment for each pass
        fy = y
        For Each xchar As CharSpec In m_aryCharSpecs
            ' Wraps once a row holds Ceiling(count / rows) cells. With 7 specs and 2 rows that is
            ' 4: specs 1 to 4 sit at x to x + 3 * m_fSizeX, and spec 5 resets to x one row height
            ' plus gap lower. The counter restarts at 1 because that spec already occupies the
            ' first cell.
            If nboxcount = Math.Ceiling(m_aryCharSpecs.Count / m_nRows) Then
                nboxcount = 1
                fx = x
                fy = fy + m_fSizeY
                fy = fy + m_fRowGap
            Else
                nboxcount = nboxcount + 1
                fx = fx + m_fSizeX
            End If
            If xchar.CharFmt = CharSpec.CharFormat.Literal Then
                Dim nx As Single = fx
                Dim strName As String = "Template" & ngroupcomponentcount
                ' The width is scaled by TwipsPerPoint, the inverse of the division used for the font size, so it
                ' compares with m_fSizeX. The next line centres the literal in its cell.
                fcharwidth = xg.MeasureString(xchar.Literal.ToString(), xgfont, 65536, xsf).Width * TwipsPerPoint
                nx = nx + (m_fSizeX - fcharwidth) / 2
                xgpd = xpd.ActivePage.Shapes.AddText(xchar.Literal, nx, fy + m_fInset)
                xgpd.Name = strName

                ' After a rebuild, literals keep the harvested font. The size is recomputed only
                ' if the cell height or inset changed since the last build, so a user-set font
                ' size survives when the cell geometry has not changed.
                If m_bFoundTemplate Then
                    RestoreFont(m_templateFont, xgpd)
                    If Not (m_fOldSizeY = m_fSizeY And m_fOldInset = m_fInset) Then
                        xgpd.Text.Font.Size = xgfont.SizeInPoints
                    End If
                Else
                    With xgpd.Text.Font
                        .Name = xprefs.CTFontTypeface
                        If (xprefs.CTFontStyle And FontStyle.Bold) <> 0 Then
                            .Bold = True
                        Else
                            .Bold = False
                        End If
                        If (xprefs.CTFontStyle And FontStyle.Italic) <> 0 Then
                            .Italic = True
                        Else
                            .Italic = False
                        End If
                        .Strikethrough = False

                        .Size = xgfont.SizeInPoints
                    End With
                    ' Without harvested styling, literal colour comes from the preferences and is
                    ' applied as the text shape's fill colour, converted to an OLE colour value.
                    xcolor = Color.FromArgb(xprefs.CTFontColorInt)
                    xgpd.Fill.Color = Convert.ToUInt32(ColorTranslator.ToOle(xcolor))
                End If
                xgpd.SimpleTextFormat = True
                xgpd.Lock.AgainstResize = True
                xgpd.Lock.AgainstRotation = True
                xgpd.Lock.AgainstTextChange = True
                xgpd.AddToSelection()
            Else
                xstring = "Target" & ngroupcomponentcount
                xcolor = Color.FromArgb(xprefs.CTLineColorInt)
                ' All three closed styles use the same inset box, from (fx + inset, fy + inset) to
                ' (fx + m_fSizeX - inset, fy + m_fSizeY - inset), and differ only in shape type.
                Select Case m_nStyle
                    Case StyleType.Rectangle, StyleType.RoundedRectangle, StyleType.Ellipses
                        Select Case m_nStyle
                            Case StyleType.Rectangle
                                xgpd = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polShapeRectangle, fx + m_fInset, fy + m_fInset, fx + m_fSizeX - m_fInset, fy + m_fSizeY - m_fInset)
                            Case StyleType.RoundedRectangle
                                xgpd = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polShapeRoundedRectangle, fx + m_fInset, fy + m_fInset, fx + m_fSizeX - m_fInset, fy + m_fSizeY - m_fInset)
                            Case StyleType.Ellipses
                                xgpd = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polShapeEllipse, fx + m_fInset, fy + m_fInset, fx + m_fSizeX - m_fInset, fy + m_fSizeY - m_fInset)
                        End Select
                        xgpd.Name = xstring
                        If m_bFoundTarget Then
                            RestoreLine(m_targetLine, xgpd)
                            RestoreFill(m_targetFill, xgpd)
                            RestoreShadow(m_targetShadow, xgpd)
                        Else
                            'Note: If you want target to be non-printable, use xgpd.PrintableEx = polExPrintableKeep
                            xgpd.Line.Width = xprefs.CTLineWidth * TwipsPerPoint
                            xgpd.Line.Color = Convert.ToUInt32(ColorTranslator.ToOle(xcolor))
                            xgpd.IsFilled = False
                        End If
                        xgpd.Lock.AgainstResize = True
                        xgpd.Lock.AgainstRotation = True
                        xgpd.Lock.AgainstTextChange = True
                        xgpd.AddToSelection()
                    Case StyleType.CombLower, StyleType.CombLowerUpper
                        Dim l As Integer
                        Dim arypoints() As Integer
                        Dim arytypes() As Integer

                        ' Comb height is truncated to an integer. When it rounds to 0 or less, a
                        ' plain line along the inner bottom edge is drawn instead of a polygon.
                        l = CInt((m_fSizeY - m_fInset * 2) * m_fCombPercent / 100)
                        If l > 0 Then
                            arypoints = {0, 0, 65535, 65535}
                            arytypes = {0, 65535, 65535, 0}
                            xgpd = xpd.ActivePage.Shapes.AddPolygon(fx + m_fInset, fy + m_fSizeY - m_fInset - l, fx + m_fSizeX - m_fInset, fy + m_fSizeY - m_fInset, arypoints, arytypes, False)
                        Else
                            xgpd = xpd.ActivePage.Shapes.AddLine(fx + m_fInset, fy + m_fSizeY - m_fInset, fx + m_fSizeX - m_fInset, fy + m_fSizeY - m_fInset)
                        End If
                        xgpd.Name = xstring
                        xgpd.Lock.AgainstResize = True
                        xgpd.Lock.AgainstRotation = True
                        xgpd.Lock.AgainstTextChange = True
                        If m_bFoundTarget Then
                            RestoreLine(m_targetLine, xgpd)
                            RestoreFill(m_targetFill, xgpd)
                            RestoreShadow(m_targetShadow, xgpd)
                        Else
                            'Note: If you want target to be non-printable, use xgpd.PrintableEx = polExPrintableKeep
                            xgpd.Line.Width = xprefs.CTLineWidth * TwipsPerPoint
                            xgpd.Line.Color = Convert.ToUInt32(ColorTranslator.ToOle(xcolor))
                            xgpd.IsFilled = False
                        End If
                        xgpd.AddToSelection()
                        ' CombLowerUpper adds a second mark spanning the top l units of the inner
                        ' cell, or a line along the inner top edge when l is not positive. It is
                        ' styled the same way as the bottom mark.
                        If m_nStyle = StyleType.CombLowerUpper Then
                            Dim aryPoints2() As Integer
                            Dim aryTypes2() As Integer
                            If l > 0 Then
                                aryPoints2 = {0, 0, 65535, 65535}
                                aryTypes2 = {65535, 0, 0, 65535}
                                xgpd = xpd.ActivePage.Shapes.AddPolygon(fx + m_fInset, fy + m_fInset, fx + m_fSizeX - m_fInset, fy + m_fInset + l, aryPoints2, aryTypes2, False)
                            Else
                                xgpd = xpd.ActivePage.Shapes.AddLine(fx + m_fInset, fy + m_fInset, fx + m_fSizeX - m_fInset, fy + m_fInset)
                            End If
                            xgpd.Lock.AgainstResize = True
                            xgpd.Lock.AgainstRotation = True
                            xgpd.Lock.AgainstTextChange = True
                            If m_bFoundTarget Then
                                RestoreLine(m_targetLine, xgpd)
                                RestoreFill(m_targetFill, xgpd)
                                RestoreShadow(m_targetShadow, xgpd)
                            Else
                                'Note: If you want target to be non-printable, use xgpd.PrintableEx = polExPrintableKeep
                                xgpd.Line.Width = xprefs.CTLineWidth * TwipsPerPoint
                                xgpd.Line.Color = Convert.ToUInt32(ColorTranslator.ToOle(xcolor))
                                xgpd.IsFilled = False
                            End If
                            xgpd.AddToSelection()
                        End If
                End Select

            End If
            ngroupcomponentcount = ngroupcomponentcount + 1
        Next
        ' Disposes the Graphics passed in by the caller, so the caller must not use it after this
        ' call. The measuring font and the string format are disposed as well.
        xg.Dispose()
        xgfont.Dispose()
        xsf.Dispose()
        ' By this point ngroupcomponentcount equals the spec count, so the width is m_fSizeX times
        ' the cells per row. For example, 7 specs over 2 rows give 4 * m_fSizeX.
        rngraphicsbounds.Width = m_fSizeX * Math.Ceiling(CDbl(ngroupcomponentcount) / m_nRows)
        ' If adding the rectangle throws, the exception is logged and xgpd still refers to the
        ' last cell shape, so the locking below applies to that shape.
        Try
            'does not have to print, just selectable
            xgpd = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polShapeRectangle, rngraphicsbounds.Left, rngraphicsbounds.Top, rngraphicsbounds.Right, rngraphicsbounds.Bottom)
        Catch ex As Exception
            DumpException(ex)
        End Try
        xgpd.Lock.AgainstResize = True
        xgpd.Lock.AgainstRotation = True
        xgpd.IsFilled = False       'punches holes 
        xgpd.Printable = False
        xgpd.Line.Color = Convert.ToUInt32(ColorTranslator.ToOle(NonPrintableColor))
        xgpd.Lock.AgainstStyle = True
        ' The bounding rectangle is sent behind the cells so it does not overlap the targets and
        ' literals it encloses.
        xgpd.ZOrder(POLARDRAW20Lib.polZOrderCmd.polZOrderSendToBack)      'in case someone corrupts it
        xgpd.AddToSelection()

        ' Groups everything added to the selection above, meaning every cell shape and the
        ' bounding rectangle, into one managed shape.
        xgpd = xpd.ActivePage.Selection.ShapeRange.Group
        xgpd.Ungroupable = True     ' standard is to not want to ungroup complex objects in design mode
        xgpd.Lock.AgainstRotation = True
        xgpd.Managed = True

        ' The caption is added to the selection outside the group. It therefore stays a separate
        ' shape next to the group rather than part of it.
        If bCaption And m_strCaption <> "" Then
            xgvar = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polShapeText, x, lncaptiony - 26 * xprefs.FontSize, x + 1, lncaptiony + 1)
            xgvar.Lock.AgainstResize = True
            xgvar.Text.Plain = m_strCaption
            With xgvar.Text.Font
                .Name = xprefs.FontTypeface
                If (xprefs.FontStyle And FontStyle.Bold) <> 0 Then
                    .Bold = True
                Else
                    .Bold = False
                End If
                If (xprefs.FontStyle And FontStyle.Italic) <> 0 Then
                    .Italic = True
                Else
                    .Italic = False
                End If
                .Strikethrough = False

                .Size = xprefs.FontSize
            End With
            xgvar.SimpleTextFormat = True
            xcolor = Color.FromArgb(xprefs.FontColorInt)
            xgvar.Line.Color = Convert.ToUInt32(ColorTranslator.ToOle(xcolor))
            xgvar.AddToSelection()      'Caption
        End If

        xgpd.AddToSelection()      'Group
        ' Records the geometry used for this build. The next rebuild compares against these values
        ' in the literal-font branch.
        m_fOldSizeY = m_fSizeY
        m_fOldInset = m_fInset
    End Sub


    ''' <summary>
    ''' Adds one PDF text field covering the group's bounds. The field is limited to the template
    ''' length and uses the preference font.
    ''' </summary>
    Overrides Function BuildPDFForm(ByRef xfields As AFORMAUTLib.Fields, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, ByVal pagenum As Integer, ByVal xprefs As DrawingPrefs) As Boolean
        Dim xgpd As POLARDRAW20Lib.Shape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)
        ' Min over left/right and top/bottom makes the bounds independent of how the shape was
        ' drawn. Implicit conversion to Integer rounds to whole points.
        Dim nleft As Integer = Math.Min(xgpd.Left, xgpd.Right) / TwipsPerPoint
        Dim ntop As Integer
        Dim nwidth As Integer
        Dim nheight As Integer
        Dim xfield As AFORMAUTLib.Field
        ' PDF y grows upward, so the page's vertical extent is taken from Width when the page is
        ' landscape and from Height otherwise.
        If xpd.ActivePage.Landscape Then
            ' PDF y grows upward, so top is measured down from the page height, which is taken
            ' from Width in landscape. Shape units are divided by TwipsPerPoint throughout.
            ntop = (xpd.ActivePage.Width - Math.Min(xgpd.Top, xgpd.Bottom)) / TwipsPerPoint
        Else
            ntop = (xpd.ActivePage.Height - Math.Min(xgpd.Top, xgpd.Bottom)) / TwipsPerPoint
        End If
        nwidth = (Math.Abs(xgpd.Width) / TwipsPerPoint)
        nheight = (Math.Abs(xgpd.Height) / TwipsPerPoint)


        ' The rectangle is given as left, top, right, bottom, where the bottom is ntop - nheight
        ' because y increases upward.
        xfield = xfields.Add(GetPDFSafeName(), "text", pagenum, nleft, ntop, nleft + nwidth, ntop - nheight)


        xfield.CharLimit = Me.TemplateLength
        xfield.TextFont = GetPDFSafeFont(xprefs.FontTypeface)
        xfield.TextSize = xprefs.FontSize
        BuildPDFForm = True
    End Function


    ''' <summary>
    ''' Tests whether the specs could hold a plain decimal number and reports how many digits follow
    ''' the "." literal. When it returns False, nDecPlaces keeps whatever was counted before the
    ''' rejecting spec.
    ''' </summary>
    Function IsPotentiallyNumeric(ByRef nDecPlaces As Integer, Optional ByRef xary As ArrayList = Nothing) As Boolean
        Dim wasDP As Boolean = False
        nDecPlaces = 0
        ' xary is ByRef, so if a caller passes a variable that holds Nothing, that variable is
        ' left pointing at this control's own spec list.
        If xary Is Nothing Then xary = m_aryCharSpecs   'this is for loading xml prior to it being set by template
        Dim cnt As Integer = 0
        For Each xchar As CharSpec In xary
            ' True only when every spec is numeric or a negative sign, plus at most one literal
            ' equal to the "." decimal symbol. nDecPlaces counts the numeric
            ' specs after it, so NNN.NN gives 2. An empty template returns True with 0.
            If xchar.IsNumericOrNegativeSign Then
                If wasDP Then nDecPlaces = nDecPlaces + 1
            ElseIf xchar.CharFmt = CharSpec.CharFormat.Literal And xchar.Literal = "." Then
                If wasDP Then
                    Return False
                Else
                    wasDP = True
                End If
            Else
                Return False
            End If
            cnt = cnt + 1
        Next
        Return True
    End Function

    ''' <summary>
    ''' True when every non-literal spec is numeric and every literal is a space, comma, slash,
    ''' hyphen, dot or colon. NN/NN/NNNN passes, NN-AA fails, and an empty list passes.
    ''' </summary>
    Function IsPotentiallyDateTime(Optional ByRef xary As ArrayList = Nothing) As Boolean
        If xary Is Nothing Then xary = m_aryCharSpecs   'this is for loading xml prior to it being set by template
        For Each xchar As CharSpec In xary
            If xchar.CharFmt = CharSpec.CharFormat.Literal Then
                Select Case xchar.Literal
                    Case " ", ",", "/", "-", ".", ":"
                    Case Else
                        Return False
                End Select
            Else
                If Not xchar.IsNumeric Then Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' An empty spec list returns False.
    ''' </summary>
    Function IsPotentiallyTemplate(Optional ByRef xary As ArrayList = Nothing) As Boolean
        'returns true if template contains a literal

        If xary Is Nothing Then xary = m_aryCharSpecs   'this is for loading xml prior to it being set by template
        For Each xchar As CharSpec In xary
            If xchar.CharFmt = CharSpec.CharFormat.Literal Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Strips delimiters from the prefill. For numeric fields it then forces exactly nDecPlaces
    ''' digits after the first "." and left-pads with spaces to the spec count, so the result lines
    ''' up with the cells from the right.
    ''' </summary>
    Private Function FormatPrefill(nDecPlaces As Integer) As String
        Dim i As Integer

        Dim xstring As String = m_strPrefill.Replace(PrefillDelimiter, "")
        If xstring = "" Then
            FormatPrefill = xstring
            Exit Function
        End If
        If m_bTreatAsNumber Then
            Dim bstillfixing As Boolean = True
            ' Each pass makes one change and rechecks. For 2 places, "12" becomes "12.0" and then
            ' "12.00"; "3.14159" loses one trailing character per pass until it is "3.14".
            Do While (bstillfixing)
                Dim bdp As Boolean = False
                Dim ndp As Integer = 0

                For i = 0 To xstring.Length - 1
                    Dim xchar As Char = xstring.Chars(i)
                    If bdp Then
                        ndp = ndp + 1
                    ElseIf xchar = "." Then
                        bdp = True
                    End If
                Next
                If ndp = nDecPlaces Then
                    bstillfixing = False
                ElseIf ndp > nDecPlaces Then
                    xstring = xstring.Substring(0, xstring.Length - 1)
                ElseIf ndp > 0 Then
                    xstring = xstring & "0"
                Else
                    xstring = xstring & ".0"
                End If
            Loop
            ' With no decimal places, the "." is removed before padding. For example, "5.7" is
            ' trimmed to "5." and then becomes "5". With decimal places, the "." stays because the
            ' template holds a matching literal spec.
            If nDecPlaces = 0 Then
                xstring = xstring.Replace(".", "")
                Do While xstring.Length < m_aryCharSpecs.Count
                    xstring = " " & xstring
                Loop
            Else
                Do While xstring.Length < m_aryCharSpecs.Count
                    xstring = " " & xstring
                Loop
            End If
        End If
        FormatPrefill = xstring
    End Function
    ''' <summary>
    ''' Returns the one-character prefill for a box, or "" when the index is past the end. Numeric
    ''' fields and plain text fields index by box number; IncludeTemplateChars indexes by template
    ''' position, so the prefill is expected to contain the literal characters too.
    ''' </summary>
    Private Function GetBoxPrefill(nBoxCount As Integer, nTemplPos As Integer, strPrefill As String, nDecPlaces As Integer) As String
        '
        'for treatasnumber get prefill char by box number
        'for general text get char by template pos
        '
        Dim strChar As String = ""
        If m_bTreatAsNumber Then
            ' Dropping the "." turns the padded number into one character per numeric box. For
            ' template NNN.NN, " 12.00" becomes " 1200", box 0 gets a space and box 1 gets "1".
            Dim strNumber As String = strPrefill.Replace(".", "")
            If nBoxCount < strNumber.Length Then strChar = strNumber.Substring(nBoxCount, 1)
        ElseIf m_bIncludeTemplateChars Then
            '
            ' This is undocumented
            '
            If nTemplPos < strPrefill.Length Then
                strChar = strPrefill.Substring(nTemplPos, 1)
                LogLine("Box " & nBoxCount & " prefilled with '" & strChar & "'")
            End If
        Else
            ' Default mode: the prefill holds only the characters that go in the boxes, with
            ' literal positions not counted.
            If nBoxCount < strPrefill.Length Then strChar = strPrefill.Substring(nBoxCount, 1)
        End If

        Return strChar
    End Function


    ''' <summary>
    ''' Writes one CTEXT_GROUP element with the field's attributes, geometry, prefill, data paths,
    ''' rules and feedback, and then one CTEXT child per non-literal spec, each with its own
    ''' geometry and prefill character.
    ''' </summary>
    Sub WriteXML(xfile As XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
        Dim xgpd As POLARDRAW20Lib.Shape = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)
        Dim x, y, w, h As Single
        Dim nDecPlaces As Integer
        Dim nBoxCount As Integer
        Dim nTemplatePos As Integer
        Dim bFirstOne As Boolean
        Dim i As Integer
        Dim strPrefill As String
        Dim subh As Integer
        Dim xchar As CharSpec
        Dim nBoxNumber As Integer
        xfile.WriteStartElement("CTEXT_GROUP")
        xfile.WriteAttributeString("NAME", m_strName)
        xfile.WriteAttributeString("TAB_ORDER", m_nTabOrder)
        xfile.WriteAttributeString("DESCRIPTION", m_strDescription)

        xfile.WriteAttributeString("CAPTION", m_strCaption)
        xfile.WriteAttributeString("WEBGROUP", m_strWebGroup)
        xfile.WriteAttributeString("WEBDESCRIPTION", m_strWebDescription)
        ' Only 0 and 1 map to output. Any other display setting writes no attribute at all, and
        ' the caption display setting below follows the same rule.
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

        Select Case m_nWebCalendarMode
            Case 0
                xfile.WriteAttributeString("WEBCALENDARMODE", "DISPLAY")
            Case 1
                xfile.WriteAttributeString("WEBCALENDARMODE", "HIDE")
        End Select
        ' Drawing coordinates are multiplied by the fixed factor 0.001764, and the same factor is
        ' used for every position and size written below.
        x = CSng(Math.Min(xgpd.Left, xgpd.Right) * 0.001764)
        y = CSng(Math.Min(xgpd.Top, xgpd.Bottom) * 0.001764)
        w = CSng(Math.Abs(xgpd.Right - xgpd.Left) * 0.001764)
        h = CSng(Math.Abs(xgpd.Bottom - xgpd.Top) * 0.001764)

        xfile.WriteAttributeString("POSITION", Culture.SingleToString(x, "0.00") & "," & Culture.SingleToString(y, "0.00"))
        xfile.WriteAttributeString("SIZE", Culture.SingleToString(w, "0.00") & "," & Culture.SingleToString(h, "0.00"))

        xfile.WriteAttributeString("LEXICON", Me.LexiconString)
        If m_nLexicon = CTextFieldLexicon.Custom Then
            xfile.WriteAttributeString("CUSTOM_LEXICON", Me.CustomLexicon)
        End If
        With Me
            ' And (not AndAlso) evaluates both operands, so IsPotentiallyNumeric runs on every
            ' call and nDecPlaces is always set before FormatPrefill uses it. NUMERIC wins over
            ' TEMPLATE, and TEXT is the fallback.
            If .IsPotentiallyNumeric(nDecPlaces) And m_bTreatAsNumber Then
                xfile.WriteAttributeString("FORMATTYPE", "NUMERIC")
                xfile.WriteAttributeString("DECSYMBOL", ".")
                xfile.WriteAttributeString("DECPLACES", nDecPlaces)
            ElseIf .IsPotentiallyTemplate And m_bIncludeTemplateChars Then
                xfile.WriteAttributeString("FORMATTYPE", "TEMPLATE")
                ' An ArithmeticException while building the expanded template is swallowed, in
                ' which case the TEMPLATE attribute is omitted and writing continues.
                Try
                    xfile.WriteAttributeString("TEMPLATE", Me.ExpandedTemplateString)
                Catch AE As ArithmeticException
                End Try
                xfile.WriteAttributeString("DATETIME_FORMAT", m_strDateFormat)
                Select Case CalendarType
                    Case LorveVel.CalendarType.Drumroll
                        xfile.WriteAttributeString("CALENDAR_TYPE", "DRUMROLL")
                    Case LorveVel.CalendarType.Picker
                        xfile.WriteAttributeString("CALENDAR_TYPE", "PICKER")
                End Select
            Else
                xfile.WriteAttributeString("FORMATTYPE", "TEXT")
            End If
        End With
        If m_bCarryover Then xfile.WriteAttributeString("CARRYOVER", "YES")
        If m_strXPath <> "" Then xfile.WriteAttributeString("XPATH", m_strXPath)

        xfile.WriteStartElement("GEOMETRY")
        xfile.WriteAttributeString("ROW", Row.ToString)
        xfile.WriteAttributeString("ROWHEIGHT", RowHeight.ToString)
        xfile.WriteAttributeString("COLUMN", Column.ToString)
        xfile.WriteAttributeString("COLUMNWIDTH", ColumnWidth.ToString)

        xfile.WriteAttributeString("X", Culture.SingleToString(x, "0.00"))
        xfile.WriteAttributeString("Y", Culture.SingleToString(y, "0.00"))
        xfile.WriteAttributeString("WIDTH", Culture.SingleToString(w, "0.00"))
        xfile.WriteAttributeString("HEIGHT", Culture.SingleToString(h, "0.00"))
        xfile.WriteEndElement()

        ' The whole formatted prefill is written once at group level. The loop below writes it
        ' again split into one character per box.
        strPrefill = FormatPrefill(nDecPlaces)
        'this writes the main prefill data. each box output will do its own prefill
        If strPrefill <> "" Then
            xfile.WriteStartElement("DATA")
            xfile.WriteAttributeString("ENTRY_MODE", "PRELOAD")
            xfile.WriteString(strPrefill)
            xfile.WriteEndElement()
        End If

        '
        'Is there a standard and extended xpath for this field? If there is call the 
        'writexml method for each datapath object
        '
        For i = 0 To m_aryDatapaths.Count - 1
            Dim xDataPath As Object = m_aryDatapaths(i)
            xDataPath.WriteXML(xfile)
        Next

        '
        'Write the business rules for this object.
        '
        For i = 0 To m_aryBusinessRules.Count - 1
            Dim xBusinessRule As Object = m_aryBusinessRules(i)
            xBusinessRule.WriteXML(xfile)
        Next
        For i = 0 To m_aryFeedback.Count - 1
            Dim xFeedback As Object = m_aryFeedback(i)
            xFeedback.WriteXML(xfile)
        Next
        w = CSng(m_fSizeX * 0.001764)
        h = CSng(m_fSizeY * 0.001764)
        nBoxCount = 0
        nBoxNumber = 1
        bFirstOne = False
        nTemplatePos = 0            ' need to iterate thru the template chars
        subh = 1
        ' x and y advance for every spec, literals included, so each box keeps the position of its
        ' drawn cell and literal cells leave gaps. Boxes are numbered only for non-literal specs.
        For Each xchar In m_aryCharSpecs
            If xchar.CharFmt <> CharSpec.CharFormat.Literal Then
                nBoxCount = nBoxCount + 1
                xfile.WriteStartElement("CTEXT")
                ' Names are the group name plus a three-digit box number, such as Zip_001 and
                ' Zip_002. SEQ_NUM carries the same number.
                xfile.WriteAttributeString("NAME", m_strName & "_" & nBoxCount.ToString("000"))
                xfile.WriteAttributeString("SEQ_NUM", nBoxCount)
                xfile.WriteAttributeString("POSITION", Culture.SingleToString(x, "0.00") & "," & Culture.SingleToString(y, "0.00"))
                xfile.WriteAttributeString("SIZE", Culture.SingleToString(w, "0.00") & "," & Culture.SingleToString(h, "0.00"))
                Select Case xchar.CharFmt
                    Case CharSpec.CharFormat.AlphaLegacy : xfile.WriteAttributeString("TYPE", "ALPHA")
                    Case CharSpec.CharFormat.AlphaExt : xfile.WriteAttributeString("TYPE", "ALPHAEXT")
                    Case CharSpec.CharFormat.NumLegacy : xfile.WriteAttributeString("TYPE", "NUMERIC")
                    Case CharSpec.CharFormat.NumExt : xfile.WriteAttributeString("TYPE", "NUMERICEXT")
                    Case CharSpec.CharFormat.AlphaNumericLegacy : xfile.WriteAttributeString("TYPE", "ALPHANUMERIC")
                    Case CharSpec.CharFormat.AlphaNumericExt : xfile.WriteAttributeString("TYPE", "ALPHAEXTNUMERIC")
                    Case CharSpec.CharFormat.Custom
                        xfile.WriteAttributeString("TYPE", "CHARSET")
                        xfile.WriteAttributeString("CHARSET", xchar.ExpandedCustomCharSet)
                End Select

                'write out the size of each box. This is so somone having to make
                'numerous passes to get out the data can take advantage of solo boxes.
                xfile.WriteStartElement("GEOMETRY")
                xfile.WriteAttributeString("X", Culture.SingleToString(x, "0.00"))
                xfile.WriteAttributeString("Y", Culture.SingleToString(y, "0.00"))
                xfile.WriteAttributeString("WIDTH", Culture.SingleToString(w, "0.00"))
                xfile.WriteAttributeString("HEIGHT", Culture.SingleToString(h, "0.00"))
                xfile.WriteEndElement()

                'each box gets written out separately for prefill
                If m_strPrefill.Length Then
                    ' Box numbers start at 1 here, but GetBoxPrefill indexes from 0, hence
                    ' nBoxCount - 1. nTemplatePos is still this spec's 0-based template position,
                    ' because it is advanced at the bottom of the loop.
                    Dim c As String = GetBoxPrefill(nBoxCount - 1, nTemplatePos, strPrefill, nDecPlaces)
                    ' String comparison treats Nothing and "" as equal, so an empty result writes
                    ' no DATA element. A space character is still written.
                    If c <> Nothing Then
                        xfile.WriteStartElement("DATA")
                        xfile.WriteAttributeString("ENTRY_MODE", "PRELOAD")
                        xfile.WriteString(c)
                        xfile.WriteEndElement()
                    End If
                End If

                xfile.WriteEndElement()
            End If
            ' Uses the same cells-per-row rule as InstantiateManagedObjects. When a row is full, x
            ' returns to the group's left edge and y drops by one row height plus the gap.
            If subh = Math.Ceiling(m_aryCharSpecs.Count / m_nRows) Then
                subh = 1
                x = CSng(Math.Min(xgpd.Left, xgpd.Right) * 0.001764)
                y = y + m_fSizeY * 0.001764
                y = y + m_fRowGap * 0.001764 'assume styles never change
            Else
                subh = subh + 1
                x = x + m_fSizeX * 0.001764
            End If

            nTemplatePos = nTemplatePos + 1
        Next
        xfile.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Produces script text for a required field. The control is referred to as "_" followed by its
    ''' name, and one indented line is emitted, or nothing when the field is not required.
    ''' </summary>
    Overrides Function BuildAutoScript() As String
        Dim xstr As New StringBuilder

        If Required Then
            ' When both a template and a date format are set, the value must be a valid date/time
            ' and non-empty. Otherwise only non-empty is checked, for example
            ' Me.FormControlRequired(_Zip, (_Zip.Value <> "")).
            If m_strTemplate <> "" And m_strDateFormat <> "" Then
                xstr.Append("       Me.FormControlRequired(_" & m_strName & ", (_" & m_strName & ".IsValidDateTime And (_" & m_strName & ".Value <> """")))" & vbCrLf)
            Else
                xstr.Append("       Me.FormControlRequired(_" & m_strName & ", (_" & m_strName & ".Value <> """"" & "))" & vbCrLf)
            End If
        End If
        BuildAutoScript = xstr.ToString
    End Function

End Class
