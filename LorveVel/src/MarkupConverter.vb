Namespace Global.TalroVel.MiForms.Designer.MarkupConverter
    ''' <summary>
    ''' Turns rich text into HTML: one DIV per paragraph, separated by CR, with a SPAN per run of
    ''' equal font and colour. Font sizes are in pixels ("font-size:N;"), as SVGExporter reads them.
    ''' </summary>
    Public Class MarkupConverter
        ''' <summary>
        ''' Loads the RTF into a hidden RichTextBox and walks its plain text one character at a
        ''' time, selecting each character to read its font and colour; a run grows until a
        ''' character differs and then becomes one SPAN.
        ''' </summary>
        Public Function ConvertRtfToHtml(ByVal strRtf As String) As String
            Dim sb As New System.Text.StringBuilder
            Using rtb As New System.Windows.Forms.RichTextBox
                rtb.Rtf = strRtf
                Dim nStart As Integer = 0
                ' nStart is the offset of this line's first character in rtb.Text; a line with no
                ' characters gives an empty DIV.
                For Each strLine As String In rtb.Text.Split(ControlChars.Lf)
                    ' CR goes between DIVs, never before the first one.
                    If sb.Length > 0 Then sb.Append(ControlChars.Cr)
                    sb.Append("<DIV STYLE=""margin:0;"">")
                    Dim i As Integer = 0
                    While i < strLine.Length
                        rtb.Select(nStart + i, 1)
                        Dim fnt As Font = rtb.SelectionFont, clr As Color = rtb.SelectionColor
                        Dim j As Integer = i + 1
                        Do While j < strLine.Length
                            rtb.Select(nStart + j, 1)
                            If Not rtb.SelectionFont.Equals(fnt) OrElse rtb.SelectionColor <> clr Then Exit Do
                            j += 1
                        Loop
                        ' Points become pixels by multiplying by 1.33333, so 12 pt gives 15.99996,
                        ' rounded to 16; masking ToArgb with FFFFFF drops alpha, so red gives
                        ' FF0000.
                        sb.Append("<SPAN STYLE=""font-family:" & fnt.Name & ";font-size:" & Math.Round(fnt.SizeInPoints * 1.33333, 2).ToString(Globalization.CultureInfo.InvariantCulture) & _
                                  ";color:#" & (clr.ToArgb() And &HFFFFFF).ToString("X6") & ";" & _
                                  IIf(fnt.Bold, "font-weight:bold;", "") & IIf(fnt.Italic, "font-style:italic;", "") & _
                                  IIf(fnt.Underline, "text-decoration:underline;", "") & """>" & _
                                  System.Security.SecurityElement.Escape(strLine.Substring(i, j - i)) & "</SPAN>")
                        i = j
                    End While
                    sb.Append("</DIV>")
                    ' The +1 skips the LF that Split removed, keeping nStart in step with the
                    ' control's text.
                    nStart += strLine.Length + 1
                Next
            End Using
            Return sb.ToString()
        End Function
    End Class
End Namespace
