' Writes the drawn form out as an HTML file: a POST form whose fields are rows of a two-column
' table, with captions on the left and inputs on the right. Export opens the file, reads the form
' action from the registry, and walks the pages in order. For each page, ExportPage loads its
' vector drawing into the shared drawing control and then sends every control to a writer chosen
' by its shape type. ExportMultiline measures shapes on that loaded page, so it relies on
' ExportPage having loaded the page first. All writers append to the same open StreamWriter.
Imports LorveVel.Utils
Imports POLARDRAW20Lib
Imports AxPOLARDRAW20Lib

Public Class HTMLForm
    Function Export(ByVal strFilename As String, ByRef xform As MFForm, ByRef xpd As AxPOLARDraw, ByVal xprefs As DrawingPrefs) As Boolean

        Dim fs As System.IO.FileStream
        Dim fw As System.IO.StreamWriter
        Try
            ' FileMode.Create overwrites any existing file. If the file cannot be opened, the
            ' error is logged and False is returned before anything is written.
            fs = New System.IO.FileStream(strFilename, System.IO.FileMode.Create, IO.FileAccess.Write)
            fw = New System.IO.StreamWriter(fs)
        Catch ex As Exception
            DumpException(ex)
            Return False
        End Try
        Dim strAction As String
        strAction = RegMgr.ReadStrValue("HTMLFormAction", "")

        ' When no action is stored, an empty value is written back under the same name, and the
        ' form's ACTION attribute is left empty.
        If strAction = "" Then
            RegMgr.WriteStrValue("HTMLFormAction", "", "")
        End If


        fw.WriteLine("<FORM METHOD=""POST"" ACTION=""" & strAction & """><TABLE BORDER=0>")

        Dim i As Integer
        For i = 0 To xform.PageCount - 1
            ' Pages are passed 1-based numbers. On the first page that fails to load, the writer
            ' is closed and False is returned, so the file keeps only the rows written up to that
            ' point.
            If Me.ExportPage(xform.Pages(i), xpd, i + 1, fw, xprefs) = False Then
                fw.Close()
                Return False
            End If

        Next
        ' A final row with an empty caption cell holds the submit button.
        fw.WriteLine("<TR><TD VALIGN=""top""></TD>")
        fw.WriteLine("<TD VALIGN=""top"">")
        fw.WriteLine("<INPUT TYPE=""submit"" NAME=""Submit"" VALUE=""Submit"">")
        fw.WriteLine("</TD></TR>")

        fw.WriteLine("</TABLE></FORM>")
        fw.Close()

        Return True

    End Function
    Private Function ExportPage(ByRef xpage As MFFormPage, ByRef xpd As AxPOLARDraw, ByVal npage As Integer, ByRef xfw As System.IO.StreamWriter, ByVal xprefs As DrawingPrefs) As Boolean
        ' Loading the page's vector drawing makes it the drawing control's active page, which the
        ' shape lookups below depend on.
        If xpage.LoadVectorRepresentation(xpd) = False Then Return False

        ' All shapes on the page are ungrouped before any control is exported. ExportMultiline
        ' later looks up shapes on this page by their IDs.
        xpd.ActivePage.Shapes.SelectAll()
        xpd.ActivePage.Selection.ShapeRange.Ungroup(True)

        Dim xctl As MFFormControl
        Dim i As Integer
        For i = 0 To xpage.ControlList.Count - 1
            xctl = xpage.ControlList(i)
            ' Shape types with no matching case produce no HTML.
            Select Case xctl.ShapeType
                Case MFForm.ShapeType.CheckboxGroup
                    Me.ExportCheckboxGroup(CType(xctl, MFCheckboxGroup), xfw)
                Case MFForm.ShapeType.CTextGroup
                    Me.ExportCTextGroup(CType(xctl, MFCTextGroup), xfw)
                Case MFForm.ShapeType.Freeform, MFForm.ShapeType.InkEdit, MFForm.ShapeType.DynamicLabel
                    Me.ExportMultiline(xctl, xpd, xfw, xprefs)
                Case MFForm.ShapeType.Hidden
                    Me.ExportHidden(xctl, xfw)
                Case MFForm.ShapeType.Picklist
                    Me.ExportPicklist(CType(xctl, MFPicklist), xfw)
            End Select
        Next
        Return True

    End Function
    Private Sub ExportCheckboxGroup(ByRef xctl As MFCheckboxGroup, ByRef xfw As System.IO.StreamWriter)

        xfw.WriteLine("<TR><TD VALIGN=""top"">" & xctl.Caption & "</TD>")
        xfw.WriteLine("<TD VALIGN=""top"">")

        Dim i As Integer
        Dim xcb As MFCheckbox

        ' In a mutually exclusive group, every radio button shares the group's name, so only one
        ' value is submitted. Otherwise each checkbox is named on its own.
        If xctl.Mutex = True Then
            For i = 0 To xctl.Checkboxes.Count - 1
                xcb = xctl.Checkboxes(i)
                xfw.WriteLine("<INPUT TYPE=""radio"" NAME=""" & xctl.Name & """ VALUE=""" & xcb.Value & """> " & xcb.Caption)

            Next
        Else
            For i = 0 To xctl.Checkboxes.Count - 1
                xcb = xctl.Checkboxes(i)
                xfw.WriteLine("<INPUT TYPE=""checkbox"" NAME=""" & xcb.Name & """ VALUE = """ & xcb.Value & """> " & xcb.Caption)
            Next
        End If


        xfw.WriteLine("</TD></TR>")

    End Sub
    Private Sub ExportHidden(ByRef xctl As MFFormControl, ByRef xfw As System.IO.StreamWriter)
        xfw.WriteLine("<INPUT TYPE=""hidden"" NAME=""" & xctl.Name & """ VALUE=""" & xctl.PrefillClean & """>")

    End Sub
    Private Sub ExportCTextGroup(ByRef xctl As MFCTextGroup, ByRef xfw As System.IO.StreamWriter)
        xfw.WriteLine("<TR><TD VALIGN=""top"">" & xctl.Caption & "</TD>")
        xfw.WriteLine("<TD VALIGN=""top"">")
        ' TemplateLength caps how many characters the browser accepts.
        xfw.WriteLine("<INPUT NAME=""" & xctl.Name & """ MAXLENGTH=""" & CStr(xctl.TemplateLength) &
            """ VALUE=""" & xctl.PrefillClean & """>")
        xfw.WriteLine("</TD></TR>")

    End Sub
    Private Sub ExportMultiline(ByRef xctl As MFFormControl, ByRef xpd As AxPOLARDraw, ByRef xfw As System.IO.StreamWriter, ByVal xprefs As DrawingPrefs)
        Dim xsh As Shape = xpd.ActivePage.Shapes.ItemFromID(xctl.ShapeID)

        ' Shape sizes may be negative, so absolute values are taken before converting them to
        ' points.
        Dim nWidthPt As Integer = CInt(Math.Abs(xsh.Width) / TwipsPerPoint)
        Dim nHeightPt As Integer = CInt(Math.Abs(xsh.Height) / TwipsPerPoint)
        ' Each row is allowed 1.5 times the font size. For example, with a 60 pt tall shape and 10
        ' pt font, 60/15 gives 4 rows, so a TEXTAREA is written. A 20 pt shape gives 1.33, which
        ' rounds to 1 row, so a single-line INPUT is written instead.
        Dim nrows As Integer = CInt(nHeightPt / (1.5 * xprefs.FontSize))
        xfw.WriteLine("<TR><TD VALIGN=""top"">" & xctl.Caption & "</TD>")
        xfw.WriteLine("<TD VALIGN=""top"">")
        If nrows > 1 Then 'multilineedit
            ' Each column is taken as 0.6 of the font size. For example, a 300 pt wide shape at 10
            ' pt font gives 300/6 = 50 columns.
            Dim ncols As Integer = CInt(nWidthPt / (xprefs.FontSize * 0.6))
            xfw.WriteLine("<TEXTAREA NAME=""" & xctl.Name & """ WRAP=""virtual"" ROWS=""" & CStr(nrows) & """ COLS=""" & CStr(ncols) & """>" & xctl.PrefillClean & "</TEXTAREA>")
        Else
            xfw.WriteLine("<INPUT NAME=""" & xctl.Name & """ VALUE=""" & xctl.PrefillClean & """>")

        End If

        xfw.WriteLine("</TD></TR>")


    End Sub
    Private Sub ExportPicklist(ByRef xctl As MFPicklist, ByRef xfw As System.IO.StreamWriter)
        xfw.WriteLine("<TR><TD VALIGN=""top"">" & xctl.Caption & "</TD>")
        xfw.WriteLine("<TD VALIGN=""top"">")
        xfw.WriteLine("<SELECT NAME=""" & xctl.Name & """>")
        ' This leading empty OPTION is selected by default, so no value is preset.
        xfw.WriteLine("<OPTION>")
        Dim i As Integer
        For i = 0 To xctl.ValueTuples.Count - 1
            Dim xtuple As MFPicklistValueTuple = xctl.ValueTuples(i)
            ' Tuples with no items are skipped. Only the first item is used, as both the option's
            ' value and its visible text.
            If xtuple.Tuples.Count > 0 Then
                Dim xtupitem As MFPicklistValueTupleItem = xtuple.Tuples(0)
                xfw.WriteLine("<OPTION VALUE=""" & xtupitem.Value & """> " & xtupitem.Value)
            End If
        Next

        xfw.WriteLine("</SELECT>")
        xfw.WriteLine("</TD></TR>")
    End Sub


End Class
