' Converts an XML form description into a designer form inside a FormView. ImportFormXML loads the
' file and hands the root Form element to ImportForm. ImportForm reads Meta to create the form and
' then imports each Page through ImportPage and ParseEntityList. ParseEntityList dispatches every
' Entity by its type to an Add method, which either draws a shape on the current drawing control
' or builds a form control and adds it through the view. Geometry helpers turn source lengths in
' 1/25400 inch into twips. For each page, the text and checkbox rectangles are recorded in two
' parallel lists so that StripBoxes can delete drawn boxes lying inside them, and this runs before
' the next page is inserted.
Option Strict Off
Option Explicit On

Imports TalroVel.MiForms.Designer.Utilities
Imports TalroVel.MiForms.CDISC
Imports TalroVel.MiForms.BRDTE
Imports TalroVel.MiForms.Xsding
Imports System.ComponentModel
Imports MFDesignerBaseObjects
Imports ICSharpCode.SharpZipLib

''' <summary>
''' The import options, form id, current page, drawing control and per-page rectangle lists all live
''' in fields. Each ImportFormXML call overwrites them, and every method reads them during that
''' call.
''' </summary>
Public Class TELEFormImporter
    ''' <summary>
    ''' The designer view that receives the import: the new form, inserted pages, controls, pictures
    ''' and page sizes all go through it.
    ''' </summary>
    Private m_fv As FormView
    Private m_xdoc As System.Xml.XmlDocument
    ''' <summary>
    ''' Drawing control of the page being imported. It is read from m_fv.PDCtl in ImportPage and is
    ''' unset before the first page, so shape-adding methods and StripBoxes rely on ImportPage
    ''' having run.
    ''' </summary>
    Private m_pdctl As AxPOLARDRAW20Lib.AxPOLARDraw
    ''' <summary>
    ''' Set only by the constructor, which also turns off its undo recording.
    ''' </summary>
    Private m_scratchPD As AxPOLARDRAW20Lib.AxPOLARDraw
    ''' <summary>
    ''' Optional progress sink. ImportForm sets its Clicks total, and ParseEntityList and StripBoxes
    ''' advance it.
    ''' </summary>
    Private m_progressdlg As GenericProgressDlg

#Region "Properties"

    ''' <summary>
    ''' May be left Nothing; every progress call first checks the field for Nothing.
    ''' </summary>
    Property ProgressDlg() As GenericProgressDlg
        Get
            Return m_progressdlg
        End Get
        Set(ByVal Value As GenericProgressDlg)
            m_progressdlg = Value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Filled by GetMetaData and passed to NewMFForm. ImportFormXML does not clear these fields, so
    ''' values from an earlier import remain if a new file lacks the elements.
    ''' </summary>
    Private m_strFormName As String
    Private m_strFormDesc As String
    Private m_strFormDescriptor As String
    ''' <summary>
    ''' Options copied from the ImportFormXML arguments: strip boxes inside text or checkbox areas,
    ''' estimate insets while stripping, skip white rectangles, and keep single-run text as rich
    ''' text.
    ''' </summary>
    Private m_bStripBoxes As Boolean = False
    Private m_bApproximateInsets As Boolean = False
    Private m_bDeleteInvisible As Boolean = False
    Private m_bFloatRich As Boolean = False
    ''' <summary>
    ''' Set from a PageSize element in Meta and passed to NewMFForm unchanged.
    ''' </summary>
    Private m_bCustomSize As Boolean = False
    Private m_X As Double
    Private m_Y As Double
    ''' <summary>
    ''' Path of the XML being imported. AddPicture derives image paths from it.
    ''' </summary>
    Private m_strFilename As String
    ''' <summary>
    ''' Text of tf:formid, which AddPicture zero-pads to name the image folder.
    ''' </summary>
    Private m_strFormID As String

    'An array of rectangles describing each label/text rectangle we add. We will
    '    		  	test all checkboxes against these to see if a cbox is within one such rect. If so,
    'it will be deleted
    Private m_rectAry As System.Collections.ArrayList

    'Parallel array that will contain a reference to the actual ctext group
    Private m_ctlAry As System.Collections.ArrayList

    'variable to hold the current page number
    Private m_nCurrPage As Integer

    ''' <summary>
    ''' Converts a length in 1/25400 inch to twips (1440 per inch) by way of Single. For example,
    ''' 25400 gives 1440 and 12700 gives 720. The Integer conversion rounds, so 1 unit (about 0.057
    ''' twips) becomes 0.
    ''' </summary>
    Private Function TELEformToTwips(ByVal x As Integer) As Integer
        Dim fVal As Single

        'To convert to twips X*1440/25400
        'first convert to inches
        fVal = CType(x / 25400 * 1440, Single)

        Return CType(fVal, Integer)

    End Function

    ''' <summary>
    ''' Reads x, y, width and height from a direct Pos child and returns them in twips. If there are
    ''' several Pos children, the last one wins. If there is none, whatever the caller passed in is
    ''' converted instead. A Pos missing any of the four attributes throws.
    ''' </summary>
    Private Sub GetGeometry(ByRef n As System.Xml.XmlNode, ByRef x As Integer, ByRef y As Integer, ByRef w As Integer, ByRef h As Integer)
        Dim curNode As System.Xml.XmlNode

        For Each curNode In n.ChildNodes
            If curNode.Name = "Pos" Then
                'This node gives us our geometry, finally
                x = CType(curNode.Attributes("x").Value, Integer)
                y = CType(curNode.Attributes("y").Value, Integer)
                w = CType(curNode.Attributes("width").Value, Integer)
                h = CType(curNode.Attributes("height").Value, Integer)
            End If

        Next

        'All measurements from TELEform are in 1/25400 of an inch
        'Convert to twips
        x = TELEformToTwips(x)
        y = TELEformToTwips(y)
        w = TELEformToTwips(w)
        h = TELEformToTwips(h)
    End Sub

    ''' <summary>
    ''' Takes the pen color, width and presence from the PenStyle child. The color string such as
    ''' "#FF8000" is split after its first character into hex pairs for red, green and blue (255,
    ''' 128, 0). The width is converted to twips. The pen counts as drawn when the element text
    ''' contains "solid" anywhere. Without a PenStyle child, all outputs keep the values the caller
    ''' passed in.
    ''' </summary>
    Private Sub GetLine(ByRef n As System.Xml.XmlNode, ByRef c As System.Drawing.Color, ByRef w As Integer, ByRef bHasLine As Boolean)
        Dim curNode As System.Xml.XmlNode
        Dim strTemp As String
        Dim nR As Integer
        Dim nG As Integer
        Dim nB As Integer

        For Each curNode In n.ChildNodes
            If curNode.Name = "PenStyle" Then
                'This node gives us our pen style
                strTemp = curNode.Attributes("color").Value
                ' Mid is 1-based, so positions 2-3, 4-5 and 6-7 are read. A shorter string or a
                ' non-hex digit makes Int32.Parse throw.
                nR = Int32.Parse(Mid(strTemp, 2, 2), Globalization.NumberStyles.HexNumber)
                nG = Int32.Parse(Mid(strTemp, 4, 2), Globalization.NumberStyles.HexNumber)
                nB = Int32.Parse(Mid(strTemp, 6, 2), Globalization.NumberStyles.HexNumber)
                c = Drawing.Color.FromArgb(nR, nG, nB)
                w = CType(curNode.Attributes("width").Value, Integer)
                w = TELEformToTwips(w)
                If Text.RegularExpressions.Regex.Match(curNode.InnerText, "solid").Success Then
                    bHasLine = True
                Else
                    bHasLine = False
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads the FillStyle child the same way: fillcolor is parsed as a hex color, and the shape is
    ''' filled when the text contains "solid". Without FillStyle, the color and flag stay as passed
    ''' in.
    ''' </summary>
    Private Sub GetFill(ByRef n As System.Xml.XmlNode, ByRef c As System.Drawing.Color, ByRef bFilled As Boolean)
        Dim curNode As System.Xml.XmlNode
        Dim strTemp As String
        Dim nR As Integer
        Dim nG As Integer
        Dim nB As Integer

        For Each curNode In n.ChildNodes
            If curNode.Name = "FillStyle" Then
                'This node gives us our fill style
                strTemp = curNode.Attributes("fillcolor").Value
                nR = Int32.Parse(Mid(strTemp, 2, 2), Globalization.NumberStyles.HexNumber)
                nG = Int32.Parse(Mid(strTemp, 4, 2), Globalization.NumberStyles.HexNumber)
                nB = Int32.Parse(Mid(strTemp, 6, 2), Globalization.NumberStyles.HexNumber)
                c = Drawing.Color.FromArgb(nR, nG, nB)
                If Text.RegularExpressions.Regex.Match(curNode.InnerText, "solid").Success Then
                    bFilled = True
                Else
                    bFilled = False
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Depth-first search, in document order, for the first non-empty value of an attribute on the
    ''' node or any descendant. A node with no attributes at all, such as a text node, returns empty
    ''' without its children being searched. An attribute that is present but empty ends the search
    ''' at that node, and the parent loop then moves on to the next sibling.
    ''' </summary>
    Private Function GetNodeValue(ByVal strAttribute As String, ByRef node As System.Xml.XmlNode) As String
        'Get an attribute from the given node or its children
        Dim strRet As String = String.Empty
        Dim curNode As System.Xml.XmlNode
        If node IsNot Nothing AndAlso node.Attributes IsNot Nothing AndAlso node.Attributes.Count > 0 Then
            If node.Attributes(strAttribute) Is Nothing Then
                'Look in children
                For Each curNode In node.ChildNodes
                    strRet = GetNodeValue(strAttribute, curNode)
                    If strRet <> String.Empty Then
                        Exit For
                    End If
                Next
            Else
                strRet = node.Attributes(strAttribute).Value
            End If
        End If
        Return strRet
    End Function

    ''' <summary>
    ''' Reads the label and plain font settings from a CSRichText node. Family, size and color may
    ''' come from the node or any descendant through GetNodeValue. Bold and italic are read only
    ''' from the node's own attributes and need the exact values "bold" and "italic". The defaults
    ''' are Times New Roman, size "12" and black.
    ''' </summary>
    Sub GetSimpleText(ByRef n As System.Xml.XmlNode, ByRef strLabel As String, ByRef strFontName As String, ByRef nFontSize As Integer, _
        ByRef bBold As Boolean, ByRef bItalic As Boolean, ByRef c As System.Drawing.Color)
        Dim nR As Integer
        Dim nG As Integer
        Dim nB As Integer
        Dim curNode As System.Xml.XmlNode
        Dim child As System.Xml.XmlNode


        'The font and size come from the parent node
        strFontName = GetNodeValue("font-family", n)
        If strFontName = String.Empty Then
            strFontName = "Times New Roman"
        End If

        bBold = False
        If Not IsNothing(n.Attributes("font-weight")) Then
            If n.Attributes("font-weight").Value = "bold" Then
                bBold = True
            End If
        End If
        bItalic = False
        If Not IsNothing(n.Attributes("font-style")) Then
            If n.Attributes("font-style").Value = "italic" Then
                bItalic = True
            End If
        End If

        ' The size is taken in source units. For example, 4233 becomes 240 twips through
        ' TELEformToTwips, is divided by TwipsPerPoint, and is rounded to whole points. Text that
        ' is not an integer, such as "12.5", makes Convert.ToInt32 throw.
        Dim strSize As String = GetNodeValue("font-size", n)
        If strSize = String.Empty Then strSize = "12"
        nFontSize = Convert.ToInt32(strSize)
        nFontSize = CInt(TELEformToTwips(nFontSize) / TwipsPerPoint)

        Dim strColor As String = String.Empty
        strColor = GetNodeValue("color", n)
        ' A missing color falls back to black. A value present anywhere below the node is used as
        ' found, so it must be in #RRGGBB form.
        If strColor = String.Empty Then strColor = "#000000"
        nR = Int32.Parse(Mid(strColor, 2, 2), Globalization.NumberStyles.HexNumber)
        nG = Int32.Parse(Mid(strColor, 4, 2), Globalization.NumberStyles.HexNumber)
        nB = Int32.Parse(Mid(strColor, 6, 2), Globalization.NumberStyles.HexNumber)
        c = Drawing.Color.FromArgb(nR, nG, nB)

        ' Only Span elements directly under a Paragraph are read, and each later span overwrites
        ' strLabel. Multi-run text therefore keeps only the text of its last span.
        For Each curNode In n.ChildNodes
            Select Case curNode.Name
                Case "Paragraph"
                    For Each child In curNode.ChildNodes
                        If child.Name = "Span" Then
                            strLabel = child.InnerText
                        End If
                    Next
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Builds a new Font from font-family, font-size, color, font-weight and font-style found on
    ''' the node or its descendants, and returns the color through c. Any weight or style other than
    ''' empty or "normal" turns on bold or italic, so values like "600" or "oblique" count. The
    ''' caller owns the returned Font and must dispose it.
    ''' </summary>
    Function GetFont(ByRef n As System.Xml.XmlNode, ByRef xfont As Drawing.Font, ByRef c As System.Drawing.Color) As Drawing.Font
        Dim nR As Integer
        Dim nG As Integer
        Dim nB As Integer
        Dim bBold As Boolean
        Dim bItalic As Boolean
        Dim nFontSize As Single
        Dim strFontName As String = ""
        If xfont IsNot Nothing Then
            strFontName = xfont.FontFamily.Name
            nFontSize = CSng(xfont.SizeInPoints * TwipsPerPoint)
            bBold = xfont.Bold
            bItalic = xfont.Italic
        End If

        'The font and size come from the parent node
        strFontName = GetNodeValue("font-family", n)
        If strFontName = String.Empty Then
            strFontName = "Times New Roman"
        End If

        Dim strSize As String = String.Empty
        strSize = GetNodeValue("font-size", n)
        If strSize = String.Empty Then strSize = "12.0"
        ' The culture helper accepts decimal text, and CInt then rounds before the unit
        ' conversion. For example, "4233.4" becomes 4233 and then 240 twips. The Font is created
        ' in points as twips divided by TwipsPerPoint.
        nFontSize = CSng(TalroVel.MiForms.Culture.ConvertToDouble(strSize))
        nFontSize = TELEformToTwips(CInt(nFontSize))

        Dim strColor As String = String.Empty
        strColor = GetNodeValue("color", n)
        If strColor = String.Empty Then strColor = "#000000"
        nR = Int32.Parse(Mid(strColor, 2, 2), Globalization.NumberStyles.HexNumber)
        nG = Int32.Parse(Mid(strColor, 4, 2), Globalization.NumberStyles.HexNumber)
        nB = Int32.Parse(Mid(strColor, 6, 2), Globalization.NumberStyles.HexNumber)
        c = Drawing.Color.FromArgb(nR, nG, nB)

        Dim strFontWeight As String = String.Empty
        strFontWeight = GetNodeValue("font-weight", n)
        If strFontWeight = String.Empty OrElse strFontWeight = "normal" Then
            bBold = False
        Else
            bBold = True
        End If

        Dim strFontStyle As String = String.Empty
        strFontStyle = GetNodeValue("font-style", n)
        If strFontStyle = String.Empty OrElse strFontStyle = "normal" Then
            bItalic = False
        Else
            bItalic = True
        End If

        'This is the font we will change each run's font to
        Dim xrichFont As Drawing.Font
        Dim xFontStyle As Drawing.FontStyle

        ' The style starts at zero (Regular) and flags are ORed in, so bold and italic can
        ' combine.
        If bBold Then
            xFontStyle = xFontStyle Or Drawing.FontStyle.Bold
        End If
        If bItalic Then
            xFontStyle = xFontStyle Or Drawing.FontStyle.Italic
        End If
        xrichFont = New Drawing.Font(strFontName, CSng(nFontSize / TwipsPerPoint), xFontStyle, Drawing.GraphicsUnit.Point)
        GetFont = xrichFont
    End Function

    ''' <summary>
    ''' Converts a CSRichText node into an RTF string by replaying it into an off-screen
    ''' RichTextBox. For each Paragraph it sets the alignment, then appends each Span with its own
    ''' font and color from GetFont, and ends the paragraph with CR LF. The Rtf property then holds
    ''' the formatted text returned through strLabel.
    ''' </summary>
    Sub GetRichText(ByRef n As System.Xml.XmlNode, ByRef strLabel As String)
        Dim font2 As Drawing.Font
        Dim xc As Drawing.Color
        Dim xfontBase As Drawing.Font
        Dim curNode As System.Xml.XmlNode
        Dim child As System.Xml.XmlNode
        ' The RichTextBox keeps the fonts it is given, so they are disposed only after it is.
        Dim xfonts As New List(Of Drawing.Font)

        ' The base font comes from the whole CSRichText node. It is passed to each span's GetFont
        ' call and disposed at the end together with the span fonts.
        xfontBase = GetFont(n, Nothing, xc)


        Dim xrtf As New RichTextBox
        'for each child in the node
        With xrtf
            For Each curNode In n.ChildNodes
                'Set the alignment as appropriate
                Select Case curNode.Name
                    Case "Paragraph"


                        ' Every Paragraph must carry text-align, or reading .Value throws. Values
                        ' other than left, right and center leave the previous alignment in force.
                        Dim strAlign As String = curNode.Attributes("text-align").Value

                        Select Case strAlign
                            Case "left"
                                .SelectionAlignment = HorizontalAlignment.Left
                            Case "right"
                                .SelectionAlignment = HorizontalAlignment.Right
                            Case "center"
                                .SelectionAlignment = HorizontalAlignment.Center
                        End Select

                        'Apply font to each run
                        For Each child In curNode.ChildNodes
                            If child.Name = "Span" Then
                                'Get the font tag
                                font2 = GetFont(child, xfontBase, xc)
                                xfonts.Add(font2)

                                ' Selection settings made before AppendText apply to the appended
                                ' text, which is how each run keeps its own font and color.
                                .SelectionFont = font2
                                .SelectionColor = xc
                                .AppendText(child.InnerText)
                            End If
                        Next
                        ' Every paragraph, the last one included, ends with a line break.
                        .AppendText(Chr(13) & Chr(10))
                End Select
            Next

            strLabel = .Rtf
        End With
        xrtf.Dispose()
        For Each font2 In xfonts
            font2.Dispose()
        Next
        xfontBase.Dispose()

    End Sub

    ''' <summary>
    ''' Entry point. It stores the options, loads the file and imports the document's Form element.
    ''' It returns False when loading fails (the message is logged) or when ImportForm reports
    ''' failure.
    ''' </summary>
    Public Function ImportFormXML(ByVal strFilename As String, ByVal xfv As FormView, ByVal bStripBoxes As Boolean, _
        ByVal bApproximateInsets As Boolean, ByVal bDeleteInvisible As Boolean, ByVal bFloatRich As Boolean) As Boolean
        Dim curNode As System.Xml.XmlNode

        m_fv = xfv
        m_strFilename = strFilename
        m_xdoc = New System.Xml.XmlDocument
        ' With no resolver, Load does not fetch external DTDs or entities that the file refers to.
        m_xdoc.XmlResolver = Nothing
        m_bStripBoxes = bStripBoxes
        m_bApproximateInsets = bApproximateInsets
        m_bDeleteInvisible = bDeleteInvisible
        m_bFloatRich = bFloatRich
        Try
            m_xdoc.Load(strFilename)
        Catch ex As Exception

            LogLine(ex.Message)
            Return False
        End Try


        ' Field-list refresh is suspended for the whole import and restored on both the failure
        ' and success paths. On failure, the refresh is guarded because m_fv.Form may be Nothing.
        m_fv.FreezeFieldList = True

        ' Only document-level children are examined, so Form must be the root element. The XML
        ' declaration and any top-level comments are skipped by the Select.
        For Each curNode In m_xdoc.ChildNodes
            'loop through the children until we find one named "Form"
            Select Case curNode.Name
                Case "Form"
                    If Not ImportForm(curNode) Then
                        m_fv.FreezeFieldList = False
                        If m_fv.Form IsNot Nothing Then m_fv.RefreshFieldList(Nothing)
                        Return False
                    End If
            End Select
        Next

        m_fv.FreezeFieldList = False

        m_fv.RefreshFieldList(Nothing)

        ' A multi-page result is shown starting at its first page; a single page is rendered
        ' directly.
        If m_fv.NumPages > 1 Then
            m_fv.GotoPage(0, False)
        Else
            m_fv.PDCtl.Render()
        End If


        Return True
    End Function

    ''' <summary>
    ''' PageSize X and Y are parsed with the invariant culture. The presence of a PageSize element
    ''' alone marks the size as custom.
    ''' </summary>
    Private Function GetMetaData(ByRef n As System.Xml.XmlNode) As Boolean
        Dim curNode As System.Xml.XmlNode
        Dim curSubNode As System.Xml.XmlNode

        ' Later elements with the same name overwrite earlier ones. If PageSize lacks X or Y, the
        ' previous field value is kept, and non-numeric text throws.
        For Each curNode In n.ChildNodes
            Select Case curNode.Name
                Case "dc:Title"
                    m_strFormName = curNode.InnerText
                Case "dc:Description"
                    m_strFormDesc = curNode.InnerText
                Case "dc:Descriptor"
                    m_strFormDescriptor = curNode.InnerText
                Case "PageSize"
                    m_bCustomSize = True
                    For Each curSubNode In curNode.ChildNodes
                        Select Case curSubNode.Name
                            Case "X"
                                m_X = Convert.ToDouble(curSubNode.InnerText, Globalization.CultureInfo.InvariantCulture)
                            Case "Y"
                                m_Y = Convert.ToDouble(curSubNode.InnerText, Globalization.CultureInfo.InvariantCulture)

                        End Select
                    Next
            End Select
        Next

        ' Under VB's = operator, Nothing and "" compare equal, so a missing or blank title or
        ' description falls back to a resource string. The descriptor has no fallback.
        If m_strFormName = "" Then
            m_strFormName = rm.GetString("No_TELEform_Name")
        End If
        If m_strFormDesc = "" Then
            m_strFormDesc = rm.GetString("No_TELEform_Desc")
        End If

        Return True

    End Function

    ''' <summary>
    ''' Works in two passes over the Form element. The first pass only counts work for the progress
    ''' bar. The second creates the form from Meta and imports each Page in document order. Any
    ''' exception is logged and becomes False, and whatever was added before it stays on the form.
    ''' </summary>
    Private Function ImportForm(ByRef n As System.Xml.XmlNode) As Boolean
        Dim curNode As System.Xml.XmlNode
        Dim curChildNode As System.Xml.XmlNode
        Dim nPageNum As Integer
        Dim bFirstPage As Boolean = False

        Try
            'Get count of entities for progress control
            Dim nEntityCount As Integer = 0
            ' The count matches the ticks given later: one per direct child of each Page
            ' (ParseEntityList ticks only at depth 0), plus one per page when stripping is on, for
            ' the StripBoxes calls. For example, two pages with 10 and 6 children and stripping on
            ' give 18.
            For Each curNode In n.ChildNodes
                Select Case curNode.Name
                    Case "Page"
                        For Each curChildNode In curNode.ChildNodes
                            nEntityCount = nEntityCount + 1
                        Next
                        If m_bStripBoxes Then
                            nEntityCount = nEntityCount + 1
                        End If
                End Select
            Next

            If m_progressdlg IsNot Nothing Then
                m_progressdlg.Clicks = nEntityCount
            End If

            ' Pages are numbered from 1 in document order, counting only pages that follow Meta.
            nPageNum = 0

            For Each curNode In n.ChildNodes
                'loop through the children until we find one named "Form"
                'within the "Form" we find Attr, a list of entities (Spec)
                'and a list of pages, each of which contains a list (Entity)
                Select Case curNode.Name
                    Case "tf:formid"
                        m_strFormID = curNode.InnerText
                    Case "Meta"
                        GetMetaData(curNode)
                        ' NewMFForm has to run before any Page, because ImportPage and the Add
                        ' methods work on m_fv.Form and its drawing control.
                        m_fv.NewMFForm(m_strFormName, m_strFormDesc, m_strFormDescriptor, m_bCustomSize, m_X, m_Y)
                        bFirstPage = True

                    Case "Page"
                        ' A Page that appears before Meta is skipped entirely and does not get a
                        ' number.
                        If bFirstPage Then
                            nPageNum = nPageNum + 1
                            ImportPage(curNode, nPageNum)
                        End If
                End Select
            Next

            ' ImportPage strips each earlier page just before inserting the next one, so only the
            ' last imported page is left for this call.
            If m_bStripBoxes Then
                'Now, we have our label/text list complete
                'allows us to test all checkboxes against these to see if a cbox is within one such rect. If so, 
                'it will be deleted
                StripBoxes()
            End If
            ' m_pdctl is assigned only in ImportPage, so this step needs at least one imported
            ' page.
            m_pdctl.ActivePage.Selection.Clear()

            'now go through every shape and set control captions based upon shape names.We can't do this untill all
            'shapes (incl. checkboxes) have been imported
            m_fv.SetCaptionsFromNames()
        Catch ex As Exception
            DumpException(ex)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Deletes rectangle and ellipse shapes on the active page whose bounds lie wholly inside one
    ''' of the page's recorded text or checkbox rectangles. Matching uses Rectangle.Contains on the
    ''' full bounds, so touching edges still count, and the first containing rectangle wins.
    ''' Rendering and undo recording are off during the pass.
    ''' </summary>
    Private Sub StripBoxes()
        Dim i As Integer
        Dim s As POLARDRAW20Lib.Shape
        Dim rB As Drawing.Rectangle
        Dim nCount As Integer

        If m_progressdlg IsNot Nothing Then
            m_progressdlg.Advance(1)
        End If

        ' Turning these off keeps the deletions and property changes from redrawing the page one
        ' by one or filling the undo history.
        m_pdctl.EnableRendering = False
        m_pdctl.RecordUndo = False

        Dim curPage As MFFormPage = CType(m_fv.Form.Pages.Item(m_fv.Form.PageNum), MFFormPage)

        Dim lstDeletedCheckboxIDs As New System.Collections.ArrayList
        Dim hsAdjusted As New Hashtable

        'Now loop through every checkbox, see if there is a corresponding label
        With m_pdctl.ActivePage
            ' Shape indexes here are 1-based. The borderless rectangles that AddRichText creates
            ' are tested like any other rectangle.
            For i = 1 To .Shapes.Count
                s = .Shapes.Item(i)
                If s.Type = POLARDRAW20Lib.polShapeType.pdpRectangle Or s.Type = POLARDRAW20Lib.polShapeType.pdpEllipse Then


                    Dim rectShape As New Drawing.Rectangle(s.Left, s.Top, s.Width, s.Height)

                    'We want to compare the center points of the shapes
                    For nCount = 0 To m_rectAry.Count - 1
                        rB = m_rectAry.Item(nCount)

                        If rB.Contains(rectShape) Then
                            LogLine("testing " & rectShape.ToString & " against " & rB.ToString)
                            LogLine(" CONTAINS, deleting")

                            'We DON'T want to delete it yet, only after we are done iterating
                            lstDeletedCheckboxIDs.Add(s.ID)

                            ' The inset is half the vertical slack, rounded. For example, a
                            ' 400-twip-high field holding a 240-twip box gives 80.
                            If m_bApproximateInsets Then
                                'Now, we want to make adjustments based upon default insets 
                                'First vertical
                                Dim nCtlInset As Integer = CInt((rB.Height - rectShape.Height) / 2)
                                ' m_ctlAry runs parallel to m_rectAry, so the same index gives the
                                ' control that recorded the containing rectangle. For a checkbox,
                                ' that control is its whole group.
                                Dim ctlcurr As MFFormControl = CType(m_ctlAry.Item(nCount), MFFormControl)

                                Select Case ctlcurr.ShapeType
                                    Case MFForm.ShapeType.CTextGroup
                                        Dim ctg As MFCTextGroup = CType(ctlcurr, MFCTextGroup)
                                        ctg.Inset = nCtlInset
                                        ' The Hashtable acts as a set: a second Add for the same
                                        ' control throws and is ignored. The inset has already
                                        ' been assigned before the Add, so the last match for a
                                        ' control decides its inset.
                                        Try
                                            hsAdjusted.Add(ctlcurr, 1)
                                        Catch
                                        End Try
                                    Case MFForm.ShapeType.CheckboxGroup
                                        Dim cbg As MFCheckboxGroup = CType(ctlcurr, MFCheckboxGroup)
                                        cbg.Inset = nCtlInset
                                        Try
                                            hsAdjusted.Add(ctlcurr, 1)
                                        Catch
                                        End Try
                                End Select
                            End If

                            Exit For
                        End If
                    Next
                End If
            Next

            'Now, delete all checkboxes identified by lstDeletedCheckboxes
            Dim nID As Integer
            Dim shapeDel As POLARDRAW20Lib.Shape
            ' Shapes are found again by ID, because index positions change once deleting starts.
            For Each nID In lstDeletedCheckboxIDs
                shapeDel = .Shapes.ItemFromID(nID)
                shapeDel.Delete()
            Next

            'In case we made any inset changes to a ctextgroup, save them here
            Dim ctl As MFFormControl
            ' Each adjusted control is passed to ChangeShapeProperties once, however many of its
            ' boxes matched.
            For Each ctl In hsAdjusted.Keys
                LogLine("making inset change for control " & ctl.Name)
                m_fv.ChangeShapeProperties(ctl, True, True, False)
            Next
        End With


        ' Both settings are switched back on unconditionally, whatever they were before the call.
        m_pdctl.EnableRendering = True
        m_pdctl.RecordUndo = True


    End Sub

    ''' <summary>
    ''' Imports one Page element as page nPage, counting from 1. For later pages, the previous page
    ''' is finished first: its boxes are stripped while m_pdctl and the rectangle lists still
    ''' describe it, and its selection is cleared. Only then is a new last page inserted and m_pdctl
    ''' read again from the view.
    ''' </summary>
    Private Function ImportPage(ByRef n As System.Xml.XmlNode, ByVal nPage As Integer) As Boolean
        m_nCurrPage = nPage
        If nPage > 1 Then
            If m_bStripBoxes Then
                StripBoxes()
            End If

            m_pdctl.ActivePage.Selection.Clear()

            m_fv.InsertPage(FormView.PageInsertType.Last)
        End If
        'Reset the controls. Set the active pdcon
        m_pdctl = m_fv.PDCtl

        'Zero the rectangle arrays
        'These are arrays of all of the text-ish stuff on the form that we iterated over
        '    		  	in the first pass. We use them to find checkboxes that should be deleted.
        m_rectAry = New System.Collections.ArrayList
        ' Because the lists are replaced for every page, StripBoxes compares shapes only with text
        ' and checkbox areas of the same page.
        m_ctlAry = New System.Collections.ArrayList

        ' Rendering and undo recording stay off while the page's entities are added and are
        ' switched back on afterwards.
        With m_pdctl
            .EnableRendering = False
            .RecordUndo = False

            ParseEntityList(nPage, n)

            .EnableRendering = True
            .RecordUndo = True
        End With

        Return True

    End Function

    ''' <summary>
    ''' 1440 / 2.54 gives 566.92913 twips per centimetre. For example, 21.59 cm gives about 12240
    ''' twips, which is 8.5 inches.
    ''' </summary>
    Private Function CMToTwips(ByVal CM As Double) As Double
        Dim fVal As Double

        '1440 twips/inch divided by 2.54 cm/inch
        fVal = CM * 566.92913

        Return fVal
    End Function

    ''' <summary>
    ''' Walks the children of a Page, or recursively of a Group entity, and dispatches each Entity
    ''' by its type attribute; unknown types are ignored. Progress advances only for direct page
    ''' children (nDepth 0), matching the count in ImportForm. Name, Width and Height elements are
    ''' handled at any depth, and the collected size is applied to the current page at the end of
    ''' this call.
    ''' </summary>
    Private Function ParseEntityList(ByVal pageNum As Integer, ByRef n As Xml.XmlNode, Optional ByVal nDepth As Integer = 0) As Boolean
        Dim bPageSizeExists As Boolean = False
        Dim fHeight As Double
        Dim fWidth As Double
        Dim curSubNode As Xml.XmlNode
        For Each curSubNode In n.ChildNodes
            If (m_progressdlg IsNot Nothing And nDepth = 0) Then
                m_progressdlg.Advance(1)
            End If

            Select Case curSubNode.Name
                Case "Entity"
                    ' Every Entity needs a type attribute; otherwise reading .Value throws and
                    ' ImportForm ends the import with False.
                    Select Case curSubNode.Attributes("type").Value
                        Case "Line"
                            AddLine(curSubNode)
                        Case "Rectangle"
                            AddRectangle(curSubNode)
                        Case "Ellipse"
                            AddEllipse(curSubNode)
                        Case "Text"
                            'Finally, richtext is handled here, using embedded paragraph
                            '    				  	nodes. Each paragraph can have multiple spans, and is delimited with line breaks
                            AddRichText(curSubNode)
                        Case "Picture"
                            AddPicture(curSubNode)
                        Case "Entry"
                            AddEntry(curSubNode)
                        Case "Radio"
                            ' A Radio entity whose name starts with MFHS_ becomes a hotspot; every
                            ' other Radio becomes a checkbox group.
                            If Text.RegularExpressions.Regex.Match( _
                               curSubNode.Attributes("name").Value, _
                               "^MFHS_" _
                               ).Success Then
                                AddHotspot(curSubNode)
                            Else
                                AddCheckboxGroup(curSubNode)
                            End If
                        Case "Group"
                            'Recurse with end goal being i hope to add item to a frame, or group
                            ParseEntityList(pageNum, curSubNode, nDepth + 1)

                    End Select
                Case "Name"
                    ' pageNum counts from 1, while the Pages collection is indexed from 0.
                    m_fv.Form.Pages(pageNum - 1).Name = curSubNode.InnerText
                Case "Width"
                    bPageSizeExists = True
                    ' Width and Height are read as whole numbers of 1/10000 cm. For example,
                    ' 215900 gives 21.59 cm and about 12240 twips. Non-integer text throws.
                    fWidth = CMToTwips(Convert.ToInt32(curSubNode.InnerText) / 10000)

                Case "Height"
                    bPageSizeExists = True
                    fHeight = CMToTwips(Convert.ToInt32(curSubNode.InnerText) / 10000)

            End Select
        Next

        'Now, if we had page specific sizes, set the page size
        If bPageSizeExists And fHeight > 0 And fWidth > 0 Then
            ' The size is applied only when both dimensions are positive. Both the form-wide
            ' custom size and this page's paper size are set before SetPageSize acts on the
            ' current drawing control.
            m_fv.Form.CustomPageSize = True
            m_fv.Form.CustomHeight = fHeight
            m_fv.Form.CustomWidth = fWidth
            CType(m_fv.Form.Pages(pageNum - 1), MFFormPage).PaperSizeWidth = fWidth
            CType(m_fv.Form.Pages(pageNum - 1), MFFormPage).PaperSizeHeight = fHeight
            m_fv.SetPageSize(m_fv.PDCtl)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Picks the control for an Entry entity from its tf:object child. A Print Field becomes a
    ''' character text group. An Image Zone becomes a special control chosen by the prefix of the
    ''' tf:object id, and any other id becomes a freeform zone. The whole Entry node is passed on,
    ''' because the name, Pos and label sit on it. Each matching tf:object child adds one control,
    ''' and other object types add nothing.
    ''' </summary>
    Private Function AddEntry(ByRef n As System.Xml.XmlNode) As Boolean
        ''   Entry objects convert to ctext fields, graphics, gps, picklist etc
        'TELEform will have shapes with special character names, like MFIE_ for inkedit,
        '    		  	MFPL_ for picklist, MFDL for dynamic (computed label) etc
        'We can use these names to infer what type of shape, and what type of MF control to create

        'We have to look at the <tf:object> node, which claims "Print Field". It does add a 
        '    		  	<Commit>Print</Commit> line which might explain this. Or it may mean that the field
        'isn't anindependent entity but tied to the form creation process

        Dim curSubNode As Xml.XmlNode
        For Each curSubNode In n.ChildNodes
            Select Case curSubNode.Name
                Case "tf:object"
                    ' The tf:object must carry a type attribute, and an Image Zone also needs an
                    ' id, or reading .Value throws.
                    Select Case curSubNode.Attributes("type").Value
                        Case "Print Field"
                            'Create a Ctext group
                            AddCTextGroup(n)

                        Case "Image Zone"
                            ''    				  	Next, there is some ink zoning going on. We should see if we can create 
                            ''    				  	inkedit controls.
                            'The node in question has children
                            ''    				  	    		<tf:object type="Image Zone" geometry="( 1.2230en,24.5039mm),(47.1937mm,6.6250mm)" id="MFIE_SampleInkedit">
                            ''        	  	  	    		<tf:translation>
                            ''	  	  	  	    		  	<Input>0</Input>
                            ''	  	  	  	    		  	<Output>1</Output>
                            ''	  	  	  	    		  </tf:translation>
                            ''	  	  	  	    		</tf:object>
                            'The id tells us this is an inkedit.
                            'Deal with InkEditFields
                            'Create an inkedit group
                            If Text.RegularExpressions.Regex.Match(curSubNode.Attributes("id").Value, "^MFIE_").Success Then
                                AddInkEdit(n)
                            ElseIf Text.RegularExpressions.Regex.Match(curSubNode.Attributes("id").Value, "^MFGPS_").Success Then
                                AddGPS(n)
                            ElseIf Text.RegularExpressions.Regex.Match(curSubNode.Attributes("id").Value, "^MFPL_").Success Then
                                AddPicklist(n)
                            ElseIf Text.RegularExpressions.Regex.Match(curSubNode.Attributes("id").Value, "^MFBC_").Success Then
                                AddBarcode(n)
                            ElseIf Text.RegularExpressions.Regex.Match(curSubNode.Attributes("id").Value, "^MFDL_").Success Then
                                AddDynamicLabel(n)
                            ElseIf Text.RegularExpressions.Regex.Match(curSubNode.Attributes("id").Value, "^MFAA_").Success Then
                                AddAudioAnnotation(n)
                            ElseIf Text.RegularExpressions.Regex.Match(curSubNode.Attributes("id").Value, "^MFIA_").Success Then
                                AddImageAnnotation(n)
                            ElseIf Text.RegularExpressions.Regex.Match(curSubNode.Attributes("id").Value, "^MFGR_").Success Then
                                AddGrid(n)
                            ElseIf Text.RegularExpressions.Regex.Match(curSubNode.Attributes("id").Value, "^MFRG_").Success Then
                                AddRegion(n)
                            ElseIf Text.RegularExpressions.Regex.Match(curSubNode.Attributes("id").Value, "^MFHD_").Success Then
                                AddHidden(n)
                            Else
                                'Catch freeform unknown zone type. 
                                AddFreeform(n)

                            End If

                    End Select
            End Select
        Next
    End Function

    ''' <summary>
    ''' Derives a character template and an optional date format for a text group from its format
    ''' children. Sections are processed in document order, and later ones overwrite strTemplate. A
    ''' DateFormat format still replaces the template at the end. bTreatAsNumber becomes True once
    ''' any NumericFormat appears and is not cleared again.
    ''' </summary>
    Private Sub GetCTextTemplate(ByRef n As System.Xml.XmlNode, ByRef strTemplate As String, ByRef strDateFormat As String, ByRef bTreatAsNumber As Boolean)
        Dim bDateFormat As Boolean = False
        Dim curNodeChild As System.Xml.XmlNode
        Dim curNodeF1 As System.Xml.XmlNode

        Dim nDecimals As Integer
        Dim nFieldLen As Integer
        Dim strDecimalSymbol As String = ""
        Dim strAllowed As String
        Dim nCount As Integer
        Dim nCharSpacing As Integer

        bTreatAsNumber = False
        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Format"
                    If curNodeChild.InnerText = "DateFormat" Then
                        bDateFormat = True
                    ElseIf curNodeChild.InnerText = "TemplateFormat" Then
                    End If
                Case "DateFormat"
                    For Each curNodeF1 In curNodeChild.ChildNodes
                        ' The Template is taken only if a Format element saying DateFormat
                        ' appeared earlier in the document.
                        If curNodeF1.Name = "Template" And bDateFormat Then
                            strDateFormat = curNodeF1.InnerText
                        End If
                    Next
                Case "TemplateFormat"
                    For Each curNodeF1 In curNodeChild.ChildNodes
                        If curNodeF1.Name = "Template" Then
                            strTemplate = curNodeF1.InnerText
                        End If
                    Next
                Case "TextFormat"
                    ' The allowed-character code is repeated FieldLen times: num gives N, alphanum
                    ' gives X and anything else gives A. For example, FieldLen 4 with alphanum
                    ' gives "XXXX". Without its own FieldLen, the length comes from an earlier
                    ' section's FieldLen, or is 0, which gives an empty template.
                    strAllowed = "A"
                    For Each curNodeF1 In curNodeChild.ChildNodes
                        Select Case curNodeF1.Name
                            Case "FieldLen"
                                nFieldLen = CType(curNodeF1.InnerText, Integer)
                            Case "AllowedChars"
                                strAllowed = curNodeF1.InnerText
                                If strAllowed = "num" Then
                                    strAllowed = "N"
                                ElseIf strAllowed = "alphanum" Then
                                    strAllowed = "X"
                                Else
                                    strAllowed = "A"
                                End If
                        End Select
                    Next

                    strTemplate = ""
                    For nCount = 1 To nFieldLen
                        strTemplate = strTemplate & strAllowed

                    Next
                Case "NumericFormat"

                    For Each curNodeF1 In curNodeChild.ChildNodes
                        Select Case curNodeF1.Name
                            Case "DecimalPlaces"
                                nDecimals = CType(curNodeF1.InnerText, Integer)
                            Case "DecimalSymbol"
                                strDecimalSymbol = curNodeF1.InnerText
                            Case "FieldLen"
                                nFieldLen = CType(curNodeF1.InnerText, Integer)
                        End Select
                    Next

                    ' FieldLen includes the decimal symbol, which goes at position FieldLen minus
                    ' DecimalPlaces. For example, FieldLen 6, 2 places and "." give "NNN.NN". With
                    ' zero places the template is all N.
                    strTemplate = ""
                    For nCharSpacing = 1 To nFieldLen
                        If nDecimals > 0 And nCharSpacing = nFieldLen - nDecimals Then
                            strTemplate = strTemplate & strDecimalSymbol
                        Else
                            strTemplate = strTemplate & "N"
                        End If
                    Next

                    bTreatAsNumber = True

            End Select
        Next

        ' For dates, "!" is removed and D and Y are lowercased, then every M, d and y becomes N.
        ' For example, "!MM/DD/YYYY" gives the format "MM/dd/yyyy" and the template "NN/NN/NNNN".
        ' Otherwise the date format is cleared, and each "!" followed by two backslashes is
        ' removed from the template.
        If bDateFormat = True Then
            strDateFormat = Text.RegularExpressions.Regex.Replace(strDateFormat, "\!", "")
            strDateFormat = Text.RegularExpressions.Regex.Replace(strDateFormat, "D", "d")
            strDateFormat = Text.RegularExpressions.Regex.Replace(strDateFormat, "Y", "y")
            strTemplate = Text.RegularExpressions.Regex.Replace(strDateFormat, "[Mdy]", "N")
        Else
            strDateFormat = ""
            strTemplate = Text.RegularExpressions.Regex.Replace(strTemplate, "\!\\\\", "")
        End If

    End Sub

    ''' <summary>
    ''' Returns the text of the first direct Description child, or an empty string when there is
    ''' none.
    ''' </summary>
    Private Function GetDescription(ByRef n As System.Xml.XmlNode) As String
        Dim curNodeChild As System.Xml.XmlNode

        For Each curNodeChild In n.ChildNodes
            If curNodeChild.Name = "Description" Then
                GetDescription = curNodeChild.InnerText
                Exit Function
            End If
        Next
        GetDescription = ""
    End Function

    ''' <summary>
    ''' Builds one checkbox of a group from a Check entity and appends it to xcbg. Its name is the
    ''' group name plus a three-digit index, so group "Q16" with boxNum 2 gives "Q16_002". X and Y
    ''' are the entity's Pos in twips. Each box overwrites the group's box size, so the last box
    ''' sets it. The box rectangle is recorded together with the group so that StripBoxes can remove
    ''' a drawn box inside it.
    ''' </summary>
    Private Function AddCheckbox(ByRef n As System.Xml.XmlNode, ByRef xcbg As MFCheckboxGroup, ByVal boxNum As Integer) As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer
        Dim curNodeChild As System.Xml.XmlNode

        'This is only the children of a checkbox group node - within it are
        '    	   entries for each check/text we add to the group
        'n.Name is "Radio"
        '    	   <Name>A600_ROW6_Q16_MC.DESC:NoRone</Name> ' The name of the chebox
        'in its row, not used seperately, as far as I can tell
        '          <tf:object type="Check Zone" geometry="(2191.3261en,88.6440mm),(2.7505mm,3.0000mm)" id="">
        'Defines the shape for selction??
        Dim cbox As New MFCheckbox

        GetGeometry(n, x, y, w, h)

        'Correct the name
        cbox.Name = xcbg.Name & "_" & boxNum.ToString("000")

        'Set the location to be relative to the checkbox group. Size
        'is common to all checkboxes, and only recorded once per group
        cbox.X = x
        cbox.Y = y
        xcbg.SizeX = w
        xcbg.SizeY = h

        'Add a rectangle to the array of checkbox(-related) geometries
        m_rectAry.Add(New Drawing.Rectangle(x, y, w, h))

        'Add a reference too the ctg to a parallel array capturing base peration in MF coordinates
        '    	   and in the microforms object
        m_ctlAry.Add(xcbg)

        cbox.ShowCaption = False

        ' Display sets the caption directly. A nested Text entity is drawn as a separate text
        ' shape and supplies the caption only if none is set yet, so a later Display still
        ' overrides it.
        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Value"
                    cbox.Value = curNodeChild.InnerText
                Case "Display"
                    cbox.Caption = curNodeChild.InnerText
                Case "Entity"
                    If curNodeChild.Attributes("type").Value = "Text" Then
                        Dim strCaption As String = AddSimpleText(curNodeChild)

                        If cbox.Caption = "" Then cbox.Caption = strCaption
                    End If
            End Select
        Next

        'Add the cbox to the group
        LogLine("  checkbox: " & cbox.Value)


        xcbg.Checkboxes.Add(cbox)
    End Function

    ''' <summary>
    ''' Builds a checkbox group from a Radio entity, adding one checkbox per nested Check entity in
    ''' document order, numbered 0, 1, 2 and so on. The finished group is handed to the view at
    ''' origin 0,0, while each checkbox carries the X and Y taken from its own Pos.
    ''' </summary>
    Private Function AddCheckboxGroup(ByRef n As System.Xml.XmlNode) As Boolean
        Dim curNodeChild As System.Xml.XmlNode
        Dim cbg As New MFCheckboxGroup

        cbg.MachineCreated = True

        ' Create a new checkboxgroup
        'loop through all elements creating a new MFPCheckbox for each new subnode

        cbg.Name = n.Attributes.GetNamedItem("name").Value
        ' The name attribute is required; GetNamedItem returns Nothing without it, and reading
        ' .Value then throws.
        LogLine("Found checkbox group: " & cbg.Name)

        Dim strShape As String
        Dim strMultiselect As String
        Dim boxNum As Integer = 0

        For Each curNodeChild In n.ChildNodes
            LogLine("child node: " & curNodeChild.Name)
            Select Case curNodeChild.Name
                Case "Shape"

                    'This should set the shape or brackets
                    strShape = curNodeChild.InnerText
                    ' Both bracket kinds map to one Brackets style, and unknown shapes fall back
                    ' to rectangles.
                    Select Case strShape
                        Case "circle"
                            cbg.StyleEx = MFCheckboxGroup.CBStyleType.Ellipses
                        Case "square"
                            cbg.StyleEx = MFCheckboxGroup.CBStyleType.Rectangles
                        Case "underline"
                            cbg.StyleEx = MFCheckboxGroup.CBStyleType.Underlines
                        Case "squarebrackets", "roundbrackets"
                            cbg.StyleEx = MFCheckboxGroup.CBStyleType.Brackets
                        Case Else
                            cbg.StyleEx = MFCheckboxGroup.CBStyleType.Rectangles
                    End Select


                Case "Multiselect"
                    strMultiselect = curNodeChild.InnerText
                    ' Only the exact text "true" allows several choices; any other Multiselect
                    ' value makes the group exclusive. Without a Multiselect element, Mutex keeps
                    ' the class default.
                    Select Case strMultiselect
                        Case "true"
                            cbg.Mutex = False
                        Case Else
                            cbg.Mutex = True
                    End Select

                Case "Description"

                    'Set tfe caption here
                    cbg.Caption = curNodeChild.InnerText

                Case "Entity"
                    'This contains the geometry, ID, name etc of each checkbox
                    'set the shape properties
                    If (curNodeChild.Attributes("type").Value = "Check") Then
                        'The checkbox subnode contains the geometry, and the link to the actual
                        'Text entity that forms of the text element for the checkbox
                        AddCheckbox(curNodeChild, cbg, boxNum)
                        boxNum += 1
                    End If

                    ' A Text entity placed directly in the group is drawn and becomes the group
                    ' caption only if the caption is still empty at that point.
                    If (curNodeChild.Attributes("type").Value = "Text") Then
                        Dim strCaption As String = AddSimpleText(curNodeChild)
                        If cbg.Caption = "" Then cbg.Caption = strCaption
                    End If

            End Select
        Next

        ' The group is added only after all of its boxes are collected.
        m_fv.AddCheckboxGroup(0, 0, cbg, False, 1, 0, True, False)
    End Function

    ''' <summary>
    ''' Creates a character text group from a Print Field entry. It reads the geometry in twips, a
    ''' template from GetCTextTemplate, the comb style, caption and prefill, then adds the group at
    ''' its top-left corner. The field rectangle is recorded together with the group so that
    ''' StripBoxes can remove drawn boxes inside the field and set the group's inset.
    ''' </summary>
    Private Function AddCTextGroup(ByRef n As System.Xml.XmlNode) As Boolean
        'This one should be the easy one
        '
        Dim curNodeChild As System.Xml.XmlNode
        Dim ctg As New MFCTextGroup
        Dim bGetLabel As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer
        Dim nHeight As Integer
        Dim strTemplate As String = ""
        Dim strDateFormat As String = ""
        Dim bTreatAsNumber As Boolean

        GetGeometry(n, x, y, w, h)

        ' The template must be known before SizeX is set, because the character cell width is the
        ' field width divided by the number of character specs. Example: 1440 twips over "NNNNNN"
        ' gives 240 twips per cell. An empty template gives one cell as wide as the field.
        GetCTextTemplate(n, strTemplate, strDateFormat, bTreatAsNumber)
        ctg.Template = strTemplate
        ctg.DateFormat = strDateFormat
        ctg.TreatAsNumber = bTreatAsNumber

        'Also add the geometry of the ctext object as a label, comment or ctextgroup
        m_rectAry.Add(New Drawing.Rectangle(x, y, w, h))

        'Add a reference too the ctg to a parallel array capturing base peration in MF coordinates
        '    	   and in the microforms object
        m_ctlAry.Add(ctg)

        'Our node should have a Name child, with the shape's name, type Entity attribute, 
        'a pos child with our location (and sometimes bounding rect)
        ctg.Name = n.Attributes("name").Value

        'Now, i need to traverse all children of the node checking for a format tag
        'we can also check for comb specs
        ctg.SizeX = CType(w / Math.Max(1, TalroVel.MiForms.CharSpec.GetCharSpecs(strTemplate).Count), Single)
        ' SizeY keeps the full field height, while SizeX above is the width of one character cell.
        ctg.SizeY = h
        bGetLabel = False

        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "CombOpt"
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        Dim curNodeCombChild As System.Xml.XmlNode
                        For Each curNodeCombChild In curNodeChild.ChildNodes
                            Select Case curNodeCombChild.Name
                                Case "CombHeight"
                                    ' CombHeight is treated as a percentage, and only values from
                                    ' 2 to 99 switch the style to CombLower. The text is converted
                                    ' implicitly under Option Strict Off, so non-numeric text
                                    ' throws.
                                    nHeight = curNodeCombChild.InnerText
                                    If nHeight > 1 And nHeight < 100 Then
                                        ctg.StyleEx = MFCTextGroup.StyleType.CombLower
                                        ctg.CombPercent = nHeight
                                    End If
                            End Select
                        Next
                    End If
                    'Look for a label, if the next thing we see is a text, convert that to the caption
                Case "Label"
                    ' An enabled Label makes the next Text entity the label. It is drawn, offered
                    ' as the caption, and the flag is cleared, so later Text entities are neither
                    ' drawn nor used. A Description caption wins whatever the order, because the
                    ' label only fills an empty caption.
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        bGetLabel = True
                    End If
                Case "Description"
                    ctg.Caption = curNodeChild.InnerText
                    'In TELEform, The label is represented as a text object with no type, inside the ctextgroup
                Case "Entity"
                    If bGetLabel Then
                        If curNodeChild.Attributes("type").Value = "Text" Then
                            Dim strCaption As String = AddSimpleText(curNodeChild)
                            If ctg.Caption = "" Then ctg.Caption = strCaption
                            bGetLabel = False
                        End If
                    End If

                Case "Prefill"
                    ctg.Prefill = curNodeChild.InnerText

            End Select
        Next

        ' Added at the field's top-left. Width and height travel on the group as SizeX per cell
        ' and SizeY.
        m_fv.AddCTextGroup(x, y, ctg, False, False, 1)
    End Function


    ''' <summary>
    ''' Creates an ink-edit control from an Image Zone entry. The shape name is the entity's name
    ''' attribute without its first five characters, so "MFIE_Notes" becomes "Notes"; a name shorter
    ''' than five characters makes Right throw. The control is placed by the corners (x, y) and (x +
    ''' w, y + h).
    ''' </summary>
    Private Function AddInkEdit(ByRef n As System.Xml.XmlNode) As Boolean
        Dim curNodeChild As System.Xml.XmlNode
        Dim obj As New MFInkEdit
        Dim strName As String
        Dim bGetLabel As Boolean
        Dim strCaption As String
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        GetGeometry(n, x, y, w, h)

        strName = n.Attributes("name").Value

        'remove the MFIE_ from the name
        strName = Right(strName, Len(strName) - 5)
        bGetLabel = False

        ' Caption rules match AddCTextGroup: Description sets the caption, and an enabled Label
        ' draws the next Text entity and uses it only if the caption is empty.
        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Label"
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        bGetLabel = True
                    End If
                Case "Description"
                    obj.Caption = curNodeChild.InnerText
                Case "Entity"
                    Select Case curNodeChild.Attributes("type").Value
                        Case "Text"
                            If bGetLabel Then
                                strCaption = AddSimpleText(curNodeChild)
                                If obj.Caption = "" Then obj.Caption = strCaption
                                bGetLabel = False
                            End If
                    End Select
                Case "Prefill"
                    obj.Prefill = curNodeChild.InnerText

            End Select
        Next

        m_fv.AddBasicShape(obj, strName, x, y, x + w, y + h, True, False)
    End Function

    ''' <summary>
    ''' Follows the AddInkEdit pattern for a GPS control, but drops six characters to match the
    ''' longer prefix, so "MFGPS_Loc" becomes "Loc". No Prefill is read.
    ''' </summary>
    Private Function AddGPS(ByRef n As System.Xml.XmlNode) As Boolean

        Dim curNodeChild As System.Xml.XmlNode
        Dim obj As New MFGPS
        Dim strName As String
        Dim bGetLabel As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        GetGeometry(n, x, y, w, h)

        strName = n.Attributes("name").Value

        'remove the MFGPS_ from the name
        strName = Right(strName, Len(strName) - 6)
        bGetLabel = False

        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Label"
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        bGetLabel = True
                    End If
                Case "Description"
                    obj.Caption = curNodeChild.InnerText
                Case "Entity"
                    Select Case curNodeChild.Attributes("type").Value
                        Case "Text"
                            If bGetLabel Then
                                Dim strCaption As String = AddSimpleText(curNodeChild)
                                If obj.Caption = "" Then obj.Caption = strCaption
                                bGetLabel = False
                            End If
                    End Select
            End Select
        Next

        m_fv.AddBasicShape(obj, strName, x, y, x + w, y + h, True, False)
    End Function

    ''' <summary>
    ''' Creates a picklist control like AddInkEdit, then makes a second pass over the entity to fill
    ''' its data source and value lists from the DataPath and Values children.
    ''' </summary>
    Private Function AddPicklist(ByRef n As System.Xml.XmlNode) As Boolean

        Dim curNodeChild As System.Xml.XmlNode
        Dim obj As New MFPicklist
        Dim strName As String
        Dim bGetLabel As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        GetGeometry(n, x, y, w, h)

        strName = n.Attributes("name").Value

        'remove the MFPL_ from the name
        strName = Right(strName, Len(strName) - 5)
        bGetLabel = False

        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Label"
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        bGetLabel = True
                    End If
                Case "Description"
                    obj.Caption = curNodeChild.InnerText
                Case "Entity"
                    Select Case curNodeChild.Attributes("type").Value
                        Case "Text"
                            If bGetLabel Then
                                Dim strCaption As String = AddSimpleText(curNodeChild)
                                If obj.Caption = "" Then obj.Caption = strCaption
                                bGetLabel = False
                            End If
                    End Select
                Case "Prefill"
                    obj.Prefill = curNodeChild.InnerText
            End Select
        Next

        ' The shape is added before the data source and values are filled in on obj.
        m_fv.AddBasicShape(obj, strName, x, y, x + w, y + h, True, False)

        'Here, I need to grab the pl data and set the attribs
        '       They are in node DataPath

        Dim dp As MFDatapath
        Dim subNodeDP As System.Xml.XmlNode
        Dim dm As MFDatamap
        Dim values As MFPicklistValueTuple
        Dim subNodeItems As System.Xml.XmlNode
        Dim subNodeItem As System.Xml.XmlNode
        Dim item As MFPicklistValueTupleItem

        ' Each DataPath becomes one static datapath whose DataMap children map each text to itself
        ' on both sides. Datapaths is cleared before the Add, so only the last DataPath element is
        ' kept.
        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "DataPath"
                    dp = New MFDatapath
                    dp.Type = MFDatapath.DPType.DPStatic
                    dp.Name = "Picklikst Source"
                    For Each subNodeDP In curNodeChild.ChildNodes
                        If subNodeDP.Name = "DataMap" Then
                            dm = New MFDatamap
                            dm.MiField = subNodeDP.InnerText
                            dm.CustField = subNodeDP.InnerText
                            dp.Datamaps.Add(dm)
                        End If
                    Next
                    obj.Datapaths.Clear()
                    obj.Datapaths.Add(dp)
                ' Each Items element becomes one value tuple, with one entry per Item child in
                ' document order. Tuples accumulate across all Values elements.
                Case "Values"
                    For Each subNodeItems In curNodeChild.ChildNodes
                        If subNodeItems.Name = "Items" Then
                            values = New MFPicklistValueTuple
                            For Each subNodeItem In subNodeItems.ChildNodes
                                If subNodeItem.Name = "Item" Then
                                    item = New MFPicklistValueTupleItem
                                    item.Value = subNodeItem.InnerText
                                    values.Tuples.Add(item)
                                End If
                            Next
                            obj.ValueTuples.Add(values)
                        End If
                    Next
            End Select
        Next

    End Function

    ''' <summary>
    ''' Barcode control built like AddInkEdit, with caption, label and prefill; the first five
    ''' characters of the name are dropped.
    ''' </summary>
    Private Function AddBarcode(ByRef n As System.Xml.XmlNode) As Boolean

        Dim curNodeChild As System.Xml.XmlNode
        Dim obj As New MFBarcode
        Dim strName As String
        Dim bGetLabel As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        GetGeometry(n, x, y, w, h)

        strName = n.Attributes("name").Value

        'remove the MFBC_ from the name
        strName = Right(strName, Len(strName) - 5)
        bGetLabel = False

        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Label"
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        bGetLabel = True
                    End If
                Case "Description"
                    obj.Caption = curNodeChild.InnerText
                Case "Entity"
                    Select Case curNodeChild.Attributes("type").Value
                        Case "Text"
                            If bGetLabel Then
                                Dim strCaption As String = AddSimpleText(curNodeChild)
                                If obj.Caption = "" Then obj.Caption = strCaption
                                bGetLabel = False
                            End If
                    End Select
                Case "Prefill"
                    obj.Prefill = curNodeChild.InnerText
            End Select
        Next

        m_fv.AddBasicShape(obj, strName, x, y, x + w, y + h, True, False)
    End Function

    ''' <summary>
    ''' Turns an MFDL_ zone into an MFStatic control, reading caption, label text and prefill as for
    ''' other entries.
    ''' </summary>
    Private Function AddDynamicLabel(ByRef n As System.Xml.XmlNode) As Boolean

        Dim curNodeChild As System.Xml.XmlNode
        Dim obj As New MFStatic
        Dim strName As String
        Dim bGetLabel As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        GetGeometry(n, x, y, w, h)

        strName = n.Attributes("name").Value

        'remove the MFDL_ from the name
        strName = Right(strName, Len(strName) - 5)
        bGetLabel = False

        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Label"
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        bGetLabel = True
                    End If
                Case "Description"
                    obj.Caption = curNodeChild.InnerText
                Case "Entity"
                    Select Case curNodeChild.Attributes("type").Value
                        Case "Text"
                            If bGetLabel Then
                                Dim strCaption As String = AddSimpleText(curNodeChild)
                                If obj.Caption = "" Then obj.Caption = strCaption
                                bGetLabel = False
                            End If
                    End Select
                Case "Prefill"
                    obj.Prefill = curNodeChild.InnerText
            End Select
        Next

        m_fv.AddBasicShape(obj, strName, x, y, x + w, y + h, True, False)
    End Function

    ''' <summary>
    ''' Audio annotation control built like AddInkEdit, reading only caption and label; there is no
    ''' prefill.
    ''' </summary>
    Private Function AddAudioAnnotation(ByRef n As System.Xml.XmlNode) As Boolean

        Dim curNodeChild As System.Xml.XmlNode
        Dim obj As New MFAudioAnnotation
        Dim strName As String
        Dim bGetLabel As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        GetGeometry(n, x, y, w, h)

        strName = n.Attributes("name").Value

        'remove the MFAA_ from the name
        strName = Right(strName, Len(strName) - 5)
        bGetLabel = False

        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Label"
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        bGetLabel = True
                    End If
                Case "Description"
                    obj.Caption = curNodeChild.InnerText
                Case "Entity"
                    Select Case curNodeChild.Attributes("type").Value
                        Case "Text"
                            If bGetLabel Then
                                Dim strCaption As String = AddSimpleText(curNodeChild)
                                If obj.Caption = "" Then obj.Caption = strCaption
                                bGetLabel = False
                            End If
                    End Select
            End Select
        Next

        m_fv.AddBasicShape(obj, strName, x, y, x + w, y + h, True, False)
    End Function

    ''' <summary>
    ''' Image annotation control built like AddInkEdit, reading only caption and label.
    ''' </summary>
    Private Function AddImageAnnotation(ByRef n As System.Xml.XmlNode) As Boolean

        Dim curNodeChild As System.Xml.XmlNode
        Dim obj As New MFImageAnnotation
        Dim strName As String
        Dim bGetLabel As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        GetGeometry(n, x, y, w, h)

        strName = n.Attributes("name").Value

        'remove the MFIA_ from the name
        strName = Right(strName, Len(strName) - 5)
        bGetLabel = False

        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Label"
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        bGetLabel = True
                    End If
                Case "Description"
                    obj.Caption = curNodeChild.InnerText
                Case "Entity"
                    Select Case curNodeChild.Attributes("type").Value
                        Case "Text"
                            If bGetLabel Then
                                Dim strCaption As String = AddSimpleText(curNodeChild)
                                If obj.Caption = "" Then obj.Caption = strCaption
                                bGetLabel = False
                            End If
                    End Select
            End Select
        Next

        m_fv.AddBasicShape(obj, strName, x, y, x + w, y + h, True, False)
    End Function

    ''' <summary>
    ''' Grid control built like AddInkEdit, reading only caption and label.
    ''' </summary>
    Private Function AddGrid(ByRef n As System.Xml.XmlNode) As Boolean

        Dim curNodeChild As System.Xml.XmlNode
        Dim obj As New MFGrid
        Dim strName As String
        Dim bGetLabel As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        GetGeometry(n, x, y, w, h)

        strName = n.Attributes("name").Value

        'remove the MFGR_ from the name
        strName = Right(strName, Len(strName) - 5)
        bGetLabel = False

        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Label"
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        bGetLabel = True
                    End If
                Case "Description"
                    obj.Caption = curNodeChild.InnerText
                Case "Entity"
                    Select Case curNodeChild.Attributes("type").Value
                        Case "Text"
                            If bGetLabel Then
                                Dim strCaption As String = AddSimpleText(curNodeChild)
                                If obj.Caption = "" Then obj.Caption = strCaption
                                bGetLabel = False
                            End If
                    End Select
            End Select
        Next

        m_fv.AddBasicShape(obj, strName, x, y, x + w, y + h, True, False)
    End Function

    ''' <summary>
    ''' Region control built like AddInkEdit, reading only caption and label.
    ''' </summary>
    Private Function AddRegion(ByRef n As System.Xml.XmlNode) As Boolean

        Dim curNodeChild As System.Xml.XmlNode
        Dim obj As New MFRegion
        Dim strName As String
        Dim bGetLabel As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        GetGeometry(n, x, y, w, h)

        strName = n.Attributes("name").Value

        'remove the MFRG_ from the name
        strName = Right(strName, Len(strName) - 5)
        bGetLabel = False

        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Label"
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        bGetLabel = True
                    End If
                Case "Description"
                    obj.Caption = curNodeChild.InnerText
                Case "Entity"
                    Select Case curNodeChild.Attributes("type").Value
                        Case "Text"
                            If bGetLabel Then
                                Dim strCaption As String = AddSimpleText(curNodeChild)
                                If obj.Caption = "" Then obj.Caption = strCaption
                                bGetLabel = False
                            End If
                    End Select
            End Select
        Next

        m_fv.AddBasicShape(obj, strName, x, y, x + w, y + h, True, False)
    End Function

    ''' <summary>
    ''' Hidden control built like AddInkEdit, reading caption, label and prefill.
    ''' </summary>
    Private Function AddHidden(ByRef n As System.Xml.XmlNode) As Boolean

        Dim curNodeChild As System.Xml.XmlNode
        Dim obj As New MFHidden
        Dim strName As String
        Dim bGetLabel As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        GetGeometry(n, x, y, w, h)

        strName = n.Attributes("name").Value

        'remove the MFHD_ from the name
        strName = Right(strName, Len(strName) - 5)
        bGetLabel = False

        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Label"
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        bGetLabel = True
                    End If
                Case "Description"
                    obj.Caption = curNodeChild.InnerText
                Case "Entity"
                    Select Case curNodeChild.Attributes("type").Value
                        Case "Text"
                            If bGetLabel Then
                                Dim strCaption As String = AddSimpleText(curNodeChild)
                                If obj.Caption = "" Then obj.Caption = strCaption
                                bGetLabel = False
                            End If
                    End Select
                Case "Prefill"
                    obj.Prefill = curNodeChild.InnerText
            End Select
        Next


        m_fv.AddBasicShape(obj, strName, x, y, x + w, y + h, True, False)
    End Function

    ''' <summary>
    ''' Fallback for Image Zone ids without a known prefix. The name attribute is used whole, and
    ''' the control is typed as the MFFormControl base, through which Caption and Prefill are set.
    ''' </summary>
    Private Function AddFreeform(ByRef n As System.Xml.XmlNode) As Boolean

        Dim curNodeChild As System.Xml.XmlNode
        Dim obj As MFFormControl
        Dim strName As String
        Dim bGetLabel As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        GetGeometry(n, x, y, w, h)

        'Initialize the control object here
        obj = New MFFreeform

        strName = n.Attributes("name").Value

        bGetLabel = False
        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "Label"
                    If curNodeChild.Attributes("enabled").Value = "true" Then
                        bGetLabel = True
                    End If
                Case "Description"
                    obj.Caption = curNodeChild.InnerText
                Case "Entity"
                    Select Case curNodeChild.Attributes("type").Value
                        Case "Text"
                            If bGetLabel Then
                                Dim strCaption As String = AddSimpleText(curNodeChild)
                                If obj.Caption = "" Then obj.Caption = strCaption
                                bGetLabel = False
                            End If
                    End Select
                Case "Prefill"
                    obj.Prefill = curNodeChild.InnerText
            End Select
        Next

        m_fv.AddBasicShape(obj, strName, x, y, x + w, y + h, True, False)
    End Function

    ''' <summary>
    ''' Creates a hotspot from a Radio entity whose name starts with MFHS_, dropping those five
    ''' characters from the name. Its bounds come from the nested Check entity rather than from the
    ''' Radio itself, and the last Check wins if there are several. The Check's Value text selects
    ''' the hotspot type, and unknown values leave the type at its default.
    ''' </summary>
    Private Function AddHotspot(ByRef n As System.Xml.XmlNode) As Boolean
        Dim curNodeChild As System.Xml.XmlNode
        Dim hs As New MFHotspot
        Dim strName As String
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        strName = n.Attributes("name").Value

        'Remove the MFHS_ tag from the name
        strName = Right(strName, Len(strName) - 5)

        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                'An ID indicates this is a transmission button, page, save, calibrate etc
                Case "Description"
                    hs.Caption = curNodeChild.InnerText
                Case "Entity"
                    Select Case curNodeChild.Attributes("type").Value
                        ' The label is drawn as a text shape but, unlike in the other controls, it
                        ' is not used as the caption.
                        Case "Text"
                            'This is our label
                            AddSimpleText(curNodeChild)
                        Case "Check"
                            'First, a bit of a kludge, get the geometry
                            GetGeometry(curNodeChild, x, y, w, h)
                            Dim curSubNode As System.Xml.XmlNode
                            For Each curSubNode In curNodeChild.ChildNodes
                                Select Case curSubNode.Name
                                    Case "Value"
                                        Dim strValue = curSubNode.InnerText
                                        Select Case strValue
                                            Case "FORM_ID"
                                                hs.Type = MFHotspot.HotspotType.FormID
                                            Case "PAGE"
                                                hs.Type = MFHotspot.HotspotType.Page
                                                ' PAGE records the number of the page being
                                                ' imported. A Page child read afterwards overwrites
                                                ' this value.
                                                hs.Value = m_nCurrPage
                                            Case "TRANSMIT"
                                                hs.Type = MFHotspot.HotspotType.Finish
                                            Case "COMPLETE", "SUSPEND"
                                                hs.Type = MFHotspot.HotspotType.Save
                                            Case "CALIBRATE"
                                                hs.Type = MFHotspot.HotspotType.Calibrate
                                            Case "FORM_ID_PAGE_CALIBRATE"
                                                hs.Type = MFHotspot.HotspotType.FormIDPageCalibrate
                                            Case "FORM_ID_CALIBRATE"
                                                hs.Type = MFHotspot.HotspotType.FormIDCalibrate
                                            Case "PAGE_CALIBRATE"
                                                hs.Type = MFHotspot.HotspotType.PageCalibrate
                                            Case "FORM_ID_PAGE"
                                                hs.Type = MFHotspot.HotspotType.FormIDPage
                                            Case "EXTENSION"
                                                hs.Type = MFHotspot.HotspotType.Extension
                                            Case "CONTINUE"
                                                hs.Type = MFHotspot.HotspotType.ContinueHS
                                            Case "IR_SEND"
                                                hs.Type = MFHotspot.HotspotType.IRSend
                                            Case "ANNOTATION_PLAY"
                                                hs.Type = MFHotspot.HotspotType.AnnotationPlay
                                            Case "ANNOTATION_RECORD"
                                                hs.Type = MFHotspot.HotspotType.AnnotationRecord
                                            Case "ANNOTATION_STOP"
                                                hs.Type = MFHotspot.HotspotType.AnnotationStop
                                        End Select
                                        'If the hotspot is on a page, this value will tell us which page
                                    Case "Page"
                                        hs.Value = curSubNode.InnerText
                                End Select
                            Next
                    End Select
            End Select
        Next

        m_fv.AddBasicShape(hs, strName, x, y, x + w, y + h, True, False)
    End Function

    ''' <summary>
    ''' Draws a plain text shape from a Text entity and returns its label so that callers can use it
    ''' as a caption. The font and label come from the entity's CSRichText child through
    ''' GetSimpleText; if there are several children the last one wins, and with none the label is
    ''' empty and the size is 0. The shape is placed at the entity's top-left and locked against
    ''' resizing.
    ''' </summary>
    Private Function AddSimpleText(ByRef n As System.Xml.XmlNode, Optional ByVal bCenterVert As Boolean = False) As String
        Dim strFont As String = ""
        Dim nSize As Integer
        Dim bBold As Boolean
        Dim bItalic As Boolean

        Dim strLabel As String = ""
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer
        Dim shp As POLARDRAW20Lib.Shape
        Dim xc As Drawing.Color
        Dim offset As Integer

        GetGeometry(n, x, y, w, h)

        'we have a text label with no box
        Dim cstext As System.Xml.XmlNode
        For Each cstext In n.ChildNodes
            If cstext.Name = "CSRichText" Then
                GetSimpleText(cstext, strLabel, strFont, nSize, bBold, bItalic, xc)
            End If
        Next

        ' Moves the text down by half of the space its height leaves free. For example, a 600-twip
        ' box with text 240 twips tall (nSize times TwipsPerPoint) gives an offset of 180.
        If bCenterVert Then
            offset = CInt(((h) - (nSize) * TwipsPerPoint) / 2)
            y = y + offset
        End If

        Try
            'Create shape using label and font info
            'it seems to me that the x and y are relative to the entire page
            shp = m_pdctl.ActivePage.Shapes.AddText(strLabel, x, y)
            ' The text color is applied as the shape's line color, converted to an OLE color
            ' value. Drawing errors are logged, and the label is still returned.
            shp.Line.Color = Convert.ToUInt32(Drawing.ColorTranslator.ToOle(xc))
            shp.Text.Font.Name = strFont
            shp.Text.Font.Size = nSize
            shp.Text.Font.Bold = bBold
            shp.Text.Font.Italic = bItalic
            shp.Lock.AgainstResize = True
            shp.SimpleTextFormat = True

        Catch ex As Exception
            DumpException(ex)
        End Try

        AddSimpleText = strLabel
    End Function

    ''' <summary>
    ''' Places a Text entity either as simple text or as an RTF block. Spans are counted across all
    ''' paragraphs of the CSRichText children, stopping at the second. Exactly one span with
    ''' float-rich off goes to AddSimpleText. Zero or several spans, or float-rich on, build RTF
    ''' through GetRichText into an unbordered, unfilled rectangle covering the entity.
    ''' </summary>
    Private Function AddRichText(ByRef n As System.Xml.XmlNode) As Boolean
        Dim strLabel As String = ""
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer

        Dim nspNum As Integer = 0
        Dim child As System.Xml.XmlNode
        Dim subChild As System.Xml.XmlNode

        For Each child In n.ChildNodes
            If child.Name = "CSRichText" Then
                For Each subChild In child.ChildNodes
                    'This will either be paragraphs or spans, depending
                    'We simply encode the rich text we find
                    If subChild.Name = "Paragraph" Then
                        Dim curSubSub As Xml.XmlNode
                        For Each curSubSub In subChild.ChildNodes
                            If curSubSub.Name = "Span" Then
                                nspNum = nspNum + 1
                                ' GoTo leaves all three nested loops at once, since only whether
                                ' the count is 0, 1 or more matters.
                                If nspNum > 1 Then GoTo BREAK
                            End If
                        Next
                    End If
                Next
            End If
        Next
BREAK:

        'if there is only one run in the entire thing, add it as simple text
        ' And it maps depieceside a label or textgroup
        If m_bFloatRich = False And nspNum = 1 Then
            AddSimpleText(n)
            Return True
        End If

        GetGeometry(n, x, y, w, h)

        For Each child In n.ChildNodes
            If child.Name = "CSRichText" Then
                GetRichText(child, strLabel)
            End If
        Next

        'Create the shape here
        Dim shp As POLARDRAW20Lib.Shape
        Try
            ' The shape type is pdpRectangle, so StripBoxes deletes it if it lies inside a
            ' recorded text or checkbox area.
            shp = m_pdctl.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.pdpRectangle, x, y, x + w, y + h)
            shp.HasLine = False
            shp.IsFilled = False
            shp.Text.RTFText = strLabel

        Catch ex As Exception
            DumpException(ex)

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Picks the line kind from the tf:object child: "Line" uses explicit end points, and
    ''' "Horizontal/Vertical Line" uses the Pos box. Other types draw nothing.
    ''' </summary>
    Private Function AddLine(ByRef n As System.Xml.XmlNode) As Boolean
        Dim curNodeChild As System.Xml.XmlNode
        For Each curNodeChild In n.ChildNodes
            Select Case curNodeChild.Name
                Case "tf:object"
                    'A line node has a Pen style - use the font style to indicate
                    'Solid/nothing, and color
                    If curNodeChild.Attributes("type").Value = "Line" Then
                        AddArbitraryLine(n)
                    ElseIf curNodeChild.Attributes("type").Value = "Horizontal/Vertical Line" Then
                        AddOrthogonalLine(n)
                    End If
            End Select
        Next

    End Function

    ''' <summary>
    ''' Draws from the Pos corner (x, y) to (x + w, y + h), so a horizontal line with zero height
    ''' runs from (x, y) to (x + w, y). The width is in twips from GetLine, and a pen without
    ''' "solid" hides the line.
    ''' </summary>
    Private Function AddOrthogonalLine(ByRef n As System.Xml.XmlNode) As Boolean

        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer
        Dim xColor As Drawing.Color
        Dim nThickness As Integer
        Dim bHasPen As Boolean
        Dim shp As POLARDRAW20Lib.Shape

        GetGeometry(n, x, y, w, h)
        GetLine(n, xColor, nThickness, bHasPen)

        'create the line
        Try
            shp = m_pdctl.ActivePage.Shapes.AddLine(x, y, x + w, y + h)
            shp.Line.Color = Convert.ToUInt32(Drawing.ColorTranslator.ToOle(xColor))
            shp.Line.Width = nThickness
            shp.HasLine = bHasPen
        Catch ex As Exception
            DumpException(ex)

        End Try

    End Function

    ''' <summary>
    ''' Uses the X1, Y1, X2 and Y2 children in source units, each converted to twips. A missing
    ''' coordinate stays 0, and CInt accepts decimal text, rounding it.
    ''' </summary>
    Private Function AddArbitraryLine(ByRef n As System.Xml.XmlNode) As Boolean

        Dim xColor As Drawing.Color
        Dim nThickness As Integer
        Dim bHasPen As Boolean
        Dim shp As POLARDRAW20Lib.Shape
        Dim x1 As Integer
        Dim x2 As Integer
        Dim y1 As Integer
        Dim y2 As Integer

        GetLine(n, xColor, nThickness, bHasPen)

        Dim curSubNode As System.Xml.XmlNode
        For Each curSubNode In n.ChildNodes
            Select Case curSubNode.Name
                Case "X1"
                    x1 = TELEformToTwips(CInt(curSubNode.InnerText))
                Case "Y1"
                    y1 = TELEformToTwips(CInt(curSubNode.InnerText))
                Case "X2"
                    x2 = TELEformToTwips(CInt(curSubNode.InnerText))
                Case "Y2"
                    y2 = TELEformToTwips(CInt(curSubNode.InnerText))
            End Select
        Next

        Try
            shp = m_pdctl.ActivePage.Shapes.AddLine(x1, y1, x2, y2)
            shp.Line.Color = Convert.ToUInt32(Drawing.ColorTranslator.ToOle(xColor))
            shp.Line.Width = nThickness
            shp.HasLine = bHasPen
        Catch ex As Exception
            DumpException(ex)

        End Try


    End Function


    ''' <summary>
    ''' Draws a rectangle whose outline comes from GetLine and whose fill comes from GetFill.
    ''' </summary>
    Private Function AddRectangle(ByRef n As System.Xml.XmlNode) As Boolean
        Dim bHasPen As Boolean
        Dim bFilled As Boolean
        Dim xColor As Drawing.Color
        Dim xFillColor As Drawing.Color
        Dim nThickness As Integer
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer
        Dim shp As POLARDRAW20Lib.Shape

        GetGeometry(n, x, y, w, h)
        GetLine(n, xColor, nThickness, bHasPen)
        GetFill(n, xFillColor, bFilled)

        Dim xWhite As Drawing.Color = Drawing.Color.FromArgb(255, 255, 255)

        Try
            ' With the delete-invisible option on, a rectangle is skipped when it is filled solid
            ' white and its outline is white or absent. Color.Equals matches the white built by
            ' FromArgb; a color never set by GetLine or GetFill stays Color.Empty and does not
            ' match.
            If m_bDeleteInvisible And (xColor.Equals(xWhite) Or Not bHasPen) And (xFillColor.Equals(xWhite) And bFilled) Then
                AddRectangle = True
                Exit Function
            End If

            shp = m_pdctl.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.pdpRectangle, x, y, x + w, y + h)
            shp.Line.Color = Convert.ToUInt32(Drawing.ColorTranslator.ToOle(xColor))
            shp.Line.Width = nThickness
            shp.HasLine = bHasPen
            shp.Fill.Color = Convert.ToUInt32(Drawing.ColorTranslator.ToOle(xFillColor))
            shp.IsFilled = bFilled

        Catch ex As Exception
            DumpException(ex)

        End Try


    End Function

    ''' <summary>
    ''' Same as AddRectangle without the invisible test. Ellipses, like rectangles, are candidates
    ''' for StripBoxes.
    ''' </summary>
    Private Function AddEllipse(ByRef n As System.Xml.XmlNode) As Boolean
        Dim bHasPen As Boolean
        Dim bFilled As Boolean
        Dim xColor As Drawing.Color
        Dim xFillColor As Drawing.Color
        Dim nThickness As Integer
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer
        Dim shp As POLARDRAW20Lib.Shape

        GetGeometry(n, x, y, w, h)
        GetLine(n, xColor, nThickness, bHasPen)
        GetFill(n, xFillColor, bFilled)

        'create the ellipse
        Try
            shp = m_pdctl.ActivePage.Shapes.Add(POLARDRAW20Lib.polShapeType.pdpEllipse, x, y, x + w, y + h)
            shp.Line.Color = Convert.ToUInt32(Drawing.ColorTranslator.ToOle(xColor))
            shp.Line.Width = nThickness
            shp.HasLine = bHasPen
            shp.Fill.Color = Convert.ToUInt32(Drawing.ColorTranslator.ToOle(xFillColor))
            shp.IsFilled = bFilled
        Catch ex As Exception
            DumpException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Adds an image from a folder next to the imported XML, named after the zero-padded form id.
    ''' For example, the file forms\a.xml, form id "42" and Image "logo.bmp" give
    ''' forms\00042_files\logo.bmp. A file that does not exist is skipped without a message.
    ''' </summary>
    Private Function AddPicture(ByRef n As System.Xml.XmlNode) As Boolean
        Dim x As Integer
        Dim y As Integer
        Dim w As Integer
        Dim h As Integer
        'Filename had better have path!!
        Dim strFilename As String
        Dim strFormID As String
        Dim nLen As Integer
        Dim nCount As Integer

        'First, see if we can find the image file
        GetGeometry(n, x, y, w, h)
        strFilename = ""
        Dim curSubNode As System.Xml.XmlNode
        For Each curSubNode In n.ChildNodes
            If curSubNode.Name = "Image" Then
                strFilename = curSubNode.InnerText
            End If
        Next

        'Pad formid with leading zeros, and set file path
        strFormID = m_strFormID
        nLen = Len(strFormID)

        ' Adds 5 minus the length in zeros for ids of up to four characters, so "42" becomes
        ' "00042". Ids of five or more characters are unchanged.
        For nCount = nLen To 4
            strFormID = "0" & strFormID
        Next

        ' The regex replaces the last path segment, meaning everything after the final slash or
        ' backslash, with the folder name plus a separator, and the Image text is then appended. A
        ' bare file name with no separator is replaced whole.
        strFilename = Text.RegularExpressions.Regex.Replace(m_strFilename, "[^\\/]+$", strFormID & "_files" & IO.Path.DirectorySeparatorChar) & strFilename

        If (System.IO.File.Exists(strFilename)) Then
            Try
                m_fv.AddPicture(x, y, strFilename)
            Catch ex As Exception
                DumpException(ex)
            End Try
        End If

    End Function

    ''' <summary>
    ''' Keeps the given control as the scratch drawing control and turns off its undo recording. The
    ''' import itself takes its drawing control from the view, page by page.
    ''' </summary>
    Public Sub New(ByVal xpd As AxPOLARDRAW20Lib.AxPOLARDraw)
        m_scratchPD = xpd
        m_scratchPD.RecordUndo = False

    End Sub

End Class
