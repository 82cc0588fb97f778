Imports System.IO
Imports System.Xml
Imports LorveVel
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

<Collection("Designer")>
Public Class ExportTests
    ''' <summary>
    ''' Resolved once per class from the shared Work directory; CreateDirectory returns the existing
    ''' folder too, so repeated runs reuse it and every test below writes its outputs here.
    ''' </summary>
    Private Shared ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Work, "Export")).FullName

    ' A two-page form with a field of every type, a required rule, a datapath and a picture,
    ' placed through the view's own add methods with their dialogs skipped.
    Private Shared Function BuildForm(ByVal mf As MainForm) As FormView
        ' The handler is set up before the New menu click that opens the properties dialog, so the
        ' dialog is filled in and confirmed as soon as it appears, and the form is named "Export",
        ' as the MFT root NAME check expects.
        OnDialog(Of MFFormProp)(Sub(dlg)
                                    dlg.TBName.Text = "Export"
                                    dlg.TBDescription.Text = "Export test"
                                    dlg.BtnOK.PerformClick()
                                End Sub)
        ClickMenu(mf, "File", "New")
        Dim fv As FormView = ActiveView(mf)
        ' Template "10X" is what later shows up as MAXLENGTH="10" on the LastName input in the
        ' HTML export test.
        Dim ctg As New MFCTextGroup With {.Name = "LastName", .Caption = "Last name", .Template = "10X", .SizeX = 400, .SizeY = 400, .Inset = 20}
        fv.AddCTextGroup(1000, 1000, ctg, True)
        Dim cbg As New MFCheckboxGroup With {.Name = "Sex", .Caption = "Sex", .Mutex = True, .SizeX = 300, .SizeY = 300, .Inset = 20}
        For Each v As String In {"M", "F"}
            ' Each checkbox's Value becomes an option of the Sex field: the PDF test expects /Opt
            ' M,F and the HTML test a radio input with VALUE "F".
            cbg.Checkboxes.Add(New MFCheckbox With {.Name = "Sex_" & v, .Caption = v, .Value = v, .ShowCaption = True})
        Next
        fv.AddCheckboxGroup(1000, 2500, cbg, True, 2)
        ' The picklist gets a caption but no name; its two value tuples of one item each become
        ' Red and Blue options in the PDF and HTML exports.
        Dim pl As New MFPicklist With {.Caption = "Colour"}
        For Each v As String In {"Red", "Blue"}
            Dim t As New MFPicklistValueTuple
            t.Tuples.Add(New MFPicklistValueTupleItem With {.Value = v})
            pl.ValueTuples.Add(t)
        Next
        ' Each shape is 800 twips tall and the next starts 1200 below, so page one's five shapes
        ' run 4000-4800, 5200-6000 and so on down to 8800-9600.
        Dim y As Integer = 4000
        For Each c As MFFormControl In New MFFormControl() {New MFFreeform, pl, New MFInkEdit, New MFStatic, New MFHotspot}
            ' Substring(2) drops the first two characters of the type name, so MFFreeform is named
            ' "Freeform" and MFGPS "GPS"; those names are what the Names checks and the field
            ' report compare.
            fv.AddBasicShape(c, c.GetType().Name.Substring(2), 1000, y, 5000, y + 800, True, True)
            y += 1200
        Next
        ' The second page is appended before the next loop, and the page-two Names check expects
        ' these seven controls on it.
        fv.InsertPage(FormView.PageInsertType.Last)
        y = 1000
        For Each c As MFFormControl In New MFFormControl() {New MFBarcode, New MFImageAnnotation, New MFAudioAnnotation, New MFGrid, New MFRegion, New MFHidden, New MFGPS}
            fv.AddBasicShape(c, c.GetType().Name.Substring(2), 1000, y, 5000, y + 800, True, True)
            y += 1200
        Next
        Dim strPic As String = Path.Combine(Dir, "export.png")
        ' A small solid red PNG is written to disk because AddPicture takes a file path.
        Using bm As New Bitmap(96, 48)
            Using g As Graphics = Graphics.FromImage(bm)
                g.Clear(Color.Red)
            End Using
            bm.Save(strPic, Imaging.ImageFormat.Png)
        End Using
        fv.AddPicture(6000, 1000, strPic)
        ' The required rule on LastName is what puts LastName into the VR element; the datapath
        ' below maps LastName to Surname for the DATAPATH check.
        fv.Form.ValidationRules.Add(MFValidationRule.NewRequiredRule(ctg))
        Dim dp As New MFDatapath With {.Name = "Records", .Type = MFDatapath.DPType.DPStatic}
        dp.Datamaps.Add(New MFDatamap With {.MiField = "LastName", .CustField = "Surname"})
        fv.Form.Datapaths.Add(dp)
        Return fv
    End Function

    ' Runs the action on the next common dialog of type T (Mono shows it in a private form whose
    ' owner field is the dialog), from the dialog's own message loop.
    Private Shared Sub OnCommonDialog(Of T As CommonDialog)(ByVal action As Action(Of T, Form))
        ' A Windows Forms timer ticks on the UI thread, so it keeps firing while the modal dialog
        ' runs its own message loop; polling every 50 ms finds the dialog's host form once it is
        ' open.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     ' Open forms without a non-public owner field, hidden ones,
                                     ' and those whose owner is not a T are skipped; if none ever
                                     ' matches, the timer keeps ticking.
                                     Dim fi As Reflection.FieldInfo = f.GetType().GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                     Dim dlg As T = If(fi Is Nothing OrElse Not f.Visible, Nothing, TryCast(fi.GetValue(f), T))
                                     If dlg Is Nothing Then Continue For
                                     ' The timer is stopped and disposed before the action runs,
                                     ' so the action runs at most once even if it pumps messages
                                     ' itself.
                                     tmr.Stop()
                                     tmr.Dispose()
                                     action(dlg, f)
                                     Return
                                 Next
                             End Sub
        tmr.Start()
    End Sub

    ' Types the file name into the next save dialog and clicks Save.
    Private Shared Sub OnSaveDialog(ByVal strFile As String)
        OnCommonDialog(Of SaveFileDialog)(Sub(dlg, f)
                                               ' FileDialog keeps its file name box in the
                                               ' non-public fileNameComboBox field; setting its
                                               ' text and clicking the host form's accept button
                                               ' saves to strFile.
                                               Dim cb As ComboBox = CType(GetType(FileDialog).GetField("fileNameComboBox", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg), ComboBox)
                                               cb.Text = strFile
                                               CType(f.AcceptButton, Button).PerformClick()
                                           End Sub)
    End Sub

    ' Runs the action with the background resolutions of the Options dialog set to strRes.
    Private Shared Sub WithBackgroundResolutions(ByVal strRes As String, ByVal action As Action)
        ' The previous value is read first so the Finally block can put it back, or delete it if
        ' there was none, leaving the setting as it was for the other tests.
        Dim key As Microsoft.Win32.RegistryKey = RegMgr.OpenOrCreateMFDSubKey("")
        Dim old As Object = key.GetValue("BackgroundResolutions")
        key.SetValue("BackgroundResolutions", strRes)
        Try
            action()
        Finally
            key = RegMgr.OpenOrCreateMFDSubKey("")
            ' DeleteValue with False does not throw when the value is already missing.
            If old Is Nothing Then key.DeleteValue("BackgroundResolutions", False) Else key.SetValue("BackgroundResolutions", old)
        End Try
    End Sub

    ''' <summary>
    ''' Joins element name and NAME attribute of each direct child that has one, in document order,
    ''' e.g. "CTEXT_GROUP:LastName,CHECKBOX_GROUP:Sex"; children without NAME are left out.
    ''' </summary>
    Private Shared Function Names(ByVal page As XmlNode) As String
        Return String.Join(",", page.SelectNodes("*[@NAME]").Cast(Of XmlNode).Select(Function(n) n.Name & ":" & n.Attributes("NAME").Value))
    End Function

    <Fact>
    Public Sub ExportMFTWritesEveryPageControlAndBackground()
        ' Old outputs are deleted first so a stale file from an earlier run cannot satisfy the
        ' checks.
        Dim strFile As String = Path.Combine(Dir, "export.mft")
        File.Delete(strFile)
        Dim strWpf As String = Path.Combine(Dir, "export-wpf.mft")
        File.Delete(strWpf)
        Dim strDe As String = Path.Combine(Dir, "export-de.mft")
        ' Two resolutions here give two BACKGROUND_IMAGE elements per page, checked below.
        WithBackgroundResolutions("72,150", Sub()
                                                Using mf As MainForm = StartDesigner()
                                                    Dim fv As FormView = BuildForm(mf)
                                                    ' One save-dialog handler is queued before each
                                                    ' export menu click, because each click opens its
                                                    ' own dialog.
                                                    OnSaveDialog(strFile)
                                                    ClickMenu(mf, "File", "Export", "MFT Template")
                                                    OnSaveDialog(strWpf)
                                                    ClickMenu(mf, "File", "Export", "WPF MFT Template")
                                                    ' A number field exported where the decimal separator is a comma.
                                                    fv.AddCTextGroup(1000, 9000, New MFCTextGroup With {.Name = "Amount", .Template = "NNN.NN", .TreatAsNumber = True, .SizeX = 400, .SizeY = 400}, True)
                                                    ' The culture is switched only around this export
                                                    ' and restored in Finally, so a comma decimal
                                                    ' separator cannot leak into other tests.
                                                    Dim ci As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
                                                    Globalization.CultureInfo.CurrentCulture = New Globalization.CultureInfo("de-DE")
                                                    Try
                                                        Assert.True(fv.ExportMFForm(strDe, False))
                                                    Finally
                                                        Globalization.CultureInfo.CurrentCulture = ci
                                                    End Try
                                                End Using
                                            End Sub)
        Assert.Equal(AscW("<"c), CInt(File.ReadAllBytes(strFile)(0))) ' UTF-8 with no BOM
        Dim doc As New XmlDocument()
        doc.Load(strFile)
        Dim root As XmlElement = doc.DocumentElement
        Assert.Equal("MI-FORM", root.Name)
        Assert.Equal("Export", root.GetAttribute("NAME"))
        Assert.Contains("LastName", root.SelectSingleNode("VR").InnerText)
        Assert.Equal("Surname", root.SelectSingleNode("DATAPATH[@NAME='Records']/DATAMAP[@MI_FIELD='LastName']/@CUST_FIELD").Value)
        Dim script As XmlNode = root.SelectSingleNode("SCRIPT[@COMPILED='YES']")
        ' The compiled script is base64; its first two decoded bytes must be "MZ", the executable
        ' header.
        Assert.Equal("MZ", Text.Encoding.ASCII.GetString(Convert.FromBase64String(script.LastChild.Value), 0, 2))
        Dim pages As XmlNodeList = root.SelectNodes("PAGE")
        Assert.Equal(2, pages.Count)
        ' The expected order is the order the controls were added in BuildForm, with the picklist
        ' named "Picklist" from its type.
        Assert.Equal("CTEXT_GROUP:LastName,CHECKBOX_GROUP:Sex,FREEFORM:Freeform,PICKLIST:Picklist,INKEDIT:InkEdit,STATIC:Static,HOTSPOT:Hotspot", Names(pages(0)))
        Assert.Equal("BARCODE:Barcode,IMAGE_ANNOTATION:ImageAnnotation,AUDIO_ANNOTATION:AudioAnnotation,GRID:Grid,REGION:Region,HIDDEN:Hidden,GPS:GPS", Names(pages(1)))
        Assert.Equal(2, pages(0).SelectNodes("CHECKBOX_GROUP/CHECKBOX").Count)
        For Each page As XmlNode In pages
            Dim svg As String = Text.Encoding.UTF8.GetString(Convert.FromBase64String(page.SelectSingleNode("BACKGROUND_VECTOR_IMAGE[@TYPE='SVG']").InnerText))
            Assert.StartsWith("<svg", svg)
            Dim bgs As XmlNodeList = page.SelectNodes("BACKGROUND_IMAGE")
            ' The stored resolutions are per centimetre: 72 / 2.54 = 28.35 and 150 / 2.54 = 59.06.
            Assert.Equal({"28.35", "59.06"}, bgs.Cast(Of XmlNode).Select(Function(n) n.Attributes("RESOLUTION").Value))
            For Each bg As XmlNode In bgs
                Dim png() As Byte = Convert.FromBase64String(bg.InnerText)
                Using bm As New Bitmap(New MemoryStream(png))
                    ' Width in pixels for an 8.5 inch page: 8.5 × 28.35 × 2.54 ≈ 612 at 72 dpi,
                    ' allowing a difference of 1 for rounding.
                    Assert.Equal(CInt(8.5 * CDbl(bg.Attributes("RESOLUTION").Value) * 2.54), bm.Width, 1)
                End Using
                ' The PNG ends with its IEND chunk, with nothing after it.
                Assert.Equal({&HAE, &H42, &H60, &H82}, png.Skip(png.Length - 4).Select(Function(b) CInt(b)))
            Next
        Next
        ' The LastName caption is drawn as SVG text in the page-one vector background.
        Assert.Contains(">Last name</text>", Text.Encoding.UTF8.GetString(Convert.FromBase64String(pages(0).SelectSingleNode("BACKGROUND_VECTOR_IMAGE").InnerText)))
        ' The shapes are in the SVG namespace, as the svg element is.
        Dim svgDoc As New XmlDocument()
        svgDoc.LoadXml(Text.Encoding.UTF8.GetString(Convert.FromBase64String(pages(0).SelectSingleNode("BACKGROUND_VECTOR_IMAGE").InnerText)))
        Dim ns As New XmlNamespaceManager(svgDoc.NameTable)
        ns.AddNamespace("s", "http://www.w3.org/2000/svg")
        Assert.NotEqual(0, svgDoc.SelectNodes("//s:text", ns).Count)
        ' The WPF variant writes the same pages and fields.
        Dim wpf As New XmlDocument()
        wpf.Load(strWpf)
        ' Each page of the WPF export must list the same names in the same order as the plain
        ' export.
        Assert.Equal(pages.Cast(Of XmlNode).Select(AddressOf Names), wpf.DocumentElement.SelectNodes("PAGE").Cast(Of XmlNode).Select(AddressOf Names))
        Dim de As New XmlDocument()
        de.Load(strDe)
        Dim amount As XmlElement = de.SelectSingleNode("//CTEXT_GROUP[@NAME='Amount']")
        ' Both attributes are joined into one string so one assertion checks the format type and
        ' the two decimal places of "NNN.NN".
        Assert.Equal("NUMERIC 2", amount.GetAttribute("FORMATTYPE") & " " & amount.GetAttribute("DECPLACES"))
    End Sub

    ' An Anoto range without pad data writes its pattern maps but no pad file.
    <Fact>
    Public Sub ExportMFTWritesNoPadFileForARangeWithoutPadData()
        Dim strFile As String = Path.Combine(Dir, "anoto.mft")
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = BuildForm(mf)
            ' An Anoto range is added with no pad data, so the export is expected to write two
            ' pattern maps and no ANOTO_PAD_FILE.
            fv.Form.AnotoInfo.Add(New MFAnotoInfo With {.BeginOct1 = 1, .BeginOct2 = 2, .BeginOct3 = 3, .BeginOct4 = 4, .EndOct4 = 5})
            Assert.True(fv.ExportMFForm(strFile, False))
        End Using
        Dim doc As New XmlDocument()
        doc.Load(strFile)
        Assert.Equal(2, doc.SelectNodes("/MI-FORM/ANOTO_INFO/ANOTO_PATTERN_MAP").Count)
        Assert.Empty(doc.SelectNodes("/MI-FORM/ANOTO_INFO/ANOTO_PAD_FILE"))
    End Sub

    ' An empty stored resolution exports at 300 dpi. A target that cannot be opened fails the
    ' export and leaves no palette datapath on the form; so does a bad PDF datapath.
    <Fact>
    Public Sub ExportMFTFailsOnAnUnwritableTargetOrABadPdfDatapath()
        ' An empty stored MFTImageResolution is expected to be replaced by "300" once an export
        ' runs.
        RegMgr.WriteStrValue("MFTImageResolution", "", "")
        Dim texts As New List(Of String)
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            Assert.True(fv.ExportMFForm(Path.Combine(Dir, "resolution.mft"), False))
            Assert.Equal("300", RegMgr.ReadStrValue("MFTImageResolution", ""))
            ' An auto-exported data palette; after the export into a directory that does not exist
            ' fails, the form must still have no datapaths.
            fv.Form.DataPalettes.Add(New XSDDataPalette With {.Name = "Order", .AutoExport = True})
            ' One message box handler is queued before each failing export; texts collects their
            ' texts, three in all by the end.
            OnMessageBox(DialogResult.OK, texts)
            Assert.False(fv.ExportMFForm(Path.Combine(Dir, "missing", "export.mft"), False))
            Assert.Empty(fv.Form.Datapaths)
            fv.Form.Datapaths.Add(New MFDatapath With {.Name = "Scan", .Type = MFDatapath.DPType.PDF, .PDFType = MFDatapath.PDFTypeEnum.Vector, .PDFPageRange = "5"})
            OnMessageBox(DialogResult.OK, texts)
            Assert.False(fv.ExportMFForm(Path.Combine(Dir, "pdfpath.mft"), False))
            ' The count stays at 1, the PDF datapath just added, so the failed export added no
            ' palette datapath.
            Assert.Equal(1, fv.Form.Datapaths.Count)

            ' A print-on-demand form whose EPS printer fails; a later print goes to the printer again.
            fv.Form.POD = True
            ' A printer name that does not exist makes the print-on-demand export fail; the
            ' Finally block clears the setting again.
            RegMgr.WriteStrValue("EPSPrinter", "NoSuchEPSPrinter", "")
            Try
                OnMessageBox(DialogResult.OK, texts)
                Assert.False(fv.ExportMFForm(Path.Combine(Dir, "pod.mft"), False))
            Finally
                RegMgr.WriteStrValue("EPSPrinter", "", "")
            End Try
            Dim printer As String = Nothing
            ' The print dialog is only inspected and closed, not accepted, so nothing is printed;
            ' the check expects the default printer and PrintToFile False.
            OnCommonDialog(Of PrintDialog)(Sub(dlg, f)
                                                printer = dlg.PrinterSettings.PrinterName & ":" & dlg.PrinterSettings.PrintToFile
                                                f.Close()
                                            End Sub)
            ClickMenu(mf, "File", "Print")
            Assert.Equal(New Drawing.Printing.PrinterSettings().PrinterName & ":False", printer)
        End Using
        Assert.Equal(3, texts.Count)
    End Sub

    <Fact>
    Public Sub ExportPDFFormPrintsThePagesAndHandsTheFieldsToAcrobat()
        Dim strFile As String = Path.Combine(Dir, "export.pdf")
        File.Delete(strFile)
        Using mf As MainForm = StartDesigner()
            BuildForm(mf)
            OnSaveDialog(strFile)
            ClickMenu(mf, "File", "Export", "PDF Form")
        End Using
        ' The pages as printed to the stand-in PDF printer and distilled, with one form field per
        ' field of the form, its widgets on the first page.
        Using doc As PdfDocument = PdfReader.Open(strFile, PdfDocumentOpenMode.ReadOnly)
            Assert.Equal(2, doc.PageCount)
            ' The AcroForm field list is keyed by each field's /T name; ToDictionary would throw
            ' on two fields with the same name.
            Dim list As PdfArray = doc.Internals.Catalog.Elements.GetDictionary("/AcroForm").Elements.GetArray("/Fields")
            Dim fields = Enumerable.Range(0, list.Elements.Count).Select(Function(i) list.Elements.GetDictionary(i)).ToDictionary(Function(f) f.Elements.GetString("/T"))
            ' GetName returns the type with its slash, so "LastName" & "/Tx" gives "LastName/Tx";
            ' controls without a field in this list are not exported as form fields.
            Assert.Equal("LastName/Tx,Sex/Btn,Freeform/Tx,Picklist/Ch,InkEdit/Tx,Static/Tx", String.Join(",", fields.Select(Function(f) f.Key & f.Value.Elements.GetName("/FT"))))
            Assert.Equal(7, doc.Pages(0).Annotations.Count)
            ' The text boxes start 1000 twips from the left and below 1000 twips from the top of an
            ' 11 inch page, in points from the bottom left.
            Dim r As PdfRectangle = doc.Pages(0).Annotations(0).Rectangle
            ' 1000 twips / 20 = 50 points from the left edge.
            Assert.Equal(50.0, r.X1)
            ' The top edge is at most 792 − 50 = 742 points, 11 inches less 1000 twips measured
            ' from the bottom.
            Assert.InRange(r.Y2, 700.0, 742.0)
            Assert.Equal({"M", "F"}, fields("Sex").Elements.GetArray("/Opt").Elements.Select(Function(v) CType(v, PdfString).Value))
            ' Each picklist option is an array, and element 1 holds the shown value.
            Assert.Equal({"Red", "Blue"}, fields("Picklist").Elements.GetArray("/Opt").Elements.Select(Function(v) CType(v, PdfArray).Elements.GetString(1)))
        End Using
        Assert.True(Acrobat.AcroApp.Visible)
    End Sub

    ' Err_FileToPDFFailed_IO has three places, and the copy to the chosen file filled only one.
    ' A FAS PDF with no blank DLD file for its page count is not written either.
    <Fact>
    Public Sub ExportPDFReportsAFileItCannotWrite()
        ' The target directory does not exist, so ExportPDF returns "" and reports the quoted path
        ' in a message box.
        Dim strFile As String = Path.Combine(Dir, "missing", "export.pdf")
        Dim texts As New List(Of String)
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = BuildForm(mf)
            OnMessageBox(DialogResult.OK, texts)
            Assert.Equal("", fv.ExportPDF(False, False, False, strFile))
            ' Pages are added until there are eleven; the FAS export then names the blank file for
            ' that count, fdk_blank11.pdf.
            While fv.Form.PageCount < 11
                fv.InsertPage(FormView.PageInsertType.Last)
            End While
            OnMessageBox(DialogResult.OK, texts)
            Assert.Equal("", fv.ExportPDF(True, True, False, Path.Combine(Dir, "fas.pdf")))
        End Using
        ' The first message is from the unwritable path, the second from the FAS export.
        Assert.Contains("'" & strFile & "'", texts(0))
        Assert.Contains("fdk_blank11.pdf", texts(1))
    End Sub
    <Fact>
    Public Sub ExportHTMLFormAndFieldReportWriteTheFields()
        Dim strHtml As String = Path.Combine(Dir, "export.html"), strReport As String = Path.Combine(Dir, "export.txt")
        File.Delete(strHtml)
        File.Delete(strReport)
        Using mf As MainForm = StartDesigner()
            BuildForm(mf)
            OnSaveDialog(strHtml)
            ClickMenu(mf, "File", "Export", "HTML Form")
            OnSaveDialog(strReport)
            ClickMenu(mf, "File", "Export", "Field Report")
        End Using
        Dim html As String = File.ReadAllText(strHtml)
        Assert.StartsWith("<FORM METHOD=""POST""", html)
        ' Each expected fragment covers one control kind: text input with length, radio option,
        ' freeform textarea, picklist option and hidden field.
        For Each strField As String In {"<INPUT NAME=""LastName"" MAXLENGTH=""10"" VALUE="""">",
                                        "<INPUT TYPE=""radio"" NAME=""Sex"" VALUE=""F""> F",
                                        "<TEXTAREA NAME=""Freeform"" WRAP=""virtual""",
                                        "<OPTION VALUE=""Blue""> Blue",
                                        "<INPUT TYPE=""hidden"" NAME=""Hidden"" VALUE="""">"}
            Assert.Contains(strField, html)
        Next
        Dim lines() As String = File.ReadAllLines(strReport)
        Assert.Equal(15, lines.Length)
        Assert.Equal("1" & vbTab & "Picklist" & vbTab & "Picklist" & vbTab & "Colour" & vbTab & "Picklist Source", lines(4))
        Assert.Equal("2" & vbTab & "GPS" & vbTab & "GPS" & vbTab & vbTab, lines(14))
    End Sub
    ' Print goes to the default printer, the stand-in PDF printer that writes each job into ~/PDF.
    <Fact>
    Public Sub PrintPreviewPageSetupAndPrintRunOnThePrinter()
        ' The job PDF is looked for in the PDF folder under HOME; the start time is one second
        ' early so a file written in the same second still counts.
        Dim strOut As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Dim dtStart As Date = Date.Now.AddSeconds(-1)
        Dim nPreviewPages As Integer = -1
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = BuildForm(mf)
            OnDialog(Of PrintPreviewDialog)(Sub(dlg)
                                                ' DoEvents lets the preview lay out its pages before
                                                ' the non-public page_infos array is read; a null
                                                ' array counts as zero pages.
                                                Application.DoEvents()
                                                Dim infos As Array = CType(GetType(PrintPreviewControl).GetField("page_infos", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg.PrintPreviewControl), Array)
                                                nPreviewPages = If(infos Is Nothing, 0, infos.Length)
                                                dlg.Close()
                                            End Sub)
            ClickMenu(mf, "File", "Print Preview")
            Assert.Equal(2, nPreviewPages)

            OnCommonDialog(Of PageSetupDialog)(Sub(dlg, f)
                                                    ' The landscape radio button of the page setup
                                                    ' dialog is reached through its non-public field and
                                                    ' checked before accepting.
                                                    CType(GetType(PageSetupDialog).GetField("radio_landscape", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(dlg), RadioButton).Checked = True
                                                    CType(f.AcceptButton, Button).PerformClick()
                                                End Sub)
            ClickMenu(mf, "File", "Page Setup")
            Assert.True(fv.PDCtl.ActivePage.Landscape)
            Assert.NotEqual("", CType(fv.Form.Pages(fv.Form.PageNum), MFFormPage).PaperSizeName)

            OnCommonDialog(Of PrintDialog)(Sub(dlg, f) CType(f.AcceptButton, Button).PerformClick())
            ClickMenu(mf, "File", "Print")
        End Using
        ' The job's PDF, once cups-pdf has finished writing it.
        Dim nPages As Integer = 0
        Dim pdf As FileInfo = Nothing
        ' Up to 200 tries at 100 ms, about 20 seconds; while no file exists (pdf is Nothing) or it
        ' is still being written, opening throws and the loop waits and retries.
        For i As Integer = 1 To 200
            pdf = New DirectoryInfo(strOut).GetFiles("*.pdf").Where(Function(x) x.LastWriteTime >= dtStart).FirstOrDefault()
            Try
                Using doc As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(pdf.FullName, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                    nPages = doc.PageCount
                End Using
                Exit For
            Catch ex As Exception
                Threading.Thread.Sleep(100)
            End Try
        Next
        ' If no readable PDF appeared in time, nPages is still 0 and this check fails.
        Assert.Equal(2, nPages)
        pdf.Delete()
    End Sub
End Class
