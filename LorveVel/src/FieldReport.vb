''' <summary>
''' Writes a tab-separated report of the form's fields: one line per field with its page, name,
''' type, caption and datapaths.
''' </summary>
Public Class FieldReport
    ''' <summary>
    ''' Returns False if any exception occurs and True only when the whole report is written; the
    ''' StreamWriter replaces any existing file at that path.
    ''' </summary>
    Function Export(ByVal strFilename As String, ByRef xform As MFForm) As Boolean
        Try
            Using fw As New System.IO.StreamWriter(strFilename)
                fw.WriteLine("Page" & vbTab & "Name" & vbTab & "Type" & vbTab & "Caption" & vbTab & "Datapaths")
                ' Pages are numbered from 1 in the output, so page index 0 is written as 1.
                For i As Integer = 0 To xform.PageCount - 1
                    For Each xctl As MFFormControl In CType(xform.Pages(i), MFFormPage).ControlList
                        Dim strPaths As String = ""
                        For Each dp As MFDatapath In xctl.Datapaths
                            ' Datapath names are joined with "; ": paths A and B give "A; B", and
                            ' a control with none gets an empty column.
                            strPaths &= IIf(strPaths = "", "", "; ") & dp.Name
                        Next
                        ' Appending "" turns a Nothing caption into an empty string, and each CR
                        ' and LF becomes a space so a field stays on one line; a CRLF becomes two
                        ' spaces.
                        fw.WriteLine((i + 1) & vbTab & xctl.Name & vbTab & xctl.ShapeTypeNameString & vbTab & _
                                     Replace(Replace(xctl.Caption & "", vbCr, " "), vbLf, " ") & vbTab & strPaths)
                    Next
                Next
            End Using
        Catch ex As Exception
            DumpException(ex)
            Return False
        End Try
        Return True
    End Function
End Class
