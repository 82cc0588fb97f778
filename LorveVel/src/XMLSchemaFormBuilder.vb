Imports LorveVel.Globals

Imports System.Text.RegularExpressions


''' <summary>
''' Lays out controls left to right in rows, moving down the page and adding pages as needed. It
''' keeps a stack of open section boxes that can span pages.
''' </summary>
Public Class XMLSchemaFormBuilder
    ''' <summary>
    ''' _lasty is the top of the current row. _nextx is where the next item on that row may start.
    ''' _nexty is the first free y below everything placed on this page.
    ''' </summary>
    Private _lasty As Integer
    Private _nextx As Integer
    Private _nexty As Integer
    Private _maxx As Integer
    Private _maxy As Integer
    Private _lmargin As Integer
    Private _tmargin As Integer
    Private _nCTWidth As Integer
    Private _nCTHeight As Integer
    Private _nCTInset As Integer
    Private _nCBWidth As Integer
    Private _nCBHeight As Integer
    Private _nCBInset As Integer
    Private _nCaptionVSpace As Integer
    Private _nVSpacing As Integer
    Private _nHSpacing As Integer

    Private _xPage As MFFormPage                       ' Form Page
    Private _xForm As MFForm                                       ' Form
    Private _xFV As FormView                                       ' FormView
    Private _xRootIE As XMLInstanceElement = Nothing          ' root element of schema doc
    Private _xControlsToIE As New Hashtable                    ' map form controls to instance elements
    Private _xAvailableSlots As New ArrayList                  ' list of empty areas to be filled


    Private _bSectionHeaders As Boolean = True               ' display headers for groups of fields in form

    Public Property SectionHeaders() As Boolean
        Get
            SectionHeaders = _bSectionHeaders
        End Get
        Set(ByVal Value As Boolean)
            _bSectionHeaders = value
        End Set
    End Property

    Private _xFormXPathList As Hashtable                       ' hashtable of xpaths added using FormBuilder
    Private _xTreeXpathHash As Hashtable                       ' track tree xpaths to detect deleted controls

    Private _bSectionBoxes As Boolean = True                   ' boxes section off sections of form
    Public Property SectionBoxes() As Boolean
        Get
            SectionBoxes = _bSectionBoxes
        End Get
        Set(ByVal Value As Boolean)
            _bSectionBoxes = value
        End Set
    End Property

    Private _fSectionHeaderSize As Single = 1.2 ' font scale of section headers vs body font size
    Public Property SectionHeaderSize() As Single
        Get
            SectionHeaderSize = _fSectionHeaderSize
        End Get
        Set(ByVal Value As Single)
            _fSectionHeaderSize = value
        End Set
    End Property

    Private _bSectionHeaderBold As Boolean = True              ' use bold font for section headers
    Public Property SectionHeaderBold() As Boolean
        Get
            SectionHeaderBold = _bSectionHeaderBold
        End Get
        Set(ByVal Value As Boolean)
            _bSectionHeaderBold = value
        End Set
    End Property

    Private _bSectionHeaderLines As Boolean = True             ' draw underlines for section headers
    Public Property SectionHeaderLines() As Boolean
        Get
            SectionHeaderLines = _bSectionHeaderLines
        End Get
        Set(ByVal Value As Boolean)
            _bSectionHeaderLines = value
        End Set
    End Property

    Private _nSectionIndent As Integer = 180                   ' indent for children of section headers
    Public Property SectionIndent() As Integer
        Get
            SectionIndent = _nSectionIndent
        End Get
        Set(ByVal Value As Integer)
            _nSectionIndent = value
        End Set
    End Property
    ''' <summary>
    ''' A stack of open boxes, outermost first. Only the location is set until a box is closed.
    ''' </summary>
    Private _xSectionBoxes As New ArrayList                    ' track section boxes as we go so far
    Private _nCurrentIndent As Integer = 0                     ' amount to indent from left margin


#Region "Basic Positioning Methods"

    Sub New(ByVal xfv As FormView, ByVal xform As MFForm, _
        ByVal nWidth As Integer, ByVal nHeight As Integer, _
        ByVal nLMargin As Integer, ByVal nRMargin As Integer, _
        ByVal nTMargin As Integer, ByVal nBMargin As Integer)

        _xFV = xfv
        _xForm = xform

        ' derived max sizes;
        _lmargin = nLMargin
        _tmargin = nTMargin
        ' _maxx and _maxy are the right and bottom limits inside the margins.
        _maxx = nWidth - nRMargin
        _maxy = nHeight - nBMargin

        _nextx = _lmargin
        _nexty = _tmargin
        _lasty = _tmargin

        ' set useful variables
        If GetCTGeometry(_xForm.DPrefs.CTGeometry, _nCTWidth, _nCTHeight, _nCTInset) Then
            ' "/" divides as floating point and the result is rounded to Integer. For example,
            ' height 50 gives 17. Both spacings stay 0 if the geometry cannot be read.
            _nVSpacing = _nCTHeight / 3
            ' The horizontal gap between controls on a row is one cell width.
            _nHSpacing = _nCTWidth
        End If
        If GetCBGeometry(_xForm.DPrefs.CBGeometry, _nCBWidth, _nCBHeight, _nCBInset) Then
            ' Nothing to do here now
        End If

        Dim xfc As New MFFormControl
        ' The caption space is measured once, using a temporary control and the form's
        ' preferences.
        _nCaptionVSpace = xfc.GetCaptionVSpace(_xForm.DPrefs)
    End Sub


    ' add a page to current form
    Private Sub AddPage()

        ' draw line segments for open boxes so they can span pages
        CloseOpenBoxes(_nexty)

        ' clear selection object
        CType(CType(_xFV.PDCtl.ActivePage, POLARDRAW20Lib.IPDPage).Selection, POLARDRAW20Lib.IPDSelection).Clear()

        ' add a page after this one
        _xForm.InsertPageAfter()
        ' The page is activated before anything is drawn on it.
        _xFV.GotoPage(_xFV.PageNum + 1, True)

        ' reset positioning variables
        _nextx = _lmargin
        _nexty = _tmargin
        _lasty = _tmargin

        ' reopen boxes on new page
        ReopenBoxes(_tmargin)

    End Sub

    ' determine current y position for subsequent items
    ' includes basic layout algorith
    Private Sub GetNextPosition(ByVal w As Integer, ByVal h As Integer, ByRef x As Integer, ByRef y As Integer, _
        Optional ByVal bBox As Boolean = False)

        Dim xStartX As Integer
        ' Section indent trumps box border if both drawn
        If bBox Then
            ' Boxes start one section indent left of the content they enclose.
            xStartX = _lmargin + _nCurrentIndent
        Else
            xStartX = _lmargin + _nCurrentIndent + _nSectionIndent
        End If

        ' check if we have exceeded width of page
        If _nextx + w > _maxx - _nCurrentIndent Then
            x = xStartX

            ' check if we need a new page
            If h > 0 And _nexty + h > _maxy Then
                AddPage()
            End If
            y = _nexty  ' skip down to next free space

        Else ' may be room on this line
            x = _nextx

            ' check if we need a new page
            If h > 0 And _lasty + h > _maxy Then
                AddPage()
                y = _nexty
                x = xStartX
            Else
                y = _lasty
            End If
        End If

        ' calculate location of next element
        _nextx = x + w + _nHSpacing
        _lasty = y
        ' _nexty represents highest y position of item I have added on this page so far
        If _nexty < y + h + _nVSpacing Then _nexty = y + h + _nVSpacing

    End Sub

#End Region


    Private Function MatchHandler(ByVal m As Match) As String
        ' Group 1 is the empty word boundary and group 2 is the lowercase letter, which is
        ' upper-cased.
        Return m.Groups(1).Value + m.Groups(2).Value.ToUpper()
    End Function

    ' convert fieldname into user friendly caption
    Private Function GetFieldCaption(ByVal strFieldName As String) As String
        Dim strCaption As String = strFieldName
        ' For example, "firstName_of_item" becomes "first Name_of_item", then "first Name of
        ' item", then "First Name Of Item".
        strCaption = Regex.Replace(strCaption, "(\p{Ll})(\p{Lu})", "$1 $2")
        strCaption = Regex.Replace(strCaption, "_+", " ")
        strCaption = Regex.Replace(strCaption, "(\b)(\p{Ll})", AddressOf MatchHandler)
        Return strCaption
    End Function

    Private Function GetTreeNodeDepth(ByVal n As TreeNode) As Integer
        Dim nDepth As Integer = 0
        ' The root node has depth 0.
        While (n.Parent IsNot Nothing)
            n = n.Parent
            nDepth += 1
        End While
        Return nDepth
    End Function

    ''' <summary>
    ''' Logs the xpaths of all descendants depth-first, not the element itself.
    ''' </summary>
    Private Sub DisplayTree(ByVal xie As XMLInstanceElement)
        If xie Is Nothing Then Exit Sub

        For Each xie2 As XMLInstanceElement In xie.Children
            LogLine(xie2.XPath)
            DisplayTree(xie2)
        Next
    End Sub

    Private Sub InitXPathLists()

        Dim bFormUsed As Boolean = False

        _xFormXPathList = New Hashtable
        _xTreeXpathHash = New Hashtable

        ' add all formxpaths for existing controls to hashtable in order to detect deleted controls
        For Each xpage As MFFormPage In _xForm.Pages
            For Each xfc As MFFormControl In xpage.ControlList
                If xfc.XPath <> "" Then
                    Try
                        ' detect that the form is used, disallow subsequent section boxes and section titles
                        bFormUsed = True
                        ' Hashtable.Add throws on a duplicate key, so only the first control per
                        ' xpath is kept. bFormUsed is still set for the duplicate.
                        _xFormXPathList.Add(xfc.XPath, xfc)
                    Catch ex As Exception
                    End Try
                End If
            Next
        Next

        ' if the form has objects and has xpaths then don't allow section titles or boxes
        ' to avoid mixing them up with objects.
        If bFormUsed Then
            ' This overrides any values set through the SectionHeaders and SectionBoxes
            ' properties.
            _bSectionHeaders = False
            _bSectionBoxes = False
        End If

    End Sub

    ' Initialize start points
    Private Sub InitStartPoint()

        ' go to last page of form
        _xFV.GotoPage(_xForm.PageCount - 1, False)

        ' adjust _Y
        ' if objects exist on current page advance beyond them
        Dim nShapeCnt As Integer = CType(CType(_xFV.PDCtl.ActivePage, POLARDRAW20Lib.IPDPage).Shapes, POLARDRAW20Lib.IPDShapes).Count
        Dim i As Integer

        If nShapeCnt > 0 Then
            _nextx = _lmargin
            For i = 1 To nShapeCnt
                ' Shape items are read with indices 1 through Count.
                Dim s As POLARDRAW20Lib.Shape = CType(CType(_xFV.PDCtl.ActivePage, POLARDRAW20Lib.IPDPage).Shapes, POLARDRAW20Lib.IPDShapes).Item(i)
                ' Takes the larger of Top and Bottom, so shapes count whichever way round their
                ' coordinates are. The start is _lasty, so the result is never above the top
                ' margin.
                _lasty = Math.Max(Math.Max(s.Top, s.Bottom), _lasty)
            Next
            ' New items start on a fresh row below the lowest existing shape.
            _lasty = _lasty + _nVSpacing
            _nexty = _lasty
        End If

    End Sub

    Private Sub RemoveDeletedControls()
        Dim index As Integer = 0
        For Each xpage As MFFormPage In _xForm.Pages
            Dim ctlList As New ArrayList
            For Each xfc As MFFormControl In xpage.ControlList
                ' Controls with no XPath are never removed here.
                If ((xfc.XPath <> "") Or (xfc.XPath = "Schema_Remove")) AndAlso (Not _xTreeXpathHash.Contains(xfc.XPath)) Then
                    ctlList.Add(xfc)
                End If
            Next
            ' Controls are collected first and removed afterwards so that ControlList is not
            ' changed while it is enumerated.
            For Each xfc As MFFormControl In ctlList
                _xFV.RemoveFormControl(index, xfc)
            Next
            ' index follows the order of _xForm.Pages and is passed as the page index.
            index = index + 1
        Next
    End Sub
#Region "Tree Traversal Methods"

    ' create form layout for current tree
    Public Sub CreateTree(ByVal xtree As XMLInstanceTree)

        InitXPathLists()
        InitStartPoint()

        RCreateTree(xtree.Root, 0)

        ' This must run after the traversal, because only then does _xTreeXpathHash hold every
        ' active xpath.
        RemoveDeletedControls()

        ' clear selection object
        CType(CType(_xFV.PDCtl.ActivePage, POLARDRAW20Lib.IPDPage).Selection, POLARDRAW20Lib.IPDSelection).Clear()

    End Sub

    ' Traverse the XMLInstanceTree 
    Private Sub RCreateTree(ByVal xie As XMLInstanceElement, ByVal nDepth As Integer)

        ' Inactive elements and their whole subtree are never entered in _xTreeXpathHash, so their
        ' existing controls are removed afterwards.
        If Not xie.Active Then Exit Sub ' skip elements that aren't active in the current subform

        If xie.Simple Then
            ' create control

            ' keep track of xpaths added in order to delete unused controls
            If Not _xTreeXpathHash.ContainsKey(xie.XPath) Then
                _xTreeXpathHash.Add(xie.XPath, 1)
            End If

            ' look for existing formcontrol for this element
            If Not _xFormXPathList.Contains(xie.XPath) Then
                AddFormControl(xie, xie.SelectedControlType.ControlType)
            Else
                Dim xfc As MFFormControl = _xFormXPathList(xie.XPath)
                ' check if controltype has changed
                If xfc.GetType().ToString().Substring(xfc.GetType().ToString().LastIndexOf(".") + 1) <> xie.SelectedControlType.ControlType Then
                    ' The old control is marked so that RemoveDeletedControls removes it, since
                    ' this marker is not a tree xpath. The replacement takes its X and Y.
                    xfc.XPath = "Schema_Remove"
                    _xFormXPathList.Remove(xie.XPath)
                    AddFormControl(xie, xie.SelectedControlType.ControlType, xfc.X, xfc.Y)
                End If
            End If
        Else ' Complex
            ' start a box around group below
            Dim bIsContainer As Boolean = True
            ' Choice, union, sequence and all compositors get no heading or box. Their children
            ' lay out inside the parent's section.
            If xie.IsChoice Or xie.IsUnion Or xie.IsSequence Or xie.IsAll Then
                bIsContainer = False
            End If

            ' place a new header at current depth and where appropriate
            If bIsContainer Then
                AddGroupHeading(GetFieldCaption(xie.Name), nDepth)
            End If

            ' traverse the children:
            For Each xie2 As XMLInstanceElement In xie.Children
                RCreateTree(xie2, nDepth + 1)
            Next

            ' close box if element isn't at root level
            If bIsContainer AndAlso nDepth > 0 Then
                FinishSectionBox()
            End If
        End If

    End Sub

#End Region


#Region "Draw Forms Layout elements"

    ' start a box
    Private Sub StartSectionBox(ByVal x As Integer, ByVal y As Integer)
        If Not _bSectionBoxes Then Exit Sub
        Dim r As New Rectangle
        r.Location = New Point(x, y)
        ' save a new section box with start point in lower left corner
        _xSectionBoxes.Add(r)
    End Sub

    ' complete the box (Look for the previous tall boundary on the stack)
    Private Sub FinishSectionBox()
        If Not _bSectionBoxes Then Exit Sub
        Dim r As Rectangle = _xSectionBoxes(_xSectionBoxes.Count - 1)

        ' get the ending x and y 
        Dim x, y As Integer
        ' The width of _maxx always forces a new row and the zero height never triggers a page
        ' break, so y is the first free line below the section's content. _nextx is pushed past
        ' the right edge, so the next item also starts a new row.
        GetNextPosition(_maxx, 0, x, y, True)

        ' The right edge steps back by the indent of the enclosing level. For example, with _maxx
        ' 2000, _nCurrentIndent 360 and _nSectionIndent 180, the box ends at x 1820.
        r.Size = New Size(_maxx - (_nCurrentIndent - _nSectionIndent) - r.Left, y - r.Top)

        ' draw the box
        DrawSectionBox(r)

        ' remove the section box from the stack
        _xSectionBoxes.RemoveAt(_xSectionBoxes.Count - 1)

        ' Undoes the indent added by AddGroupHeading for the same element. The pop above relies on
        ' that heading having pushed a box, which happens only for containers below the root.
        _nCurrentIndent -= _nSectionIndent

    End Sub

    ' draw a box using PD
    Private Sub DrawSectionBox(ByVal xrect As Rectangle)

        If Not _bSectionBoxes Then Exit Sub

        Dim s As POLARDRAW20Lib.IPDShape = _
            CType(CType(_xFV.PDCtl.ActivePage, POLARDRAW20Lib.IPDPage).Shapes, POLARDRAW20Lib.IPDShapes). _
            Add(POLARDRAW20Lib.polShapeType.pdShapeRectangle, _
            xrect.Left, xrect.Top, xrect.Right, xrect.Bottom)

        CType(s.Line, POLARDRAW20Lib.IPDLine).Color = Convert.ToUInt32(ColorTranslator.ToOle(Color.FromArgb(_xForm.DPrefs.LineColorInt)))
        CType(s.Line, POLARDRAW20Lib.IPDLine).Width = _xForm.DPrefs.LineWidth

        s.IsFilled = False

    End Sub


    ' Close off any open boxes (at end of a page)
    Private Sub CloseOpenBoxes(ByVal y As Integer)

        If Not _bSectionBoxes Then Exit Sub

        ' copy stack to an array list so it can be easily reversed
        Dim xList As New ArrayList
        For Each b As Rectangle In _xSectionBoxes
            xList.Add(b)
        Next
        ' The copy is reversed so the innermost box is drawn first. Each outer box is one section
        ' indent wider and _nCaptionVSpace lower, so nested borders do not overlap.
        xList.Reverse()

        ' create some constants to make the next part easier
        Dim nOldIndent As Integer = _nCurrentIndent - _nSectionIndent
        For Each b As Rectangle In xList
            ' draw the box
            b.Size = New Size(_maxx - nOldIndent - b.Left, y - b.Top)
            DrawSectionBox(b)

            ' increment y and reduce the indent
            y = y + _nCaptionVSpace
            nOldIndent = nOldIndent - _nSectionIndent
        Next

    End Sub

    ' Open boxes that span pages
    Private Sub ReopenBoxes(ByVal y As Integer)
        ' copy SectionBox that are open on previous page to the new one
        Dim xNewBoxList As New ArrayList
        Dim xb As Rectangle
        ' calculate indent for current list
        Dim nNonBoxIndent As Integer = _lmargin + _nSectionIndent
        For Each xb In _xSectionBoxes
            ' create a new Rectangle with correct indentation
            Dim r As New Rectangle()
            r.Location = New Point(nNonBoxIndent, y)
            xNewBoxList.Add(r)

            y = y + _nVSpacing
            nNonBoxIndent = nNonBoxIndent + _nSectionIndent
        Next

        ' update _nexty to handle opening boxes
        _nexty = y
        ' update _lasty in case no subsequent item is to be placed followed by a close box call
        _lasty = _nexty

        ' copy section boxes so far to new section boxes so they can span pages
        _xSectionBoxes = xNewBoxList
    End Sub

    Private Sub AddGroupHeading(ByVal strCaption As String, ByVal nDepth As Integer)
        If Not _bSectionHeaders Then Exit Sub

        Dim w, h, x, y As Integer
        ' A width past _maxx forces the heading onto a new row. It also leaves _nextx past the
        ' edge, so the first child starts on the row below.
        w = _maxx + 1 ' dummy width splits line to start on new line
        ' The height is the scaled header font size plus the caption space.
        h = _xForm.DPrefs.FontSize * _fSectionHeaderSize + _nCaptionVSpace
        GetNextPosition(w, h, x, y, False)

        ' start a box
        If nDepth > 0 Then
            ' The box's top-left corner is one section indent left of the heading and level with
            ' its top.
            StartSectionBox(x - _nSectionIndent, y)
        End If

        ' display caption text in template
        Dim s As POLARDRAW20Lib.IPDShape = CType(CType(_xFV.PDCtl.ActivePage, POLARDRAW20Lib.IPDPage).Shapes, POLARDRAW20Lib.IPDShapes).AddText(strCaption, x, y)
        s.SimpleTextFormat = True

        CType(s.Line, POLARDRAW20Lib.IPDLine).Color = Convert.ToUInt32(ColorTranslator.ToOle(Color.FromArgb(_xForm.DPrefs.FontColorInt)))

        CType(CType(s.Text, POLARDRAW20Lib.IPDText).Font, POLARDRAW20Lib.IPDFont).Name = _xForm.DPrefs.FontTypeface
        CType(CType(s.Text, POLARDRAW20Lib.IPDText).Font, POLARDRAW20Lib.IPDFont).Size = _xForm.DPrefs.FontSize * _fSectionHeaderSize

        If _bSectionHeaderBold Then
            CType(CType(s.Text, POLARDRAW20Lib.IPDText).Font, POLARDRAW20Lib.IPDFont).Bold = True
        Else
            ' When bold is not forced, it follows the body font style.
            CType(CType(s.Text, POLARDRAW20Lib.IPDText).Font, POLARDRAW20Lib.IPDFont).Bold = (_xForm.DPrefs.FontStyle And FontStyle.Bold) <> 0
        End If
        CType(CType(s.Text, POLARDRAW20Lib.IPDText).Font, POLARDRAW20Lib.IPDFont).Italic = (_xForm.DPrefs.FontStyle And FontStyle.Italic) <> 0

        If _bSectionHeaderLines Then
            ' draw line, move down bottom plus 10% height
            Dim nLineY As Integer = s.Bottom + 0.1 * s.Height
            ' The line spans between the indented margins before the indent for children is added.
            s = CType(CType(CType(_xFV.PDCtl.ActivePage, POLARDRAW20Lib.IPDPage).Shapes, POLARDRAW20Lib.IPDShapes).AddLine(_lmargin + _nCurrentIndent, nLineY, _maxx - _nCurrentIndent, nLineY), POLARDRAW20Lib.Shape)
            CType(s.Line, POLARDRAW20Lib.IPDLine).Color = Convert.ToUInt32(ColorTranslator.ToOle(Color.FromArgb(_xForm.DPrefs.LineColorInt)))
            CType(s.Line, POLARDRAW20Lib.IPDLine).Width = _xForm.DPrefs.LineWidth
        End If

        ' Indent progressive children
        _nCurrentIndent += _nSectionIndent
    End Sub

#End Region


#Region "Add Form Controls"

    ' Add form control
    ' Basic layout algorith
    Private Function AddFormControl(ByVal xie As XMLInstanceElement, ByVal strtype As String) As MFFormControl
        ' (0, 0) means "place automatically". A control passed with both coordinates 0 is laid out
        ' anew.
        Return AddFormControl(xie, strtype, 0, 0)
    End Function

    Private Function AddFormControl(ByVal xie As XMLInstanceElement, ByVal strtype As String, ByVal X As Integer, ByVal Y As Integer) As MFFormControl
        Dim xfc As MFFormControl
        Dim xpath As String = xie.XPath
        If strtype = "MFCTextGroup" Then
            xfc = AddCTextGroup(xie, X, Y)
        ElseIf strtype = "MFCheckboxGroup" Then
            xfc = AddCheckboxGroup(xie, X, Y)
        ElseIf strtype = "MFPicklist" Then
            xfc = AddPicklist(xie, X, Y)
        Else
            xfc = AddBasicFormControl(xie, strtype, X, Y)
        End If

        ' FixedValue takes precedence over DefaultValue when both are set.
        If xie.FixedValue <> "" Then
            ' Elements with FixedValue definitions are prefilled in the MFPrimer
            xfc.Prefill = xie.FixedValue

            ' In addition, controls have that value as their FixedValue attribute to force that value
            ' (so that the DE cannot get it wrong after modifying an earlier response that might result 
            ' in a calculation changing the value of the current field.)
            xfc.FixedValue = xie.FixedValue
        ElseIf xie.DefaultValue <> "" Then
            ' Elements with a defaultValue definition are prefilled in the MFPrimer.
            xfc.Prefill = xie.DefaultValue
        End If

        ' assign xpath to keep it consistent:
        xfc.XPath = xpath
        ' send a reference
        xie.FormControl = xfc

        Return xfc

    End Function

    ' create a compound textgroup formcontrol of specified type, and template
    Private Function AddCTextGroup(ByVal xie As XMLInstanceElement, ByVal X As Integer, ByVal Y As Integer) As MFCTextGroup
        Dim ctg As New MFCTextGroup
        ctg.Name = xie.GetFieldName()
        ctg.Caption = GetFieldCaption(xie.Name)
        ctg.Template = xie.TextFieldTemplate

        'date-time format of broken down components of a date/time
        ctg.DateFormat = xie.DateTimeFormat

        ' Set the IncludeTemplateChars property if the template contains anything not to be replaced
        ' from user input and ignores any final repetition because the datacapture part of the
        ' mffile containing responses won't know the number of repetitions entered by the user.
        ' Default behaviour is to assume *.* string throughout including literal text, even though
        ' this will usually require a customlexicon to be defined in the mffile to handle such
        ' an alphanumeric response in data capture.

        Dim xList As ArrayList = TalroVel.MiForms.CharSpec.GetCharSpecs(ctg.Template)
        For Each xCS As TalroVel.MiForms.CharSpec In xList
            If xCS.CharFmt = TalroVel.MiForms.CharSpec.CharFormat.Unknown Then
                ctg.IncludeTemplateChars = True
                Exit For
            End If
        Next
        ' Only decimal, float and double count as numbers. Integer root types do not.
        ctg.TreatAsNumber = (xie.SchemaSimpleType.RootType = "decimal" Or xie.SchemaSimpleType.RootType = "float" Or xie.SchemaSimpleType.RootType = "double")

        ctg.SizeX = _nCTWidth
        ctg.SizeY = _nCTHeight
        ctg.Inset = _nCTInset
        ctg.Style = _xForm.DPrefs.CTStyle

        ' calculate size of control (width, height) before asking for location

        Dim nCaptionHeight As Integer
        Dim nTextWidth As Integer

        nCaptionHeight = _nCTHeight + _nCaptionVSpace
        ' One cell per char spec in the template. For example, 8 specs with a width of 40 give
        ' 320.
        nTextWidth = xList.Count * ctg.SizeX

        If X = 0 And Y = 0 Then
            GetNextPosition(nTextWidth, nCaptionHeight, X, Y, False)
        End If

        ' consider patterns property to define template pattern
        If xie.Patterns <> "" Then
            ' strip out all but last pattern for now
            Dim strPattern As String = ""
            ' Only the text after the last ';' is used, so "a;b;c" yields "c".
            If xie.Patterns.IndexOf(";") = -1 Then
                strPattern = xie.Patterns
            Else
                strPattern = xie.Patterns.Substring(xie.Patterns.LastIndexOf(";") + 1)
            End If

            ' create SpellCheck custom lexicon
            Dim xlex As New MFCustomLexicon
            xlex.LexType = MFCustomLexicon.CustomLexiconType.RegularExpression
            xlex.Name = ctg.Name & "_SchemaGenerated"
            ' search to see if the customLexicon already exists
            Dim bDoesLexiconExist As Boolean = False
            For Each xlex2 As MFCustomLexicon In _xFV.Form.CustomLexica
                If xlex2.Name = xlex.Name Then
                    bDoesLexiconExist = True
                    Exit For
                End If
            Next
            ' The control's custom lexicon setting is always assigned. The lexicon is added only
            ' when no lexicon of this name exists yet.
            ctg.Lexicon = MFCTextGroup.CTextFieldLexicon.Custom
            ctg.CustomLexicon = xlex.Name
            If Not bDoesLexiconExist Then
                xlex.Wordlist = strPattern
                ' replace digit and alpha symbols with regex equivalents
                xlex.Wordlist = xlex.Wordlist.Replace("\d", "[0-9]")
                xlex.Wordlist = xlex.Wordlist.Replace("\a", "[A-Z]")
                ' add to form collection. Note: DE should offer opportunity to save this Lexicon in a file
                _xFV.Form.CustomLexica.Add(xlex)
            End If
        End If

        ' create the new textgroup in the Designer at the next position
        _xFV.AddCTextGroup(X, Y, ctg, True, False, 1)


        Return ctg
    End Function


    ' create a checkboxgroup formcontrol of specified type and a list of checkboxes
    Private Function AddCheckboxGroup(ByVal xie As XMLInstanceElement, ByVal X As Integer, ByVal Y As Integer) As MFCheckboxGroup
        Dim ckg As New MFCheckboxGroup
        ckg.Name = xie.GetFieldName()
        ckg.Caption = GetFieldCaption(xie.Name)
        ' Mutex makes the group single-choice.
        ckg.Mutex = True

        ckg.SizeX = _nCBWidth
        ckg.SizeY = _nCBHeight
        ckg.Inset = _nCBInset
        ckg.Style = _xForm.DPrefs.CBStyle

        Dim nHgap As Integer = 5
        Dim nVgap As Integer = 0

        ' Deal with if there are no options (i.e. boolean with no options)
        If xie.Options.Count = 0 Then
            If xie.RootType = "boolean" Then
                Dim xcb As New MFCheckbox
                xcb.Caption = "true"
                xcb.Value = "true"
                xcb.ShowCaption = False
                ckg.Checkboxes.Add(xcb)
            End If

        Else
            For Each ostr As String In xie.Options
                Dim xcb As New MFCheckbox
                xcb.Caption = ostr
                xcb.Value = xcb.Caption
                xcb.ShowCaption = True
                ckg.Checkboxes.Add(xcb)
            Next
        End If

        ' calculate size of control (width, height) before asking for location
        Dim xrect As Rectangle = _xFV.GetCheckboxGroupGeometry(ckg, True, nHgap, nVgap, True) ' use preset size for runtime
        If X = 0 And Y = 0 Then
            GetNextPosition(xrect.Width, xrect.Height, X, Y, False)
        End If

        ' create the new checkboxgroup in the Designer at the next position
        _xFV.AddCheckboxGroup(X, Y, ckg, True, nHgap, nVgap, True, False)

        Return ckg
    End Function

    ' create a picklist formcontrol of specified type with a list of picklistvalues
    Private Function AddPicklist(ByVal xie As XMLInstanceElement, ByVal X As Integer, ByVal Y As Integer) As MFPicklist

        ' create the base MFFormControl
        Dim xpl As MFPicklist = AddBasicFormControl(xie, "MFPicklist", X, Y)

        ' get options from instance element
        Dim xarr As ArrayList = xie.GetOptionsList(100)

        'Datapath Element
        Dim xdp As New MFDatapath
        xdp.Type = MFDatapath.DPType.DPStatic
        xdp.Name = xpl.Name

        Dim xdm As New MFDatamap
        xdm.MiField = xpl.Name
        xdm.CustField = xpl.Name
        xdp.Datamaps.Add(xdm)

        ' Each option becomes its own tuple holding a single item.
        For Each s As String In xarr

            Dim xpv As New MFPicklistValueTuple
            Dim xitem As New MFPicklistValueTupleItem
            xitem.Value = s
            xpv.Tuples.Add(xitem)

            xpl.ValueTuples.Add(xpv)
        Next
        ' skip DPConnections and Calculate elements for now
        Return xpl
    End Function

    ' create a text formcontrol of specified type
    Private Function AddBasicFormControl(ByVal xie As XMLInstanceElement, ByVal strtype As String, ByVal X As Integer, ByVal Y As Integer) As MFFormControl
        Dim xfc As New MFFormControl
        ' The name must include the namespace for Type.GetType. An unknown type name makes GetType
        ' return Nothing, and CreateInstance then throws.
        xfc = System.Activator.CreateInstance(System.Type.GetType("LorveVel." & strtype)) ' must have LorveVel prefixed to use "Type.GetType" command

        ' assign a name and caption
        xfc.Name = xie.GetFieldName()
        xfc.Caption = GetFieldCaption(xie.Name)

        ' calculate size of control (width, height) before asking for location
        ' The following are thought to be typical values in the context of a normal width label
        Dim nCaptionHeight As Integer
        Dim nTextWidth As Integer

        nCaptionHeight = _nCTHeight + xfc.GetCaptionVSpace(_xForm.DPrefs)
        ' The width is fixed at 12 cells. For example, a cell width of 40 gives 480.
        nTextWidth = _nCTWidth * 12

        ' move down to next available slot
        If X = 0 And Y = 0 Then
            GetNextPosition(nTextWidth, nCaptionHeight, X, Y, False)
        End If

        ' create the new FormControl in the Designer at the next position
        _xFV.AddBasicShape(xfc, xfc.Name, X, Y, X + nTextWidth, Y + nCaptionHeight, True, True)

        Return xfc
    End Function

#End Region

End Class
