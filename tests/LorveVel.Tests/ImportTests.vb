Imports System.IO
Imports LorveVel

''' <summary>
''' Both test classes sit in the "Designer" xUnit collection, so their tests run one after another
''' and never in parallel. Each test starts its own designer window.
''' </summary>
<Collection("Designer")>
Public Class ImportTests
    ''' <summary>
    ''' The TELEform form has id 42 and two pages. Its coordinates scale onto the designer page by
    ''' 1440/25400, so 25400 becomes 1440 and 254000 becomes 14400. The expected shape positions and
    ''' sizes further down follow from that ratio. One rectangle lies exactly on the LastName entry,
    ''' at 25400, 50800.
    ''' </summary>
    Private Const TF As String = "<?xml version=""1.0""?>" &
        "<Form xmlns:tf=""urn:tf"" xmlns:dc=""urn:dc""><tf:formid>42</tf:formid>" &
        "<Meta><dc:Title>Survey</dc:Title><dc:Description>Imported survey</dc:Description><dc:Descriptor>S-1</dc:Descriptor></Meta>" &
        "<Page><Name>Front</Name>" &
        "<Entity type=""Line""><tf:object type=""Horizontal/Vertical Line""/><Pos x=""25400"" y=""12700"" width=""101600"" height=""0""/><PenStyle color=""#FF0000"" width=""254"">solid</PenStyle></Entity>" &
        "<Entity type=""Rectangle""><Pos x=""25400"" y=""254000"" width=""50800"" height=""25400""/><PenStyle color=""#000000"" width=""254"">solid</PenStyle><FillStyle fillcolor=""#FFFFFF"">solid</FillStyle></Entity>" &
        "<Entity type=""Ellipse""><Pos x=""127000"" y=""254000"" width=""25400"" height=""25400""/><PenStyle color=""#0000FF"" width=""254"">solid</PenStyle><FillStyle fillcolor=""#00FF00"">solid</FillStyle></Entity>" &
        "<Entity type=""Text""><Pos x=""25400"" y=""25400"" width=""127000"" height=""12700""/><CSRichText font-family=""Arial"" font-size=""4233""><Paragraph text-align=""left""><Span>Patient survey</Span></Paragraph></CSRichText></Entity>" &
        "<Entity type=""Picture""><Pos x=""152400"" y=""25400"" width=""25400"" height=""25400""/><Image>logo.png</Image></Entity>" &
        "<Entity type=""Entry"" name=""LastName""><Pos x=""25400"" y=""50800"" width=""101600"" height=""12700""/><tf:object type=""Print Field"" id=""""/>" &
        "<TextFormat><FieldLen>8</FieldLen><AllowedChars>alphanum</AllowedChars></TextFormat><Label enabled=""true""/>" &
        "<Entity type=""Text""><Pos x=""25400"" y=""44450"" width=""50800"" height=""6350""/><CSRichText><Paragraph text-align=""left""><Span>Last name</Span></Paragraph></CSRichText></Entity></Entity>" &
        "<Entity type=""Rectangle""><Pos x=""25400"" y=""50800"" width=""12700"" height=""12700""/><PenStyle color=""#000000"" width=""254"">solid</PenStyle></Entity>" &
        "<Entity type=""Entry"" name=""visit_dateOfBirth""><Pos x=""25400"" y=""76200"" width=""101600"" height=""12700""/><tf:object type=""Print Field"" id=""""/>" &
        "<Format>DateFormat</Format><DateFormat><Template>MM/DD/YYYY</Template></DateFormat></Entity>" &
        "<Entity type=""Entry"" name=""MFIE_Notes""><Pos x=""25400"" y=""101600"" width=""101600"" height=""25400""/><tf:object type=""Image Zone"" id=""MFIE_Notes""/><Description>Notes</Description></Entity>" &
        "<Entity type=""Entry"" name=""MFPL_Color""><Pos x=""25400"" y=""139700"" width=""50800"" height=""12700""/><tf:object type=""Image Zone"" id=""MFPL_Color""/>" &
        "<Values><Items><Item>Red</Item></Items><Items><Item>Blue</Item></Items></Values></Entity>" &
        "<Entity type=""Entry"" name=""MFBC_Code""><Pos x=""25400"" y=""165100"" width=""50800"" height=""12700""/><tf:object type=""Image Zone"" id=""MFBC_Code""/></Entity>" &
        "<Entity type=""Entry"" name=""MFHD_Secret""><Pos x=""25400"" y=""190500"" width=""12700"" height=""12700""/><tf:object type=""Image Zone"" id=""MFHD_Secret""/><Prefill>x1</Prefill></Entity>" &
        "<Entity type=""Radio"" name=""Smoker""><Shape>circle</Shape><Multiselect>false</Multiselect><Description>Do you smoke</Description>" &
        "<Entity type=""Check""><Pos x=""25400"" y=""215900"" width=""6350"" height=""6350""/><Value>Y</Value><Display>Yes</Display></Entity>" &
        "<Entity type=""Check""><Pos x=""50800"" y=""215900"" width=""6350"" height=""6350""/><Value>N</Value><Display>No</Display></Entity></Entity>" &
        "<Entity type=""Group""><Entity type=""Text""><Pos x=""25400"" y=""228600"" width=""127000"" height=""12700""/><CSRichText font-family=""Arial"" font-size=""4233"">" &
        "<Paragraph text-align=""left""><Span>Thank </Span><Span font-weight=""bold"">you</Span></Paragraph></CSRichText></Entity></Entity>" &
        "</Page><Page><Name>Back</Name><Width>215900</Width><Height>279400</Height>" &
        "<Entity type=""Entry"" name=""MFDL_Total""><Pos x=""25400"" y=""25400"" width=""50800"" height=""12700""/><tf:object type=""Image Zone"" id=""MFDL_Total""/></Entity>" &
        "<Entity type=""Entry"" name=""Remark""><Pos x=""25400"" y=""76200"" width=""50800"" height=""12700""/><tf:object type=""Print Field"" id=""""/></Entity>" &
        "<Entity type=""Text""><Pos x=""25400"" y=""50800"" width=""127000"" height=""12700""/><CSRichText font-family=""Arial"" font-size=""4233"">" &
        "<Paragraph text-align=""left""><Span font-weight=""normal"" font-style=""normal"">Plain </Span><Span font-weight=""normal"" font-style=""normal"">text</Span></Paragraph></CSRichText></Entity>" &
        "</Page></Form>"

    <Fact>
    Public Sub ImportsTELEformXmlAsNewForm()
        ' The folder name 00042_files holds the form id 42 padded to five digits. It is created
        ' beside survey.xml so the Picture entity's logo.png can be found there.
        Dim strDir As String = Path.Combine(Work, "teleform")
        Directory.CreateDirectory(Path.Combine(strDir, "00042_files"))
        Dim strFile As String = Path.Combine(strDir, "survey.xml")
        File.WriteAllText(strFile, TF)
        ' The bitmap is 96 by 48, twice as wide as high, so its drawn size below shows whether the
        ' picture keeps its aspect ratio.
        Using bm As New Bitmap(96, 48)
            bm.Save(Path.Combine(strDir, "00042_files", "logo.png"), Imaging.ImageFormat.Png)
        End Using
        Using mf As MainForm = StartDesigner()
            OnFileDialog(strFile)
            ' The handler is queued ahead of the menu click that opens the import dialog. It ticks
            ' the option to delete boxes drawn inside fields, then starts the import.
            OnDialog(Of TELEformImportFrm)(Sub(dlg)
                                               dlg.CBDeleteBoxes.Checked = True
                                               dlg.BtnImport.PerformClick()
                                           End Sub)
            ClickMenu(mf, "File", "Import", "TELEform XML")
            Dim fv As FormView = ActiveView(mf)
            Assert.Equal("Survey", fv.Form.Name)
            Assert.Equal("Imported survey", fv.Form.Description)
            Assert.Equal("S-1", fv.Form.Descriptor)
            ' Page names come from each Page's Name element, in file order.
            Assert.Equal({"Front", "Back"}, fv.Form.Pages.Cast(Of MFFormPage)().Select(Function(p) p.Name))
            ' The progress dialog shown during the import must be gone once the menu click
            ' returns.
            Assert.Empty(Application.OpenForms.OfType(Of GenericProgressDlg)())

            ' Names lose their MFxx_ prefix; captions come from a label, a description or the name.
            Dim ctls As List(Of MFFormControl) = CType(fv.Form.Pages(0), MFFormPage).ControlList.Cast(Of MFFormControl)().ToList()
            ' Only the entries and the radio group become controls; rectangles, pictures and
            ' groups don't. MFIE_Notes loses its prefix and takes Notes from its Description.
            ' MFPL_Color has no label or description, so its caption is its stripped name.
            ' visit_dateOfBirth keeps its name, and its caption splits at the underscore and
            ' before each capital.
            Assert.Equal({"LastName:Last name", "visit_dateOfBirth:visit date Of Birth", "Notes:Notes", "Color:Color", "Code:Code", "Secret:Secret", "Smoker:Do you smoke"},
                         ctls.Select(Function(c) c.Name & ":" & c.Caption))
            ' Print Field entries become text groups. The Image Zone entries map by their prefix:
            ' MFIE_ to MFInkEdit, MFPL_ to MFPicklist, MFBC_ to MFBarcode and MFHD_ to MFHidden.
            ' The Radio becomes a checkbox group.
            Assert.Equal({GetType(MFCTextGroup), GetType(MFCTextGroup), GetType(MFInkEdit), GetType(MFPicklist), GetType(MFBarcode), GetType(MFHidden), GetType(MFCheckboxGroup)},
                         ctls.Select(Function(c) c.GetType()))
            ' FieldLen 8 with alphanum characters gives eight X cells.
            Assert.Equal("XXXXXXXX", CType(ctls(0), MFCTextGroup).Template)
            ' The file's template MM/DD/YYYY becomes a .NET date pattern, with day and year in
            ' lower case.
            Assert.Equal("MM/dd/yyyy", CType(ctls(1), MFCTextGroup).DateFormat)
            ' There is one value tuple per Items element: Red and Blue.
            Assert.Equal(2, CType(ctls(3), MFPicklist).ValueTuples.Count)
            ' The Prefill text x1 carries over to the hidden field.
            Assert.Equal("x1", ctls(5).PrefillClean)
            Dim cbg As MFCheckboxGroup = ctls(6)
            ' Multiselect false makes the group mutually exclusive.
            Assert.True(cbg.Mutex)
            ' Checkbox values keep the order of the Check entities in the file.
            Assert.Equal({"Y", "N"}, cbg.Checkboxes.Cast(Of MFCheckbox)().Select(Function(c) c.Value))
            ' On the Back page the MFDL_ entry becomes a static control.
            Assert.IsType(Of MFStatic)(CType(fv.Form.Pages(1), MFFormPage).ControlList(0))
            ' The field list has one node per page, with seven children for Front and two for
            ' Back.
            Assert.Equal({7, 2}, fv.FieldList.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Nodes.Count))
            ' An entry field with no format has no template: one cell as wide as the field.
            Assert.False(Single.IsInfinity(CType(CType(fv.Form.Pages(1), MFFormPage).ControlList(1), MFCTextGroup).SizeX))

            ' Both checkboxes stand where the file puts them; the box drawn inside the text field
            ' is gone, the one outside stays; the picture comes from 00042_files.
            fv.GotoPage(0, False)
            ' Shapes is indexed from 1, hence the range from 1 to Count.
            Dim shapes = Enumerable.Range(1, fv.PDCtl.ActivePage.Shapes.Count).Select(Function(i) fv.PDCtl.ActivePage.Shapes.Item(i)).ToList()
            ' box lists the size of every shape whose top-left corner is exactly at (l, t). An
            ' empty list means no shape there; two entries would mean a duplicate.
            Dim box = Function(l As Integer, t As Integer) shapes.Where(Function(sh) sh.Left = l AndAlso sh.Top = t).Select(Function(sh) sh.Width & "x" & sh.Height).ToList()
            ' The group spans from the first check's left edge at 25400 to the second's right edge
            ' at 57150. That is 31750 wide, which scales to 1800, and 6350 high, which scales to
            ' 360. The top, 215900, scales to 12240.
            Assert.Equal({"1800x360"}, box(1440, 12240))
            ' Only the LastName field's own shape, 101600 by 12700 scaled to 5760x720, stands
            ' here. The 720x720 rectangle drawn on the same spot was deleted because CBDeleteBoxes
            ' was ticked.
            Assert.Equal({"5760x720"}, box(1440, 2880))
            ' The rectangle at 254000 lies outside every field and stays. Its 50800 by 25400
            ' scales to 2880x1440.
            Assert.Equal({"2880x1440"}, box(1440, 14400))
            ' The picture's frame is 25400 square, 1440 after scaling, yet it is drawn 1440x720,
            ' the 2:1 ratio of the 96 by 48 bitmap.
            Assert.Equal({"1440x720"}, box(8640, 1440))

            ' Spans marked normal are neither bold nor italic.
            fv.GotoPage(1, False)
            ' The last shape on the Back page is expected to be the Text entity, which is the last
            ' entity in that page's markup.
            Dim rtf As String = fv.PDCtl.ActivePage.Shapes.Item(fv.PDCtl.ActivePage.Shapes.Count).Text.RTFText
            Assert.Contains("Plain text", rtf)
            ' The pattern finds an RTF \b or \i control word followed by neither a letter nor 0.
            ' The look-aheads let \b0 and \i0, which switch a style off, and longer words such as
            ' \box pass.
            Assert.DoesNotMatch("\\[bi](?![a-z])(?!0)", rtf)
        End Using
    End Sub

    ''' <summary>
    ''' The display layout's first page is 61200 by 79200, and coordinates divide by 5 on import, so
    ''' 7200 becomes 1440. Zip, Name, Agree and Sex carry tab numbers 1 to 4, while Color and Send
    ''' have none. Name and Agree are marked required, and Name names lblName as its label.
    ''' </summary>
    Private Const FDX As String = "<?xml version=""1.0""?><form>" &
        "<formdefaults><fillfont font=""Arial"" size=""10""/><textfont font=""Arial"" size=""10""/><fieldbackcolor>255,255,220</fieldbackcolor><linewidth>24</linewidth></formdefaults>" &
        "<entrydevice>pen</entrydevice><formlayouts>" &
        "<formlayout layouttype=""display""><pages>" &
        "<page number=""1"" name=""One"" wd=""61200"" ht=""79200""><layout>" &
        "<line x1=""7200"" y1=""7200"" x2=""50400"" y2=""7200""><linecolor>0,0,255</linecolor><linestyle>dash</linestyle></line>" &
        "<rect xs=""7200"" ys=""72000"" wd=""14400"" ht=""3600""><backcolor>none</backcolor></rect>" &
        "<ellipse xs=""36000"" ys=""72000"" wd=""3600"" ht=""3600""><backcolor>255,0,0</backcolor></ellipse>" &
        "<text name=""lblName"" xs=""7200"" ys=""10800"" wd=""14400"" ht=""1800""><seg>Your name</seg></text>" &
        "<text name=""lblTitle"" xs=""7200"" ys=""1800"" wd=""14400"" ht=""1800""><segs><seg bold=""1"">Big</seg><seg>Title</seg></segs></text>" &
        "<field name=""Name"" xs=""7200"" ys=""14400"" wd=""28800"" ht=""2160"" tab=""2""><entrytype>inktext</entrytype><required>1</required><labelobject>lblName</labelobject></field>" &
        "<field name=""Zip"" xs=""7200"" ys=""18000"" wd=""14400"" ht=""2160"" tab=""1"" type=""numeric""><combs>5</combs></field>" &
        "<checkbox name=""Agree"" xs=""7200"" ys=""21600"" wd=""1440"" ht=""1440"" tab=""3""><required>1</required></checkbox>" &
        "<radiogroup name=""Sex"" tab=""4""><radiobuttons><radiobutton xs=""7200"" ys=""25200"" wd=""1440"" ht=""1440""><value>M</value></radiobutton>" &
        "<radiobutton xs=""14400"" ys=""25200"" wd=""1440"" ht=""1440""><value>F</value></radiobutton></radiobuttons></radiogroup>" &
        "<combobox name=""Color"" xs=""7200"" ys=""28800"" wd=""14400"" ht=""2160""><choiceitems><choiceitem><display>Red</display></choiceitem><choiceitem><display>Blue</display></choiceitem></choiceitems></combobox>" &
        "<button name=""Send"" xs=""36000"" ys=""36000"" wd=""7200"" ht=""2160""><label>Send</label></button>" &
        "<image xs=""36000"" ys=""7200"" wd=""7200"" ht=""3600""><source>logo.png</source></image>" &
        "</layout></page>" &
        "<page number=""2"" name=""Two""><layout><field name=""Total"" xs=""7200"" ys=""7200"" wd=""14400"" ht=""2160""><entrytype>outputlabel</entrytype></field></layout></page>" &
        "</pages></formlayout></formlayouts></form>"

    <Fact>
    Public Sub ImportsFormBridgeXtfAsNewForm()
        ' The definition is packed into the container format by WriteXtf. Its source folder also
        ' holds the logo.png that the image element names.
        Dim strFile As String = Path.Combine(Work, "bridge.xtf")
        WriteXtf(strFile, FDX)
        Using mf As MainForm = StartDesigner()
            ' This array is filled when the importer window closes and holds the progress bar's
            ' final value and its maximum.
            Dim progress() As Integer = Nothing
            OnFileDialog(strFile)
            OnDialog(Of XTFImporterFrm)(Sub(dlg) AddHandler dlg.FormClosed, Sub() progress = {dlg.ProgressBar1.Value, dlg.ProgressBar1.Maximum})
            ClickMenu(mf, "File", "Import", "FormBridge XTF")
            Dim fv As FormView = ActiveView(mf)
            ' The bar ends full, at 4 of 4.
            Assert.Equal({4, 4}, progress)
            Assert.Equal({"One", "Two"}, fv.Form.Pages.Cast(Of MFFormPage)().Select(Function(p) p.Name))
            Dim pg As MFFormPage = fv.Form.Pages(0)
            ' These are 61200 / 5 and 79200 / 5.
            Assert.Equal({12240, 15840}, {CInt(pg.PaperSizeWidth), CInt(pg.PaperSizeHeight)})

            ' Tabbed fields first, in tab order; captions from the named label or the name.
            Dim ctls As List(Of MFFormControl) = pg.ControlList.Cast(Of MFFormControl)().ToList()
            ' Zip has tab 1 and Name tab 2, so Zip comes first even though Name appears first in
            ' the file.
            Assert.Equal({"Zip", "Name", "Agree", "Sex"}, ctls.Take(4).Select(Function(c) c.Name))
            ' The two untabbed controls follow in no asserted order, so their names are sorted
            ' before comparing.
            Assert.Equal({"Color", "Send"}, ctls.Skip(4).Select(Function(c) c.Name).OrderBy(Function(n) n))
            ' A numeric field with five combs gives five N cells.
            Assert.Equal("NNNNN", CType(ctls(0), MFCTextGroup).Template)
            Assert.IsType(Of MFInkEdit)(ctls(1))
            Assert.Equal("Your name", ctls(1).Caption)
            Assert.Equal({"M", "F"}, CType(ctls(3), MFCheckboxGroup).Checkboxes.Cast(Of MFCheckbox)().Select(Function(c) c.Value))
            ' There is one value tuple per choiceitem.
            Assert.Equal(2, ctls.OfType(Of MFPicklist)().Single().ValueTuples.Count)
            ' The Send button becomes the form's only hotspot.
            Assert.Single(ctls.OfType(Of MFHotspot)())
            ' The form gets two validation rules, as many as the elements marked required, Name
            ' and Agree.
            Assert.Equal(2, fv.Form.ValidationRules.Count)
            ' The field with entrytype outputlabel on page Two becomes a static control.
            Assert.IsType(Of MFStatic)(CType(fv.Form.Pages(1), MFFormPage).ControlList(0))

            ' The radio buttons are moved apart to their places; the picture is drawn.
            fv.GotoPage(0, False)
            Dim sex = fv.PDCtl.ActivePage.Shapes.ItemFromID(ctls(3).ShapeID)
            ' The radio buttons sit at 7200 and 14400, each 1440 wide, so together they span 7200
            ' to 15840. Divided by 5, that gives left 1440 and width 1728.
            Assert.Equal({1440, 1728}, {sex.Left, sex.Width})
            ' The image at xs 36000, ys 7200 should land at (7200, 1440).
            Dim pic = Enumerable.Range(1, fv.PDCtl.ActivePage.Shapes.Count).Select(Function(i) fv.PDCtl.ActivePage.Shapes.Item(i)).Where(Function(sh) sh.Left = 7200 AndAlso sh.Top = 1440)
            ' Its 7200 by 3600 frame scales to 1440 by 720. Only the width is checked, and exactly
            ' one shape must stand there.
            Assert.Equal({1440}, pic.Select(Function(sh) sh.Width))
        End Using
    End Sub

    ' A print layout after the display layout: its pages follow on, named with "pl", and take their own
    ' size and tab order; an empty radio group is passed over, as is a text with no seg, while a
    ' lone seg inside segs gives its text and font.
    <Fact>
    Public Sub XtfPrintLayoutPagesFollowTheDisplayLayout()
        Dim strFile As String = Path.Combine(Work, "layouts.xtf")
        ' Fields A and B swap tab numbers between the two layouts, so on the print page B comes
        ' before A.
        WriteXtf(strFile, "<form><formlayouts><formlayout layouttype=""display""><pages><page number=""1"" name=""Screen""><layout>" &
            "<field name=""A"" xs=""7200"" ys=""7200"" wd=""14400"" ht=""2160"" tab=""1""/><field name=""B"" xs=""7200"" ys=""14400"" wd=""14400"" ht=""2160"" tab=""2""/>" &
            "<radiogroup name=""Empty""><radiobuttons/></radiogroup>" &
            "<text xs=""7200"" ys=""21600"" wd=""14400"" ht=""1800""/><text xs=""7200"" ys=""25200"" wd=""14400"" ht=""1800""><segs><seg bold=""1"">Head</seg></segs></text>" &
            "</layout></page></pages></formlayout><formlayout layouttype=""print""><pages><page number=""1"" name=""Paper"" wd=""59529"" ht=""84189""><layout>" &
            "<field name=""A"" xs=""7200"" ys=""7200"" wd=""14400"" ht=""2160"" tab=""2""/><field name=""B"" xs=""7200"" ys=""14400"" wd=""14400"" ht=""2160"" tab=""1""/>" &
            "</layout></page></pages></formlayout></formlayouts></form>")
        Using mf As MainForm = StartDesigner()
            OnFileDialog(strFile)
            ClickMenu(mf, "File", "Import", "FormBridge XTF")
            Dim fv As FormView = ActiveView(mf)
            Assert.Equal({"Screen", "plPaper"}, fv.Form.Pages.Cast(Of MFFormPage)().Select(Function(p) p.Name))
            Dim pg As MFFormPage = fv.Form.Pages(1)
            ' 59529 / 5 and 84189 / 5 are 11905.8 and 16837.8, which CInt rounds to 11906 and
            ' 16838.
            Assert.Equal({11906, 16838}, {CInt(pg.PaperSizeWidth), CInt(pg.PaperSizeHeight)})
            Assert.Equal({"plB", "plA"}, pg.ControlList.Cast(Of MFFormControl)().Select(Function(c) c.Name))
            ' Only A and B are on the Screen page; the empty radio group adds no control.
            Assert.Equal(2, CType(fv.Form.Pages(0), MFFormPage).ControlList.Count)
            fv.GotoPage(0, False)
            ' Shapes whose plain text is empty are dropped, leaving the one made from the lone
            ' seg, bold from its bold attribute.
            Dim texts = Enumerable.Range(1, fv.PDCtl.ActivePage.Shapes.Count).Select(Function(i) fv.PDCtl.ActivePage.Shapes.Item(i).Text).Where(Function(t) t.Plain <> "")
            Assert.Equal({"Head:True"}, texts.Select(Function(t) t.Plain & ":" & t.Font.Bold))
        End Using
    End Sub

    ' Writes a FormBridge container the way XTFFormImporter reads it: the header "container
    ' version,definition version,trailer\", the key's digits (each byte three times the digit's
    ' character code) closed by byte 228, then the zip holding form.fdx, each byte b stored as
    ' 255 - ((b + k) Mod 256) with k counting up from the key's start value.
    Private Shared Sub WriteXtf(ByVal strFile As String, ByVal strFdx As String)
        ' form.fdx and logo.png are staged in a folder named after the target file, then zipped
        ' together.
        Dim strDir As String = strFile & ".src"
        Directory.CreateDirectory(strDir)
        File.WriteAllText(Path.Combine(strDir, "form.fdx"), strFdx)
        Using bm As New Bitmap(96, 48)
            bm.Save(Path.Combine(strDir, "logo.png"), Imaging.ImageFormat.Png)
        End Using
        Dim strZip As String = strFile & ".zip"
        ' With recurse False and an empty filter, FastZip zips the files lying directly in the
        ' folder.
        Call New ICSharpCode.SharpZipLib.Zip.FastZip().CreateZip(strZip, strDir, False, "")
        ' The key 6553800 gives 6553800 / 65538 = 100 and a start value of 100 Mod 8 = 4.
        Dim k As Integer = 4
        ' File.Create overwrites a container left over from an earlier run.
        Using fs As FileStream = File.Create(strFile)
            Dim head() As Byte = Text.Encoding.ASCII.GetBytes("1,3,0\")
            fs.Write(head, 0, head.Length)
            For Each c As Char In "6553800"
                ' Digit characters have codes 48 to 57, so three times a code is 144 to 171 and
                ' fits in a byte.
                fs.WriteByte(CByte(AscW(c) * 3))
            Next
            fs.WriteByte(228)
            For Each b As Byte In File.ReadAllBytes(strZip)
                ' Mod binds tighter than subtraction, so the result is always 0 to 255 however
                ' large k grows. A zip starts with P, code 80; with k = 4 it is written as 255 -
                ' 84 = 171.
                fs.WriteByte(CByte(255 - (b + k) Mod 256))
                k += 1
            Next
        End Using
    End Sub
End Class
