' Represents a group of checkbox form controls. The group is drawn as managed shapes on a
' POLARDraw page and exported to XML, PDF form fields and generated script.
' InstantiateManagedObjects lays the child checkboxes out on a grid; for each index N it creates a
' non-printing VirtualTargetN box and a PrintedTargetN outline grouped together as GTN, plus an
' optional CaptionN text, and finally groups everything. When a single shape is selected,
' ReInstantiateManagedObjects ungroups the existing drawing, records the positions and styles of
' those named parts in the m_hash tables, redraws so edits survive, and then empties the tables.
' BuildPDFForm and WriteXML later find each checkbox again by its GTN name, so those names and the
' order of m_aryCheckboxes must stay in step.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Globalization
Imports AFORMAUTLib
Imports MiFormsDateTime

<Serializable()> _
Public Class MFCheckboxGroup
    Inherits MFFormControl

    ''' <summary>
    ''' Outline drawn for each checkbox in InstantiateManagedObjects; BuildPDFForm gives PDF fields
    ''' the star glyph for Stars and the check glyph for every other value.
    ''' </summary>
    Public Enum CBStyleType
        Rectangles
        Ellipses
        Underlines
        Brackets
        RoundedRectangles
        Triangles
        Pentagons
        Hexagons
        Octagons
        Stars
    End Enum

    ''' <summary>
    ''' Exposed both as a plain Integer through Style and as the enum through StyleEx.
    ''' </summary>
    Private m_nStyle As CBStyleType = CBStyleType.Rectangles

    ''' <summary>
    ''' In InstantiateManagedObjects each checkbox cell (its VirtualTarget box) spans m_fSizeX by
    ''' m_fSizeY, and rows and columns advance by multiples of these values.
    ''' </summary>
    Private m_fSizeX As Single                  ' width and height of the GROUP
    Private m_fSizeY As Single                  ' (not individual checkboxes
    ''' <summary>
    ''' Margin between a cell's edge and its drawn outline on every side; the caption font height in
    ''' InstantiateManagedObjects is also derived from m_fSizeY minus twice this value.
    ''' </summary>
    Private m_fInset As Single
    ''' <summary>
    ''' True makes the group a single exclusive choice: BuildPDFForm emits radio buttons sharing the
    ''' group name, WriteXML writes MUTEX=YES with group-level preload data, and BuildAutoScript
    ''' tests the group value instead of each checkbox.
    ''' </summary>
    Private m_bMutex As Boolean = True
    ''' <summary>
    ''' Child MFCheckbox objects; a child's list index is the N in VirtualTargetN, PrintedTargetN,
    ''' CaptionN and GTN, and the SEQ_NUM written to XML.
    ''' </summary>
    Private m_aryCheckboxes As New ArrayList
    Private m_hashVirtualTargets As New Hashtable       ' key = NAME, value = Point (used for Designer AutoScript)
    ''' <summary>
    ''' Line, fill and shadow settings of each PrintedTargetN outline, keyed by shape name;
    ''' ReInstantiateManagedObjects fills all three tables together and InstantiateManagedObjects
    ''' reapplies them when the outline is rebuilt.
    ''' </summary>
    Private m_hashTargetLines As New Hashtable
    Private m_hashTargetFills As New Hashtable
    Private m_hashTargetShadows As New Hashtable
    Private m_hashLabels As New Hashtable       ' key = NAME, value = Point (used for Designer AutoScript)
    ''' <summary>
    ''' Keyed like m_hashLabels; a caption with no entry of its own borrows whichever entry the
    ''' table enumerates first.
    ''' </summary>
    Private m_hashLabelFonts As New Hashtable   ' for PDF autoscript
    ''' <summary>
    ''' Lowest bottom edge among the recorded VirtualTarget boxes; checkboxes with no recorded
    ''' position are stacked below it.
    ''' </summary>
    Private m_nMaxY As Integer = 0
    Private m_nCols As Integer = 0
    Private m_nRows As Integer = 0
    Private m_bDownThenAcross As Boolean = True

    Private m_bAutoGap As Boolean = True        ' auto-compute positions of checkboxes based on FormDefaultGroupVert/HorizGap
    ''' <summary>
    ''' Used only when m_bAutoGap is False: RowGap separates rows vertically, and ColumnGap
    ''' separates a new column from the rightmost edge reached so far.
    ''' </summary>
    Private m_fRowGap As Single = 0.0
    Private m_fColumnGap As Single = 0.0
    ''' <summary>
    ''' WriteXML writes 0, 1 and 2 as EXPANDED_WHEN_NO_DATA, NEVER_EXPANDED and ALWAYS_EXPANDED; any
    ''' other value writes no attribute.
    ''' </summary>
    Private m_nWebInitialState As Integer = 0      ' expanded when no data
    Private m_bWebCollapseOnEntry As Boolean = False
    Public Property Cols() As Integer
        Get
            Return m_nCols
        End Get
        Set(ByVal Value As Integer)
            m_nCols = Value
        End Set
    End Property
    Public Property Rows() As Integer
        Get
            Return m_nRows
        End Get
        Set(ByVal Value As Integer)
            m_nRows = Value
        End Set
    End Property
    Public Property DownThenAcross() As Boolean
        Get
            Return m_bDownThenAcross
        End Get
        Set(ByVal Value As Boolean)
            m_bDownThenAcross = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter renames every child in list order as the group name, an underscore and a
    ''' three-digit index, so "Q1" gives "Q1_000", "Q1_001" and so on; index 1000 and above gets
    ''' four digits. Children added later keep their names until Name is set again.
    ''' </summary>
    Public Overrides Property Name() As String
        Get
            Return m_strName
        End Get
        Set(ByVal Value As String)
            m_strName = Value

            ' propagate change to child checkboxes
            Dim nIndex As Integer = 0
            Dim mfcb As MFCheckbox
            For Each mfcb In m_aryCheckboxes
                mfcb.Name = Value & "_" & nIndex.ToString("000")
                nIndex += 1
            Next
        End Set
    End Property
    ''' <summary>
    ''' Integer form of the style; the CType cast does not check the range, so a value outside the
    ''' enum is stored as it is.
    ''' </summary>
    Public Property Style() As Integer
        Get
            Return CInt(m_nStyle)
        End Get
        Set(ByVal Value As Integer)
            m_nStyle = CType(Value, CBStyleType)
        End Set
    End Property
    Public Property StyleEx() As CBStyleType
        Get
            Return m_nStyle
        End Get
        Set(ByVal Value As CBStyleType)
            m_nStyle = Value
        End Set
    End Property
    Public Property SizeX() As Single
        Get
            Return m_fSizeX
        End Get
        Set(ByVal Value As Single)
            m_fSizeX = Value
        End Set
    End Property
    Public Property SizeY() As Single
        Get
            Return m_fSizeY
        End Get
        Set(ByVal Value As Single)
            m_fSizeY = Value
        End Set
    End Property
    Public Property Inset() As Single
        Get
            Return m_fInset
        End Get
        Set(ByVal Value As Single)
            m_fInset = Value
        End Set
    End Property
    Public Property Mutex() As Boolean
        Get
            Return m_bMutex
        End Get
        Set(ByVal Value As Boolean)
            m_bMutex = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the field itself, so callers that add or remove items change the group directly.
    ''' </summary>
    Public ReadOnly Property Checkboxes() As ArrayList
        Get
            Return m_aryCheckboxes
        End Get
    End Property
    ''' <summary>
    ''' True only when every child's Value parses as a number with optional surrounding whitespace,
    ''' a leading sign and a decimal point; thousands separators and exponents fail. The Nothing
    ''' provider means the current culture's number format applies. An empty group yields True.
    ''' </summary>
    Public ReadOnly Property IsNumeric() As Boolean
        Get
            For Each mfcb As MFCheckbox In Checkboxes()
                Dim d As Double
                If Not Double.TryParse(mfcb.Value, NumberStyles.AllowLeadingWhite Or NumberStyles.AllowTrailingWhite _
                    Or NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint, Nothing, d) Then
                    Return False
                End If
            Next
            Return True
        End Get
    End Property
#Region "Automatic gaps and layout"
    ''' <summary>
    ''' Chooses between fixed spacing (one cell width between columns, 1.1 cell heights between
    ''' rows) and the explicit RowGap and ColumnGap values.
    ''' </summary>
    Public Property AutoGap() As Boolean
        Get
            Return m_bAutoGap
        End Get
        Set(ByVal Value As Boolean)
            m_bAutoGap = Value
        End Set
    End Property

    Public Property RowGap() As Single
        Get
            Return m_fRowGap
        End Get
        Set(ByVal Value As Single)
            m_fRowGap = Value
        End Set
    End Property
    Public Property ColumnGap() As Single
        Get
            Return m_fColumnGap
        End Get
        Set(ByVal Value As Single)
            m_fColumnGap = Value
        End Set
    End Property
#End Region
#Region "Web properties"
    Public Property WebInitialState() As Integer
        Get
            Return m_nWebInitialState
        End Get
        Set(ByVal Value As Integer)
            m_nWebInitialState = Value
        End Set
    End Property
    Public Property WebCollapseOnEntry() As Boolean
        Get
            Return m_bWebCollapseOnEntry
        End Get
        Set(ByVal Value As Boolean)
            m_bWebCollapseOnEntry = Value
        End Set
    End Property
#End Region

    Public Sub New()
        MyBase.New()

        ' Identifies this control as a checkbox group by shape type and runtime type name.
        m_shapeType = MFForm.ShapeType.CheckboxGroup
        m_strRuntimeTypeName = "CheckboxGroup"
        m_nIconIndex = 10
    End Sub
    ' Exotica
    Public Sub ReInstantiateManagedObjects(ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, _
                                           ByRef xg As Graphics, _
                                           ByRef xshape As POLARDRAW20Lib.Shape, _
                                           ByVal xprefs As DrawingPrefs, _
                                           Optional ByVal nCols As Integer = 1, _
                                           Optional ByVal nRows As Integer = 0, _
                                           Optional ByVal bDownThenAcross As Boolean = True, _
                                           Optional ByVal bOverrideStyles As Boolean = False)
        ' Rebuilds the drawing. With exactly one shape selected, that shape is treated as an
        ' existing rendering of this group: its parts are ungrouped, their positions (and, unless
        ' bOverrideStyles is set, their styles) are cached, the page is cleared, the group is
        ' redrawn from the cache and the cache is emptied. Otherwise the group is drawn afresh
        ' with the requested layout, and xshape is passed so its style is copied onto the new
        ' group. In both cases InstantiateManagedObjects disposes xg, so the caller must not reuse
        ' it.
        Dim nSelected As Integer = xpd.ActivePage.Selection.ShapeRange.Count
        If nSelected = 1 Then
            '
            ' this checkbox group has already been a part of a reinstantiate event, so just ReInstantiate
            '
            Dim nCounter As Integer
            Dim selected As POLARDRAW20Lib.Shape = xpd.ActivePage.Selection.ShapeRange.Item(1)
            ' Any shape not named GT0 is ungrouped first, so that its pieces become the selection
            ' scanned below.
            If selected.Name <> "GT0" Then
                selected.Ungroupable = False
                selected.Ungroup(True)
            End If

            ' Start from empty caches, because Hashtable.Add throws on a duplicate key and the
            ' names added below would collide with entries from an earlier rebuild.
            m_hashVirtualTargets.Clear()
            m_hashTargetLines.Clear()
            m_hashTargetFills.Clear()
            m_hashTargetShadows.Clear()
            m_hashLabels.Clear()
            m_hashLabelFonts.Clear()
            m_nMaxY = 0

            nSelected = xpd.ActivePage.Selection.ShapeRange.Count
            ' Clears the Ungroupable flag on every selected piece before ungrouping them all at
            ' once.
            For nCounter = 1 To nSelected
                selected = xpd.ActivePage.Selection.ShapeRange.Item(nCounter)
                If selected.Ungroupable Then
                    selected.Ungroupable = False
                End If
            Next

            xpd.ActivePage.Selection.ShapeRange.Ungroup()  ' ungroup all

            nSelected = xpd.ActivePage.Selection.ShapeRange.Count
            For nCounter = 1 To nSelected
                selected = xpd.ActivePage.Selection.ShapeRange.Item(nCounter)

                ' Select Case True runs the first branch whose name prefix matches, and shapes
                ' with any other name are ignored. VirtualTarget positions are always recorded.
                ' Outline styles and caption positions and fonts are recorded only when
                ' bOverrideStyles is False, so an override redraws them with preference defaults
                ' and the default caption position.
                Select Case True
                    Case selected.Name.StartsWith("VirtualTarget")
                        m_hashVirtualTargets.Add(selected.Name, New Point(selected.Left, selected.Top))
                        ' Keeps the lowest bottom edge seen, which sets where checkboxes without a
                        ' recorded position will be stacked.
                        If selected.Bottom > m_nMaxY Then
                            m_nMaxY = selected.Bottom
                        End If
                    Case selected.Name.StartsWith("PrintedTarget")

                        If Not bOverrideStyles Then
                            Dim _lp As New Globals.LineProp
                            SaveLine(selected, _lp)
                            m_hashTargetLines.Add(selected.Name, _lp)

                            Dim _fill As New Globals.FillProp
                            SaveFill(selected, _fill)
                            m_hashTargetFills.Add(selected.Name, _fill)

                            Dim _sp As New Globals.ShadowProp
                            SaveShadow(selected, _sp)
                            m_hashTargetShadows.Add(selected.Name, _sp)
                        End If
                    Case selected.Name.StartsWith("Caption")
                        If Not bOverrideStyles Then
                            m_hashLabels.Add(selected.Name, New Point(selected.Left, selected.Top))

                            Dim _fp As New Globals.FontProp
                            SaveFont(selected, _fp)
                            m_hashLabelFonts.Add(selected.Name, _fp)
                        End If
                End Select
            Next
            xpd.ActivePage.Shapes.Delete()
            ' The layout arguments ask for one column, but because the caches are now non-empty
            ' each checkbox is placed at its cached VirtualTarget point. No xshape is passed, so
            ' no style is copied onto the outer group.
            InstantiateManagedObjects(xpd, xg, xshape.Left, xshape.Top, False, xprefs, 1, 0, True)

            ' Emptying the caches afterwards makes the next drawing use the computed grid layout
            ' again.
            m_hashVirtualTargets.Clear()
            m_hashTargetLines.Clear()
            m_hashTargetFills.Clear()
            m_hashTargetShadows.Clear()
            m_hashLabels.Clear()
            m_hashLabelFonts.Clear()
        Else
            InstantiateManagedObjects(xpd, xg, xshape.Left, xshape.Top, False, xprefs, nCols, nRows, bDownThenAcross, xshape)
        End If
    End Sub

    ''' <summary>
    ''' Draws every checkbox as a grid at (x, y), or at cached positions once
    ''' ReInstantiateManagedObjects has filled m_hashVirtualTargets. Each cell yields a GTN group of
    ''' VirtualTargetN and PrintedTargetN plus an optional CaptionN, all of which are added to the
    ''' selection and grouped at the end. bCaption adds the group caption above the grid, and
    ''' _shape, when given, donates its line, fill and shadow to the final group.
    ''' </summary>
    Public Sub InstantiateManagedObjects(ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, ByRef xg As Graphics, ByVal x As Long, ByVal y As Long, ByVal bCaption As Boolean, ByVal xprefs As DrawingPrefs, Optional ByVal nCols As Integer = 1, Optional ByVal nRows As Integer = 0, Optional ByVal bDownThenAcross As Boolean = True, Optional ByRef _shape As POLARDRAW20Lib.Shape = Nothing)
        Dim _shapeCheckboxGroup As POLARDRAW20Lib.Shape = Nothing
        Dim _shapeCheckbox As POLARDRAW20Lib.Shape = Nothing
        Dim _bFillStyle As Boolean = True

        ' nCols takes precedence when both counts are given, and the other count is derived from
        ' it. Example: 7 checkboxes with nCols 4 gives nRows 2, while nCols 0 and nRows 3 gives
        ' nCols 3. When neither count is positive, one column is used.
        If nCols < 1 And nRows < 1 Then nCols = 1

        If nCols > 0 Then
            nRows = CInt(Math.Ceiling(Checkboxes.Count / nCols))
        Else
            _bFillStyle = False
            nCols = CInt(Math.Ceiling(Checkboxes.Count / nRows))
        End If

        ' begin new drawing mode
        xg.PageUnit = Drawing.GraphicsUnit.Point
        xg.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        'get font height and frange
        Dim _sfTypographic As StringFormat = CType(StringFormat.GenericTypographic.Clone, StringFormat)
        _sfTypographic.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        ' Font size in points is the cell height minus both insets, divided by TwipsPerPoint; the
        ' font is disposed at the end of the method.
        Dim _fontH As New Font(xprefs.CBFontTypeface, ((m_fSizeY - (m_fInset * 2)) / TwipsPerPoint))

        xpd.ActivePage.Shapes.Delete()                 ' unless we kill these, SetPosition() recursion goes crazy

        Dim _fWidth As Single = m_fSizeX - (2 * m_fInset)
        Dim _fHeight As Single = m_fSizeY - (2 * m_fInset)       ' width and height of the checkboxes
        Dim nMaxRight As Integer
        ' Moves the grid down to leave room for the group caption, which is drawn after the loop;
        ' this happens only when bCaption is set and the caption is non-empty.
        If bCaption And Not m_strCaption = "" Then y += CInt(26 * xprefs.FontSize)

        Dim fCurPosX As Single = x                      ' current checkbox position
        Dim fCurPosY As Single = y
        Dim nN As Integer = 0
        ' nLastX is the left edge of the current column and nMaxRight the furthest right edge seen
        ' so far; both start at x.
        Dim nLastX As Integer = CInt(x)
        nMaxRight = CInt(x)

        Dim nNumCheckboxes As Integer = m_aryCheckboxes.Count
        ' In VB the bounds nRows and nCols make the array one larger than needed in each
        ' direction; only rows 0 to nRows-1 and columns 0 to nCols-1 are filled and read.
        Dim nIndexes(,) As Integer = New Integer(nRows, nCols) {}

        Dim nFull As Integer  ' in certain cases, shorter columns will have one less checkbox
        ' nFull and nRowsFull describe where the short last column or row begins. Down then across
        ' with 7 checkboxes in 2 rows gives nFull 3 and nRowsFull 1, so only row 0 of the last
        ' column holds a checkbox. Across then down with 7 checkboxes in 3 columns gives nRowsFull
        ' 2 and nFull 1, so the last row holds only column 0.
        If bDownThenAcross Then
            nFull = CInt(Math.Floor(nNumCheckboxes / nRows))
        Else
            nFull = nNumCheckboxes Mod nCols
            If nFull = 0 Then nFull = nCols
        End If

        Dim nRowsFull As Integer
        If bDownThenAcross Then
            nRowsFull = nNumCheckboxes Mod nRows
            If nRowsFull = 0 Then nRowsFull = nRows
        Else
            nRowsFull = CInt(Math.Floor(nNumCheckboxes / nCols))
        End If

        If _bFillStyle Then
            ' reorganize the checkboxes (that is, re-assign their "seq_nums") so the fill-style groups work
        End If

        ' fill up array of indexes, based on "bDownThenAcross"
        Dim iRow, iCol As Integer

        ' Maps each grid cell to a checkbox index, or -1 for an empty cell. Down then across with
        ' 7 checkboxes, 4 columns and 2 rows: column 0 holds 0 and 1, column 1 holds 2 and 3,
        ' column 2 holds 4 and 5, and column 3 holds 6 and -1. Across then down with 7 checkboxes
        ' in 3 columns: the rows hold 0 1 2, then 3 4 5, then 6 -1 -1.
        For iRow = 0 To nRows - 1
            For iCol = 0 To nCols - 1
                Dim nCBIndex As Integer
                If bDownThenAcross Then
                    If iCol = nCols - 1 And iRow >= nRowsFull Then
                        nCBIndex = -1
                    Else
                        nCBIndex = (iRow + (iCol * nRows))
                        If iCol > nFull Then nCBIndex = nCBIndex - (iCol - nFull)
                    End If
                Else
                    If iRow = nRows - 1 And iCol >= nFull Then
                        nCBIndex = -1
                    Else
                        nCBIndex = (iRow * nCols + iCol)
                        If iRow > nRowsFull Then nCBIndex = nCBIndex - (iRow - nRowsFull)
                    End If
                End If
                nIndexes(iRow, iCol) = nCBIndex
            Next
        Next

        ' Walks the cells column by column, top to bottom: nN Mod nRows is the row and nN / nRows
        ' rounded down is the column. Drawing order therefore follows columns even when the
        ' indexes were assigned across then down.
        For nN = 0 To (nRows * nCols) - 1
            Dim nCBIndex As Integer = nIndexes(nN Mod nRows, CInt(Math.Floor(nN / nRows)))
            If nCBIndex = -1 Then
                ' if there is a jagged edge to the right side of the checkbox group
                ' (this happens when, for example, the user types in 4 cols and 7 checkboxes,
                ' yielding a checkbox arrangement that is 2 columns of 4 cbs and 1 column of 3 cbs),
                ' then this "-1" will be returned: so we don't try to draw where there is no cb
                Continue For
            End If
            If nCBIndex > m_aryCheckboxes.Count - 1 Then Continue For
            Dim _mfcb As MFCheckbox = m_aryCheckboxes(nCBIndex)
            Dim _szNames(1) As String

            Dim _name As String = "VirtualTarget" & nCBIndex
            ' An empty position cache means a first drawing, so positions come from the grid.
            ' Otherwise each checkbox goes to its cached VirtualTarget point; one with no cached
            ' point, such as a newly added checkbox, is placed at x just below the lowest cached
            ' box.
            If m_hashVirtualTargets.Count = 0 Then
                ' no guidance from previous instantiations if this is the first time through here
                Dim iCol2 As Integer = nN Mod nRows
                Dim iRow2 As Integer = CInt(nN / nRows)

                If iCol2 = 0 And iRow2 > 0 Then
                    ' we just slipped onto a new column
                    If m_bAutoGap Then
                        ' A new column starts to the right of the widest shape so far, captions
                        ' included: with auto gap it starts at nMaxRight plus one cell width,
                        ' otherwise at nMaxRight plus ColumnGap.
                        nLastX = CInt(nMaxRight + m_fSizeX)
                    Else
                        nLastX = CInt(nMaxRight + m_fColumnGap)
                    End If
                End If
                fCurPosX = nLastX
                If m_bAutoGap Then
                    ' Auto gap spaces rows by 1.1 cell heights, so m_fSizeY 200 puts the third row
                    ' (iCol2 2) at y + 440; otherwise rows advance by m_fSizeY plus RowGap.
                    fCurPosY = y + (iCol2 * (m_fSizeY * 1.1))
                Else
                    fCurPosY = y + (iCol2 * (m_fSizeY + m_fRowGap))
                End If
            Else
                If m_hashVirtualTargets.ContainsKey(_name) Then
                    ' we have info on where to put this checkbox, from its prev. position
                    Dim _pt As Point = CType(m_hashVirtualTargets(_name), Point)
                    fCurPosX = _pt.X
                    fCurPosY = _pt.Y
                Else
                    fCurPosX = x
                    ' Example: m_nMaxY 1000 and m_fSizeY 200 place this box at 1020 and raise
                    ' m_nMaxY to 1220, so the next unplaced box goes below this one.
                    fCurPosY = m_nMaxY + m_fSizeY * 0.1
                    m_nMaxY = CInt(m_nMaxY + m_fSizeY * 1.1)
                End If
            End If

            ' MachineCreated overrides any computed or cached position with the checkbox's own X
            ' and Y; it is reset to False after the loop, so it affects a single drawing only.
            If MachineCreated Then
                ' random position (these only happen when running RDC command)
                fCurPosX = _mfcb.X
                fCurPosY = _mfcb.Y
            End If
            ' bounding box
            _shapeCheckboxGroup = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polText, CInt(fCurPosX), CInt(fCurPosY), CInt(fCurPosX + m_fSizeX), CInt(fCurPosY + m_fSizeY))
            _shapeCheckboxGroup.Lock.AgainstResize = True
            _shapeCheckboxGroup.Lock.AgainstRotation = True
            _shapeCheckboxGroup.IsFilled = False
            _shapeCheckboxGroup.Printable = False                      ' to the printer
            _shapeCheckboxGroup.Line.Color = System.Convert.ToUInt32(Drawing.ColorTranslator.ToOle(NonPrintableColor))
            _shapeCheckboxGroup.Name = _name
            _shapeCheckboxGroup.Lock.AgainstStyle = True
            _shapeCheckboxGroup.Lock.AgainstRotation = True
            _szNames(0) = _shapeCheckboxGroup.Name

            ' the checkbox itself
            Dim _colorCheckbox As Color = Drawing.Color.FromArgb(xprefs.CBLineColorInt)

            ' Each style is drawn inside the cell shrunk by m_fInset on every side, except
            ' Underlines, which draws only the bottom edge of that area.
            Select Case m_nStyle
                Case CBStyleType.Rectangles                                 ' rectangles
                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polText, CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fInset), CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset))
                Case CBStyleType.Ellipses                               ' ellipses
                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polEllipse, CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fInset), CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset))
                Case CBStyleType.Underlines                              ' underline
                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polLine, CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset), CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset))
                Case CBStyleType.Brackets                               ' brackets
                    ' Brackets are six lines: left and right verticals, plus a horizontal stub at
                    ' each of the four corners that is 0.2 of the cell width long and points
                    ' inward. The lines are grouped into one shape so the rest of the loop treats
                    ' them like a single outline.
                    Dim _bracketNames(5) As String

                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polLine, CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fInset), CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset))
                    _shapeCheckbox.Lock.AgainstResize = True
                    _shapeCheckbox.Lock.AgainstRotation = True
                    _bracketNames(0) = _shapeCheckbox.Name

                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polLine, CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fInset), CInt(fCurPosX + m_fInset + m_fSizeX * 0.2), CInt(fCurPosY + m_fInset))
                    _shapeCheckbox.Lock.AgainstResize = True
                    _shapeCheckbox.Lock.AgainstRotation = True
                    _bracketNames(1) = _shapeCheckbox.Name

                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polLine, CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset), CInt(fCurPosX + m_fInset + m_fSizeX * 0.2), CInt(fCurPosY + m_fSizeY - m_fInset))
                    _shapeCheckbox.Lock.AgainstResize = True
                    _shapeCheckbox.Lock.AgainstRotation = True
                    _bracketNames(2) = _shapeCheckbox.Name

                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polLine, CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fInset), CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset))
                    _shapeCheckbox.Lock.AgainstResize = True
                    _shapeCheckbox.Lock.AgainstRotation = True
                    _bracketNames(3) = _shapeCheckbox.Name

                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polLine, CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fInset), CInt(fCurPosX + m_fSizeX - m_fInset - (m_fSizeX * 0.2)), CInt(fCurPosY + m_fInset))
                    _shapeCheckbox.Lock.AgainstResize = True
                    _shapeCheckbox.Lock.AgainstRotation = True
                    _bracketNames(4) = _shapeCheckbox.Name

                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polLine, CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset), CInt(fCurPosX + m_fSizeX - m_fInset - (m_fSizeX * 0.2)), CInt(fCurPosY + m_fSizeY - m_fInset))
                    _shapeCheckbox.Lock.AgainstResize = True
                    _shapeCheckbox.Lock.AgainstRotation = True
                    _bracketNames(5) = _shapeCheckbox.Name

                    Dim _sr As POLARDRAW20Lib.ShapeRange = xpd.ActivePage.Shapes.Range(_bracketNames)
                    _shapeCheckbox = _sr.Group()

                Case CBStyleType.RoundedRectangles
                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polRoundRect, CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fInset), CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset))
                Case CBStyleType.Triangles
                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polTriangle, CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fInset), CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset))
                Case CBStyleType.Pentagons
                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polPentagon, CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fInset), CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset))
                Case CBStyleType.Hexagons
                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polHexagon, CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fInset), CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset))
                Case CBStyleType.Octagons
                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polOctagon, CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fInset), CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset))
                Case CBStyleType.Stars
                    _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polStar, CInt(fCurPosX + m_fInset), CInt(fCurPosY + m_fInset), CInt(fCurPosX + m_fSizeX - m_fInset), CInt(fCurPosY + m_fSizeY - m_fInset))
            End Select
            ' Fill is applied first; a cached style restored below may replace it, and the default
            ' branch sets IsFilled from the same preference again.
            If xprefs.CBFilled Then
                _shapeCheckbox.IsFilled = True
                _shapeCheckbox.Fill.Color = System.Convert.ToUInt32(Drawing.ColorTranslator.ToOle(Drawing.Color.FromArgb(xprefs.CBFillColor)))
            End If
            ' The PrintedTargetN name lets the cached style for this index be found below, and
            ' lets ReInstantiateManagedObjects recognise the outline later.
            _name = "PrintedTarget" & nCBIndex
            _shapeCheckbox.Name = _name

            ' Line, fill and shadow are restored together; ReInstantiateManagedObjects fills the
            ' three tables as a set, so a line entry implies the other two.
            If m_hashTargetLines.ContainsKey(_name) Then
                Dim _lp As Globals.LineProp = CType(m_hashTargetLines(_name), Globals.LineProp)
                Dim _fill As Globals.FillProp = CType(m_hashTargetFills(_name), Globals.FillProp)
                Dim _sp As Globals.ShadowProp = CType(m_hashTargetShadows(_name), Globals.ShadowProp)
                RestoreLine(_lp, _shapeCheckbox)
                RestoreFill(_fill, _shapeCheckbox)
                RestoreShadow(_sp, _shapeCheckbox)
            Else
                With _shapeCheckbox.Line
                    .Color = System.Convert.ToUInt32(Drawing.ColorTranslator.ToOle(_colorCheckbox))
                    .Width = CInt(xprefs.CBLineWidth * TwipsPerPoint)
                End With
                _shapeCheckbox.IsFilled = xprefs.CBFilled
            End If
            ' shape out the checkbox so i can size the caption appropriately
            _shapeCheckbox.Lock.AgainstRotation = True
            _shapeCheckbox.Lock.AgainstResize = True
            _shapeCheckbox.Lock.AgainstTextChange = True
            _szNames(1) = _shapeCheckbox.Name

            ' Groups the cell box and the outline into GTN; BuildPDFForm and WriteXML look each
            ' checkbox up by this name, and a failed rename is only logged.
            Dim _sr2 As POLARDRAW20Lib.ShapeRange = xpd.ActivePage.Shapes.Range(_szNames)
            _shapeCheckboxGroup = _sr2.Group()
            _shapeCheckboxGroup.Ungroupable = True
            Dim _groupname As String = "GT" & nCBIndex
            Try
                _shapeCheckboxGroup.Name = _groupname                        ' name the GROUP
            Catch ex As Exception
                DumpException(ex)
            End Try
            ' Every part added to the selection is gathered by the Group call after the loop.
            _shapeCheckboxGroup.AddToSelection()
            '*****************************************************
            '*****************  caption to the right   ***********
            '*****************************************************
            '*****************************************************
            Dim bTextWasStored As Boolean = False
            If _mfcb.ShowCaption Then           ' put the caption
                ' Default caption spot: a quarter cell width past the cell's right edge, centred
                ' vertically for the caption font size. A cached CaptionN point replaces it.
                Dim fTestPosX As Single = fCurPosX + (m_fSizeX * 1.25)
                Dim fTestPosY As Single = fCurPosY + ((m_fSizeY - (xprefs.CBFontSize * TwipsPerPoint)) / 2)
                _name = "Caption" & nCBIndex
                If m_hashLabels.ContainsKey(_name) Then
                    Dim _pt As Point = CType(m_hashLabels(_name), Point)
                    fTestPosX = _pt.X
                    fTestPosY = _pt.Y
                    bTextWasStored = True
                End If
                _shapeCheckboxGroup = xpd.ActivePage.Shapes.AddText(_mfcb.Caption, CInt(fTestPosX), CInt(fTestPosY))
                _shapeCheckboxGroup.Name = _name
                If bTextWasStored Then
                    Dim _fp As Globals.FontProp = CType(m_hashLabelFonts(_name), Globals.FontProp)
                    RestoreFont(_fp, _shapeCheckboxGroup)
                ElseIf m_hashLabels.Count > 0 Then
                    ' no stored font for this caption: use the first stored caption font
                    Dim _enumFonts As IDictionaryEnumerator = m_hashLabelFonts.GetEnumerator()
                    ' Hashtable enumeration order is not defined, so which stored font is borrowed
                    ' is not tied to the caption index; m_hashLabels and m_hashLabelFonts are
                    ' filled together, so a non-empty m_hashLabels means there is an entry to
                    ' read.
                    _enumFonts.MoveNext()
                    Dim _fp As Globals.FontProp = CType(_enumFonts.Value, Globals.FontProp)
                    RestoreFont(_fp, _shapeCheckboxGroup)
                Else
                    ' With no cached fonts at all, typeface, style flags, size and colour come
                    ' from the checkbox caption preferences.
                    With _shapeCheckboxGroup.Text.Font
                        .Name = xprefs.CBFontTypeface
                        If ((xprefs.CBFontStyle And Drawing.FontStyle.Bold) <> 0) Then
                            .Bold = True
                        Else
                            .Bold = False
                        End If
                        If ((xprefs.CBFontStyle And Drawing.FontStyle.Italic) <> 0) Then
                            .Italic = True
                        Else
                            .Italic = False
                        End If
                        If ((xprefs.CBFontStyle And Drawing.FontStyle.Underline) <> 0) Then
                            .Underline = True
                        Else
                            .Underline = False
                        End If
                        .Strikethrough = False
                        .Size = xprefs.CBFontSize
                    End With
                    _colorCheckbox = Drawing.Color.FromArgb(xprefs.CBFontColorInt)
                    ' The caption colour is set on the fill of the text shape.
                    _shapeCheckboxGroup.Fill.Color = System.Convert.ToUInt32(Drawing.ColorTranslator.ToOle(_colorCheckbox))
                End If

                ' The text is moved by the difference between the intended point and its actual
                ' top-left, so it ends at fTestPosX, fTestPosY wherever AddText put it.
                Dim _nOffsetX As Integer = CInt(fTestPosX - _shapeCheckboxGroup.Left)
                Dim _nOffsetY As Integer = CInt(fTestPosY - _shapeCheckboxGroup.Top)
                _shapeCheckboxGroup.Move(_nOffsetX, _nOffsetY)           ' text is probably still selected already
                _shapeCheckboxGroup.Lock.AgainstTextChange = True
                _shapeCheckboxGroup.SimpleTextFormat = True
                _shapeCheckboxGroup.Lock.AgainstResize = True
                _shapeCheckboxGroup.Lock.AgainstRotation = True

                _shapeCheckboxGroup.AddToSelection()

                ' nMaxRight records the furthest right edge, captions included, and so sets where
                ' the next column starts.
                If _shapeCheckboxGroup.Right > nMaxRight Then nMaxRight = _shapeCheckboxGroup.Right

            Else
                If fCurPosX + m_fSizeX > nMaxRight Then nMaxRight = CInt(fCurPosX + m_fSizeX)
            End If
            fCurPosY = fCurPosY + (m_fSizeY * 1.1)
        Next
        ' xg belongs to the caller but is disposed here, together with the font and string format
        ' created above.
        xg.Dispose()                                ' have to tell NET I'm done with my handle
        _fontH.Dispose()
        _sfTypographic.Dispose()

        '
        '   finally, group all the selected elements into group 0
        '
        If xpd.ActivePage.Selection.ShapeRange.Count > 1 Then
            ' With more than one selected part they become one group; with only one,
            ' _shapeCheckboxGroup stays the last shape created in the loop, and that shape is
            ' locked and marked managed instead.
            _shapeCheckboxGroup = xpd.ActivePage.Selection.ShapeRange.Group
            _shapeCheckboxGroup.Ungroupable = True
        End If
        _shapeCheckboxGroup.Lock.AgainstRotation = True
        _shapeCheckboxGroup.Lock.AgainstResize = True
        _shapeCheckboxGroup.Managed = True
        ' Reset so that the next drawing uses computed or cached positions again.
        MachineCreated = False
        If bCaption And Not m_strCaption = "" Then      ' put the caption ("". especially for bTemp)
            ' The group caption sits in the 26 times FontSize band reserved above the grid. It is
            ' added to the selection after the grouping, so it is not inside that group.
            _shapeCheckbox = xpd.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.polTextOnly, x, y - CInt(26 * xprefs.FontSize), x + 1, y + 1)
            _shapeCheckbox.Lock.AgainstResize = True
            _shapeCheckbox.Text.Plain = m_strCaption
            With _shapeCheckbox.Text.Font
                .Name = xprefs.FontTypeface
                If ((xprefs.FontStyle And Drawing.FontStyle.Bold) <> 0) Then
                    .Bold = True
                Else
                    .Bold = False
                End If
                If ((xprefs.FontStyle And Drawing.FontStyle.Italic) <> 0) Then
                    .Italic = True
                Else
                    .Italic = False
                End If
                .Strikethrough = False
                .Size = xprefs.FontSize
            End With
            _shapeCheckbox.SimpleTextFormat = True                  ' new enhancement for Ver.1: fixes not justifying, when caption width becomes less than height of text
            _shapeCheckbox.Lock.AgainstResize = True
            '
            ' configure the GT0 caption
            '
            Dim _colorCheckbox As Color = Drawing.Color.FromArgb(xprefs.FontColorInt)
            _shapeCheckbox.Line.Color = System.Convert.ToUInt32(Drawing.ColorTranslator.ToOle(_colorCheckbox))
            _shapeCheckbox.Line.Width = CInt(xprefs.LineWidth * TwipsPerPoint)
            _shapeCheckbox.AddToSelection()
        End If

        '   2012-04-10 - unlimited copy/paste - new feature request 
        If Not _shape Is Nothing Then

            '****************************************************************
            'Checks the original checkbox group shapes prefs and transfers them to the new checkbox group
            '****************************************************************
            With _shapeCheckboxGroup.Line
                ' Copies line, fill and shadow from the shape passed in onto the new outer group;
                ' pattern and texture are copied only when their value does not print as -1.
                .Color = _shape.Line.Color
                .DashPattern = _shape.Line.DashPattern
                .DashStyle = _shape.Line.DashStyle
                .Width = _shape.Line.Width
            End With

            _shapeCheckboxGroup.HasLine = _shape.HasLine

            With _shapeCheckboxGroup.Fill
                ._DefColor = _shape.Fill._DefColor
                .BackColor = _shape.Fill.BackColor
                .Color = _shape.Fill.Color
                .GradientAngle = _shape.Fill.GradientAngle
                If _shape.Fill.Pattern.ToString <> "-1" Then
                    .Pattern = _shape.Fill.Pattern
                End If
                .RotateGradient = _shape.Fill.RotateGradient
                If _shape.Fill.Texture.ToString <> "-1" Then
                    .Texture = _shape.Fill.Texture
                End If
                .Type = _shape.Fill.Type
            End With

            _shapeCheckboxGroup.IsFilled = _shape.IsFilled

            With _shapeCheckboxGroup.Shadow
                .Color = _shape.Shadow.Color
                .HasLens = _shape.Shadow.HasLens
                .OffsetX = _shape.Shadow.OffsetX
                .OffsetY = _shape.Shadow.OffsetY
                .Type = _shape.Shadow.Type
            End With
            _shapeCheckboxGroup.HasShadow = _shape.HasShadow
        End If

        ' Leaves the final group selected for the caller.
        _shapeCheckboxGroup.AddToSelection()
    End Sub

    ''' <summary>
    ''' Adds one PDF form field per checkbox at the position of its GTN shape. With Mutex set, every
    ''' field is a radio button under the group's PDF name, and they share one export-value array
    ''' applied after the loop. Otherwise each checkbox becomes its own checkbox field with its own
    ''' name and a single export value. Always returns True.
    ''' </summary>
    Public Overrides Function BuildPDFForm(ByRef xfields As AFORMAUTLib.Fields, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw, ByVal pagenum As Integer, ByVal xprefs As DrawingPrefs) As Boolean
        Dim _bRet As Boolean
        Dim x As Integer
        Dim mfcb As MFCheckbox
        Dim nHeight As Integer
        Dim nWidth As Integer
        Dim nLeft As Integer
        Dim nTopPt As Integer
        Dim _field As AFORMAUTLib.Field = Nothing
        Dim _shapeCheckbox As POLARDRAW20Lib.Shape = Nothing
        Dim _exportValues() As String
        Dim _lhshapes As Hashtable
        '
        ' this function select the group, and then "select" each individual checkbox component
        ' first, select our control
        _shapeCheckbox = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)
        xpd.ActivePage.Selection.Clear()
        _shapeCheckbox.AddToSelection()
        ' next, handle ungrouping business
        If _shapeCheckbox.Name <> "GT0" Then
            _shapeCheckbox.Ungroupable = False
            xpd.ActivePage.Selection.ShapeRange.Ungroup(True)            ' select it too, please
        End If

        ' the new method uses a hashtable keyed on shape name (works!) (total hack still)
        Dim _sr As POLARDRAW20Lib.ShapeRange = xpd.ActivePage.Selection.ShapeRange
        _lhshapes = New Hashtable                                       ' for each GT shape, x,y,t,l,h,w
        ' Indexes the selected parts by name; GT0 to GT(n-1) must each be present, because a
        ' missing one leaves Nothing and the position reads below then throw.
        For x = 1 To _sr.Count
            _shapeCheckbox = _sr.Item(x)
            _lhshapes.Item(_shapeCheckbox.Name) = _shapeCheckbox
        Next
        '
        '
        ReDim _exportValues(0)                                             ' we want NOTHING selected at the beginning
        If Mutex Then
            ' With Mutex set, the array has one slot per checkbox; the loop fills the slots and
            ' they are applied once at the end.
            ReDim _exportValues(m_aryCheckboxes.Count - 1)
        End If

        Dim strN As String
        For x = 0 To m_aryCheckboxes.Count - 1
            strN = "GT" & x
            mfcb = m_aryCheckboxes(x)
            _shapeCheckbox = _lhshapes.Item(strN)
            ' PDF coordinates run up from the bottom of the page, so the top is the page height
            ' (or the width in landscape) minus the shape's upper edge, divided by TwipsPerPoint,
            ' and the field spans down by nHeight. Min and Abs keep the result correct if Left and
            ' Right or Top and Bottom are reversed.
            nLeft = CInt(Math.Min(_shapeCheckbox.Left, _shapeCheckbox.Right) / TwipsPerPoint)
            If xpd.ActivePage.Landscape Then
                nTopPt = CInt((xpd.ActivePage.Width - Math.Min(_shapeCheckbox.Top, _shapeCheckbox.Bottom)) / TwipsPerPoint)
            Else
                nTopPt = CInt((xpd.ActivePage.Height - Math.Min(_shapeCheckbox.Top, _shapeCheckbox.Bottom)) / TwipsPerPoint)
            End If
            nWidth = CInt(Math.Abs(_shapeCheckbox.Width / TwipsPerPoint))
            nHeight = CInt(Math.Abs(_shapeCheckbox.Height / TwipsPerPoint))

            If Mutex Then
                ' Every radio button gets the same group name, so a viewer treats them as one
                ' choice; mfcb.Value becomes this button's export value in slot x.
                _field = xfields.Add(GetPDFSafeName(), "radiobutton", CShort(pagenum), nLeft, nTopPt, nLeft + nWidth, nTopPt - nHeight)
                _exportValues(x) = mfcb.Value
            Else
                _field = xfields.Add(mfcb.GetPDFSafeName(), "checkbox", CShort(pagenum), nLeft, nTopPt, nLeft + nWidth, nTopPt - nHeight)
                ' Only slot 0 is used here, so each field gets just its own value.
                _exportValues(0) = mfcb.Value

                _field.SetExportValues(_exportValues)                  ' these have to be inside the loop, as "exportValues" preserves state for all checkboxes
                xfields.ExecuteThisJavascript("this.resetForm(this.getField(""" & mfcb.GetPDFSafeName() & """));")
            End If

            Select Case m_nStyle
                Case CBStyleType.Stars
                    _field.Style = "star"
                Case Else
                    _field.Style = "check"
            End Select
        Next
        ' get ready for a call to create-a-group-with..() we might not be currently selected
        If Mutex Then
            ' _field is the last radio button added, and this runs only after the loop because the
            ' export array is complete only then.
            _field.SetExportValues(_exportValues)                       ' this should affect ALL the group's members
            xfields.ExecuteThisJavascript("this.resetForm(this.getField(""" & GetPDFSafeName() & """));")
        End If
        _bRet = True
        Return _bRet
    End Function

    ''' <summary>
    ''' Writes one CHECKBOX_GROUP element containing the group attributes and extent, optional
    ''' group-level preload DATA and the common XML, then one CHECKBOX child per checkbox in list
    ''' order with its own extent. XmlTextWriter accepts attributes only before child content, so
    ''' every group attribute is written before the first DATA element.
    ''' </summary>
    Public Sub WriteXML(ByVal xfile As Xml.XmlTextWriter, ByRef xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
        Dim nR As Integer
        Dim nB As Integer
        Dim nT As Integer
        Dim nL As Integer
        Dim fx As Single
        Dim fy As Single
        Dim i As Integer
        Dim fw As Single
        Dim fh As Single
        Dim strN As String
        Dim _lhshapes As Hashtable
        Dim _shapeCheckbox As POLARDRAW20Lib.Shape
        Dim mfcb As MFCheckbox
        Dim mfcb2 As MFCheckbox
        Dim _sr As POLARDRAW20Lib.ShapeRange
        '
        '   764 : 2002-04-18 - try/catch - crash during save
        '
        Try
            ' A failed lookup is reported to the user, logged and rethrown, which stops the save.
            _shapeCheckbox = xpd.ActivePage.Shapes.ItemFromID(m_nShapeID)       ' already could have been committed to XML
        Catch ex As Exception
            MFDMsgBox("Critial disconnect error in checkbox group '" & Name & "'", MsgBoxStyle.OkOnly)
            DumpException(ex)
            Throw ex
        End Try

        xfile.WriteStartElement("CHECKBOX_GROUP")
        xfile.WriteAttributeString("NAME", m_strName)
        xfile.WriteAttributeString("TAB_ORDER", CStr(m_nTabOrder))
        xfile.WriteAttributeString("DESCRIPTION", m_strDescription)
        xfile.WriteAttributeString("CAPTION", m_strCaption)

        '
        ' 2011-01-07  MiFormsLive deployment
        xfile.WriteAttributeString("WEBGROUP", m_strWebGroup)
        xfile.WriteAttributeString("WEBDESCRIPTION", m_strWebDescription)

        ' 2011-06-22 - new web tree node properties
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

        Select Case m_nWebInitialState
            Case 0
                xfile.WriteAttributeString("WEB_INITIAL_STATE", "EXPANDED_WHEN_NO_DATA")
            Case 1
                xfile.WriteAttributeString("WEB_INITIAL_STATE", "NEVER_EXPANDED")
            Case 2
                xfile.WriteAttributeString("WEB_INITIAL_STATE", "ALWAYS_EXPANDED")
        End Select
        If m_bWebCollapseOnEntry Then
            xfile.WriteAttributeString("WEB_COLLAPSE_ON_ENTRY", "YES")
        Else
            xfile.WriteAttributeString("WEB_COLLAPSE_ON_ENTRY", "NO")
        End If
        nL = _shapeCheckbox.Left
        nR = _shapeCheckbox.Right
        nT = _shapeCheckbox.Top
        nB = _shapeCheckbox.Bottom                 ' get chkbox group screen extent first
        ' Extent in shape units is multiplied by 0.001764 and written with two decimals; the
        ' smaller edge is the origin. Example: Left 2000 and Right 1000 give 1000 * 0.001764 =
        ' 1.764, written as "1.76".
        fx = CSng((Math.Min(nL, nR)) * (0.001764))
        fy = CSng((Math.Min(nT, nB)) * (0.001764))
        fw = CSng((Math.Abs(nR - nL)) * (0.001764))
        fh = CSng((Math.Abs(nB - nT)) * (0.001764))
        xfile.WriteAttributeString("POSITION", TalroVel.MiForms.Culture.SingleToString(fx, "0.00") & "," & TalroVel.MiForms.Culture.SingleToString(fy, "0.00"))
        xfile.WriteAttributeString("SIZE", TalroVel.MiForms.Culture.SingleToString(fw, "0.00") & "," & TalroVel.MiForms.Culture.SingleToString(fh, "0.00"))

        ' 2010-12-14 MiFormsLive deployment
        If m_bCarryover Then
            xfile.WriteAttributeString("CARRYOVER", "YES")
        End If

        If m_bMutex Then
            xfile.WriteAttributeString("MUTEX", "YES")
        Else
            xfile.WriteAttributeString("MUTEX", "NO")
        End If

        If Not m_strXPath = "" Then xfile.WriteAttributeString("XPATH", m_strXPath)

        ' The group extent must be read before this point, because from here on _shapeCheckbox is
        ' reassigned to the individual GT parts.
        xpd.ActivePage.Selection.Clear()       ' so group 0 is a solitary selection
        _shapeCheckbox.AddToSelection()           ' original group selection crap
        If String.Compare(_shapeCheckbox.Name, "GT0", StringComparison.Ordinal) <> 0 Then
            _shapeCheckbox.Ungroupable = False
            xpd.ActivePage.Selection.ShapeRange.Ungroup(True)            ' select it too, please
        End If
        _sr = xpd.ActivePage.Selection.ShapeRange
        _lhshapes = New Hashtable                                       ' for each GT shape, x,y,t,l,h,w
        For i = 1 To _sr.Count
            _shapeCheckbox = _sr(i)
            _lhshapes.Item(_shapeCheckbox.Name) = _shapeCheckbox
        Next

        ' In a mutex group, each checkbox marked DefaultValue adds a group-level DATA preload
        ' holding its value; several defaults give several DATA elements.
        If m_bMutex Then
            For i = 0 To m_aryCheckboxes.Count - 1
                mfcb = m_aryCheckboxes(i)
                If mfcb.DefaultValue Then
                    xfile.WriteStartElement("DATA")
                    xfile.WriteAttributeString("ENTRY_MODE", "PRELOAD")
                    xfile.WriteString(mfcb.Value)
                    xfile.WriteEndElement()
                End If
            Next
        End If

        WriteCommonXML(xfile, fx, fy, fw, fh, False)

        ' SEQ_NUM is the list index i, the same N used in the GTN name looked up here.
        For i = 0 To m_aryCheckboxes.Count - 1
            strN = "GT" & i
            _shapeCheckbox = _lhshapes.Item(strN)
            mfcb2 = m_aryCheckboxes(i)
            nL = _shapeCheckbox.Left
            nR = _shapeCheckbox.Right
            nT = _shapeCheckbox.Top
            nB = _shapeCheckbox.Bottom
            fx = CSng((Math.Min(nL, nR)) * (0.001764))
            fy = CSng((Math.Min(nT, nB)) * (0.001764))
            fw = CSng((Math.Abs(nR - nL)) * (0.001764))
            fh = CSng((Math.Abs(nB - nT)) * (0.001764))

            xfile.WriteStartElement("CHECKBOX")
            xfile.WriteAttributeString("NAME", mfcb2.Name)
            xfile.WriteAttributeString("CAPTION", mfcb2.Caption)
            xfile.WriteAttributeString("SEQ_NUM", CStr(i))
            xfile.WriteAttributeString("POSITION", TalroVel.MiForms.Culture.SingleToString(fx, "0.00") & "," & TalroVel.MiForms.Culture.SingleToString(fy, "0.00"))
            xfile.WriteAttributeString("SIZE", TalroVel.MiForms.Culture.SingleToString(fw, "0.00") & "," & TalroVel.MiForms.Culture.SingleToString(fh, "0.00"))
            xfile.WriteAttributeString("VALUE", mfcb2.Value)
            ' 2010-11-15: mifomrslive - caputure default values from directly within form paper
            If mfcb2.Carryover Then
                xfile.WriteAttributeString("CARRYOVER", "YES")
            End If

            ' Each checkbox's own DATA is written whether or not the group is mutex, so in a mutex
            ' group a default value appears both here and at group level.
            If mfcb2.DefaultValue Then
                xfile.WriteStartElement("DATA")
                xfile.WriteAttributeString("ENTRY_MODE", "PRELOAD")
                xfile.WriteString(mfcb2.Value)
                xfile.WriteEndElement()
            End If

            mfcb2.WriteCommonXML(xfile, fx, fy, fw, fh, True)

            xfile.WriteEndElement()
        Next i
        xfile.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Returns generated Visual Basic source that enforces Required, or an empty string when
    ''' Required is False. A mutex group tests its own value for non-empty; otherwise the
    ''' requirement is met when any child has a non-empty value. Example for children Q_000 and
    ''' Q_001: Me.FormControlRequired(_Q, ((_Q_000.Value &lt;&gt; "") _ then a line break and Or
    ''' (_Q_001.Value &lt;&gt; "")).
    ''' </summary>
    Public Overrides Function BuildAutoScript() As String
        Dim sb As New Text.StringBuilder
        If Required Then
            If m_bMutex Then
                sb.Append("       Me.FormControlRequired(_" & m_strName & ", (_" & m_strName & ".Value <> """"))" & vbCrLf)
            Else
                sb.Append("       Me.FormControlRequired(_" & m_strName & ", (")
                Dim cnt As Integer = 0
                For Each mfcb As MFCheckbox In m_aryCheckboxes
                    cnt += 1
                    sb.Append("(_" & mfcb.Name & ".Value <> """")")
                    ' The continuation and Or go between items only, so none follows the last
                    ' checkbox.
                    If cnt < m_aryCheckboxes.Count Then
                        sb.Append(" _" & vbCrLf & _
                                  "              Or ")
                    End If
                Next
                sb.Append("))" & vbCrLf)
            End If
        End If

        Return sb.ToString
    End Function

End Class
