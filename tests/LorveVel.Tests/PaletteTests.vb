Imports System.IO
Imports System.Reflection
Imports LorveVel

''' <summary>
''' The class shares the Designer collection with ImportTests, so the two never run in parallel.
''' </summary>
<Collection("Designer")>
Public Class PaletteTests
    ''' <summary>
    ''' The palettes folder holds the schema, XFD, ODM and odbc.ini files and the saved .mfd forms
    ''' written by these tests.
    ''' </summary>
    Private Shared ReadOnly Dir As String = Path.Combine(Work, "palettes")

    ''' <summary>
    ''' The root visit holds a string name, an integer age limited to 0..120, an enumerated sex, and
    ''' an optional sequence of up to three phones with a pattern. It also holds a choice of email
    ''' or fax, with fax at least two characters long, and a version attribute fixed to 1. note is a
    ''' second global element.
    ''' </summary>
    Private Const Xsd As String = "<xs:schema xmlns:xs=""http://www.w3.org/2001/XMLSchema""><xs:element name=""visit""><xs:complexType><xs:sequence>" &
        "<xs:element name=""name"" type=""xs:string""/>" &
        "<xs:element name=""age""><xs:simpleType><xs:restriction base=""xs:integer""><xs:minInclusive value=""0""/><xs:maxInclusive value=""120""/></xs:restriction></xs:simpleType></xs:element>" &
        "<xs:element name=""sex""><xs:simpleType><xs:restriction base=""xs:string""><xs:enumeration value=""F""/><xs:enumeration value=""M""/></xs:restriction></xs:simpleType></xs:element>" &
        "<xs:sequence minOccurs=""0""><xs:element name=""phone"" maxOccurs=""3""><xs:simpleType><xs:restriction base=""xs:string""><xs:pattern value=""[0-9]{3}-[0-9]{4}""/></xs:restriction></xs:simpleType></xs:element></xs:sequence>" &
        "<xs:choice><xs:element name=""email"" type=""xs:string""/><xs:element name=""fax""><xs:simpleType><xs:restriction base=""xs:string""><xs:minLength value=""2""/></xs:restriction></xs:simpleType></xs:element></xs:choice>" &
        "</xs:sequence><xs:attribute name=""version"" type=""xs:string"" fixed=""1""/></xs:complexType></xs:element>" &
        "<xs:element name=""note"" type=""xs:string""/></xs:schema>"

    ''' <summary>
    ''' One text field with a label and two radios that share the group Agree.
    ''' </summary>
    Private Const Xfd As String = "<?xml version=""1.0""?><XFDL><page sid=""PAGE1""><field sid=""Name""><label>Your name</label><format><datatype>string</datatype></format></field>" &
        "<radio sid=""Yes""><group>Agree</group></radio><radio sid=""No""><group>Agree</group></radio></page></XFDL>"

    ''' <summary>
    ''' The study has two forms, but only Vitals is referenced by the Baseline event. Its item group
    ''' holds an integer item and a date item.
    ''' </summary>
    Private Const Odm As String = "<ODM xmlns=""http://www.cdisc.org/ns/odm/v1.3"" FileOID=""F1"" Description=""Trial""><Study OID=""S_TRIAL""><GlobalVariables><StudyName>Trial</StudyName></GlobalVariables>" &
        "<MetaDataVersion OID=""v1"" Name=""V1""><StudyEventDef OID=""SE_BASE"" Name=""Baseline""><FormRef FormOID=""F_VITALS""/></StudyEventDef>" &
        "<FormDef OID=""F_VITALS"" Name=""Vitals""><ItemGroupRef ItemGroupOID=""IG_BP""/></FormDef><FormDef OID=""F_AE"" Name=""Adverse events""/>" &
        "<ItemGroupDef OID=""IG_BP"" Name=""Blood pressure""><ItemRef ItemOID=""I_SYS""/><ItemRef ItemOID=""I_DATE""/></ItemGroupDef>" &
        "<ItemDef OID=""I_SYS"" Name=""Systolic"" DataType=""integer""/><ItemDef OID=""I_DATE"" Name=""Taken"" DataType=""date""/></MetaDataVersion></Study></ODM>"

#Region "Helpers"
    ' A new form whose drawing preferences name a text and a checkbox geometry (the schema and
    ' ODM palettes refuse to start without them); the geometry files are written if missing.
    Private Shared Function NewForm(mf As MainForm) As FormView
        ' CreateDirectory does nothing when the folder already exists.
        Directory.CreateDirectory(Dir)
        ' The geometry files live in the machine-wide application data folder, under TalroVel and
        ' LorveVel.
        Dim strGeo As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "TalroVel", "LorveVel")
        Directory.CreateDirectory(strGeo)
        ' Each file gets one tab-separated line whose first field is Medium, the name set as
        ' CTGeometry and CBGeometry below. Files that already exist are left untouched.
        If Not File.Exists(Path.Combine(strGeo, "ctexttypes.txt")) Then File.WriteAllText(Path.Combine(strGeo, "ctexttypes.txt"), "Medium" & vbTab & "360" & vbTab & "432" & vbTab & "36" & vbLf)
        If Not File.Exists(Path.Combine(strGeo, "checkboxtypes.txt")) Then File.WriteAllText(Path.Combine(strGeo, "checkboxtypes.txt"), "Medium" & vbTab & "288" & vbTab & "288" & vbTab & "36" & vbLf)
        ' The form properties dialog that File New shows is accepted with its defaults.
        OnDialog(Of MFFormProp)(Sub(dlg) dlg.BtnOK.PerformClick())
        ClickMenu(mf, "File", "New")
        Dim fv As FormView = ActiveView(mf)
        fv.Form.DPrefs.CTGeometry = "Medium"
        fv.Form.DPrefs.CBGeometry = "Medium"
        Return fv
    End Function

    Private Shared Function WriteFile(strName As String, strText As String) As String
        Dim strFile As String = Path.Combine(Dir, strName)
        File.WriteAllText(strFile, strText)
        Return strFile
    End Function

    ''' <summary>
    ''' This runs ten rounds of DoEvents with 10 ms pauses, about 100 ms in all. Queued window
    ''' messages and posted work are handled before the caller checks results.
    ''' </summary>
    Private Shared Sub Pump()
        For i = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>
    ''' Depth-first, pre-order search over the whole tree that returns the first node with exactly
    ''' this text. It returns Nothing when no node matches.
    ''' </summary>
    Private Shared Function Find(nodes As TreeNodeCollection, strText As String) As TreeNode
        For Each n As TreeNode In nodes
            If n.Text = strText Then Return n
            Dim k As TreeNode = Find(n.Nodes, strText)
            If k IsNot Nothing Then Return k
        Next
        Return Nothing
    End Function

    ' Right-clicks a node as the tree sees it: pointer over the node, then button down and up.
    Private Shared Sub RightClick(tv As TreeView, n As TreeNode)
        ' The point is five pixels in from the node's left edge, at its vertical middle, in the
        ' tree's client coordinates.
        Dim pt As New Point(n.Bounds.X + 5, n.Bounds.Y + n.Bounds.Height \ 2)
        Cursor.Position = tv.PointToScreen(pt)
        Dim e As New MouseEventArgs(MouseButtons.Right, 1, pt.X, pt.Y, 0)
        ' OnNodeMouseClick is protected, so it is reached by reflection. It fires NodeMouseClick
        ' for the node before the plain button-down and button-up events.
        GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tv, {New TreeNodeMouseClickEventArgs(n, MouseButtons.Right, 1, pt.X, pt.Y)})
        For Each strName As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tv, {e})
        Next
        Application.DoEvents()
    End Sub

    Private Shared Function Entries(cm As TD.SandBar.ContextMenuBarItem) As String()
        ' Entry texts in menu order. Index 0 holds the node's name and works as the menu's title.
        Return cm.Items.Select(Function(x) x.Text).ToArray()
    End Function

    ' Clicks the context-menu entry whose text starts with strText, and closes the menu.
    Private Shared Sub Choose(cm As TD.SandBar.ContextMenuBarItem, strText As String)
        ' StartsWith lets "Reset" match "Reset to Default". First throws when no entry matches,
        ' which fails the test.
        Dim mbi As TD.SandBar.ToolbarItemBase = cm.Items.First(Function(x) x.Text.StartsWith(strText))
        ' The SandBar entry keeps its ToolStripItem in a non-public field named Item; clicking
        ' that item runs the entry's handler.
        Dim it As ToolStripItem = GetType(TD.SandBar.ToolbarItemBase).GetField("Item", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mbi)
        it.PerformClick()
        ' The menu that owns the entry is hidden, as happens when choosing by hand.
        it.Owner.Hide()
        Application.DoEvents()
    End Sub

    ' Drops a palette node on the page at the given point of the drawing control, as the system
    ' delivers a drag from the palette tree to the view.
    Private Shared Sub DropOnPage(fv As FormView, n As TreeNode, pt As Point)
        ' Drag events carry screen coordinates, so the point inside PDCtl is converted first.
        Dim scr As Point = fv.PDCtl.PointToScreen(pt)
        ' The tree node itself is the payload, with no keys held, Move allowed and the effect left
        ' at None.
        Dim e As New DragEventArgs(New DataObject(n), 0, scr.X, scr.Y, DragDropEffects.Move, DragDropEffects.None)
        For Each strName As String In {"OnDragEnter", "OnDragDrop"}
            ' Both protected handlers are called on the FormView, not on PDCtl, with enter before
            ' drop, in the order a real drag delivers them.
            GetType(Control).GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fv, {e})
        Next
        Pump()
    End Sub

    ''' <summary>
    ''' Pumping first lets a just-opened window be listed. The last entry of DataPaletteWindows is
    ''' taken as the palette's window.
    ''' </summary>
    Private Shared Function Palette(fv As FormView) As DataPaletteDlg
        Pump()
        Return fv.DataPaletteWindows.Last()
    End Function

    ''' <summary>
    ''' Every control on every page, page by page.
    ''' </summary>
    Private Shared Function Fields(fv As FormView) As IEnumerable(Of MFFormControl)
        Return fv.Form.Pages.Cast(Of MFFormPage).SelectMany(Function(p) p.ControlList.Cast(Of MFFormControl))
    End Function

    ''' <summary>
    ''' Every top-level item of every palette page, in page order; sub-items stay nested inside
    ''' their items.
    ''' </summary>
    Private Shared Function Items(dp As DataPalette) As IEnumerable(Of DataPaletteItem)
        Return dp.Pages.SelectMany(Function(p) p.Items)
    End Function
#End Region

    <Fact>
    Public Sub XsdPaletteReviewsTheInstanceTreeBuildsTheFormAndReopensForEditing()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            ' This list collects the global elements the root chooser offers.
            Dim roots As New List(Of String)
            OnFileDialog(WriteFile("visit.xsd", Xsd))
            OnDialog(Of RootElementForm)(Sub(r)
                                             roots.AddRange(r.LBGlobalElements.Items.Cast(Of String)())
                                             r.LBGlobalElements.SelectedItem = "visit"
                                             r.BtnOK.PerformClick()
                                         End Sub)
            ClickMenu(mf, "Data Palettes", "Add Data Palette", "XML Schema (XSD)")
            Pump()
            ' Both global elements are offered, note first, the reverse of their order in the
            ' schema.
            Assert.Equal({"note", "visit"}, roots.ToArray())
            Dim it As FrmInstanceTree = Application.OpenForms.OfType(Of FrmInstanceTree)().Single()
            Dim tv As TreeView = it.TVInstance
            ' The window title names the schema file.
            Assert.Equal("XML Schema (visit.xsd)", it.Text)

            ' The choice starts on its first branch; switching makes fax the active one.
            Dim fax As TreeNode = Find(tv.Nodes, "fax")
            Assert.False(DirectCast(fax.Tag, XMLInstanceElement).Active)
            RightClick(tv, fax)
            ' The context menu's first entry is the element's name; its actions follow.
            Assert.Equal({"fax", "Switch choice"}, Entries(it.CMBIElementAction).Take(2).ToArray())
            Choose(it.CMBIElementAction, "Switch choice")
            Assert.True(DirectCast(fax.Tag, XMLInstanceElement).Active)
            ' Only one branch of the choice is active at a time, so email went inactive when fax
            ' became active.
            Assert.False(DirectCast(Find(tv.Nodes, "email").Tag, XMLInstanceElement).Active)

            ' Two more phones, then the last one removed again; the age range offers a picklist first.
            For i = 1 To 2
                ' This targets the last phone instance under the optional sequence, which is where
                ' Add instance acts. Doing it twice turns one phone into three.
                RightClick(tv, tv.Nodes(0).Nodes.Cast(Of TreeNode).Last(Function(n) n.Text = "<sequence>").LastNode)
                Choose(it.CMBIElementAction, "Add instance")
            Next
            Dim seq As TreeNode = tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "<sequence>")
            ' Instance numbers in the XPath count from 1.
            Assert.Equal({"/<0001>visit/<0005>phone[1]", "/<0001>visit/<0005>phone[2]", "/<0001>visit/<0005>phone[3]"},
                         seq.Nodes.Cast(Of TreeNode).Select(Function(n) DirectCast(n.Tag, XMLInstanceElement).XPath).ToArray())
            RightClick(tv, seq.LastNode)
            ' At three phones, maxOccurs is reached and Add instance is no longer offered.
            Assert.DoesNotContain("Add instance", Entries(it.CMBIElementAction))
            Choose(it.CMBIElementAction, "Remove instance")
            ' Removing the last instance leaves phone[1] and phone[2].
            Assert.Equal(2, seq.Nodes.Count)
            ' The optional sequence, its only instance, is kept inactive when removed and added back.
            RightClick(tv, seq)
            Choose(it.CMBIElementAction, "Remove instance")
            ' Removing the sequence keeps the same node object, still the only sequence under
            ' visit.
            Assert.Same(seq, tv.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "<sequence>"))
            Assert.False(DirectCast(seq.Tag, XMLInstanceElement).Active)
            RightClick(tv, seq)
            Choose(it.CMBIElementAction, "Add instance")
            Assert.True(DirectCast(seq.Tag, XMLInstanceElement).Active)
            Dim age As TreeNode = Find(tv.Nodes, "age")
            RightClick(tv, age)
            ' Entry 0 is the title, so index 1 is the first control type offered; for the 0..120
            ' range that is a picklist.
            Assert.StartsWith("Picklist", Entries(it.CMBIElementAction)(1))
            Choose(it.CMBIElementAction, "Text Field")
            Assert.Equal("MFCTextGroup", DirectCast(age.Tag, XMLInstanceElement).SelectedControlType.ControlType)
            ' Three N cells give enough digits for the upper bound 120.
            Assert.Equal("NNN", DirectCast(age.Tag, XMLInstanceElement).TextFieldTemplate)

            it.BtnBuildForm.PerformClick()
            Pump()
            ' ToDictionary throws on a repeated XPath, so this also checks that every control's
            ' path is unique.
            Dim ctls = Fields(fv).ToDictionary(Function(c) c.XPath, Function(c) c.GetType().Name)
            Assert.Equal("MFHidden", ctls("/<0001>visit/@version"))
            ' The attribute's control is named from the element and attribute names joined by an
            ' underscore.
            Assert.Equal("visit_version", Fields(fv).Single(Function(c) c.XPath = "/<0001>visit/@version").Name)
            Assert.Equal("MFCTextGroup", ctls("/<0001>visit/<0002>age"))
            Assert.Equal("MFCheckboxGroup", ctls("/<0001>visit/<0003>sex"))
            ' phone[2] still has a control, while the removed phone[3] has none.
            Assert.Equal("MFCTextGroup", ctls("/<0001>visit/<0005>phone[2]"))
            Assert.Equal("MFCTextGroup", ctls("/<0001>visit/<0008>fax"))
            ' email lost the choice to fax, so it gets no control.
            Assert.False(ctls.ContainsKey("/<0001>visit/<0007>email"))
            Dim strScript As String = fv.Form.Script.SchemaScript
            ' Each facet becomes a condition in the generated script on variables named after the
            ' controls. The conditions cover the fixed value, the upper bound, the enumeration,
            ' the pattern and the minimum length.
            Assert.Contains("_version.Value = ""1""", strScript)
            Assert.Contains("_visit_age.Value <= 120", strScript)
            Assert.Contains("(_visit_sex.Value = ""F"") Or (_visit_sex.Value = ""M"")", strScript)
            Assert.Contains("[0-9]{3}-[0-9]{4}", strScript)
            Assert.Contains("_visit_fax.Value.Length >= 2", strScript)
            ' The chosen root element is stored on the form.
            Assert.Equal("visit", fv.Form.XMLRootElement)

            ' Form > Edit XML Schema reopens the form's own tree.
            Dim nodes As Integer = 0
            OnDialog(Of FrmInstanceTree)(Sub(t)
                                             ' This counts every node under the reopened tree's
                                             ' root, then cancels so nothing changes.
                                             nodes = t.TVInstance.Nodes(0).GetNodeCount(True)
                                             t.BtnCancel.PerformClick()
                                         End Sub)
            ClickMenu(mf, "Form", "Edit XML Schema")
            ' The reopened tree has as many nodes as the tree the form was built from.
            Assert.Equal(tv.Nodes(0).GetNodeCount(True), nodes)
        End Using
    End Sub

    <Fact>
    Public Sub XsdInstanceTreeKeepsItsLinksAndControlTypesThroughSaveAndReopen()
        Dim strMfd As String = Path.Combine(Dir, "visit.mfd")
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            OnFileDialog(WriteFile("visit.xsd", Xsd))
            OnDialog(Of RootElementForm)(Sub(r)
                                             r.LBGlobalElements.SelectedItem = "visit"
                                             r.BtnOK.PerformClick()
                                         End Sub)
            ClickMenu(mf, "Data Palettes", "Add Data Palette", "XML Schema (XSD)")
            Pump()
            ' The instance tree is accepted as it stands.
            Application.OpenForms.OfType(Of FrmInstanceTree)().Single().BtnOK.PerformClick()

            ' Another schema, with another palette listed first, replaces the XSD palette after the question.
            fv.Form.DataPalettes.Insert(0, New MCADataPalette With {.Name = "Intel MCA"})
            OnFileDialog(WriteFile("visit2.xsd", Xsd))
            ' Yes answers the question whether to replace the existing schema palette.
            OnMessageBox(DialogResult.Yes)
            ClickMenu(mf, "Data Palettes", "Add Data Palette", "XML Schema (XSD)")
            Pump()
            Application.OpenForms.OfType(Of FrmInstanceTree)().Single().BtnOK.PerformClick()
            ' MCA keeps its place, and the second entry is now the palette named after visit2.xsd.
            Assert.Equal({"Intel MCA", "XML Schema (visit2.xsd)"}, fv.Form.DataPalettes.Select(Function(p) p.Name).ToArray())
            ' The MCA palette is removed before saving, so the reopened form holds the schema
            ' palette alone.
            fv.Form.DataPalettes.RemoveAt(0)
            fv.SaveMFForm(strMfd, False)

            ' After a save, an instance inside a nested sequence still gets its full path.
            Dim strPath As String = Nothing
            OnDialog(Of FrmInstanceTree)(Sub(t)
                                             ' The optional sequence's only phone gets a second
                                             ' instance, and the change is cancelled afterwards.
                                             Dim seq As TreeNode = Find(t.TVInstance.Nodes, "<sequence>")
                                             RightClick(t.TVInstance, seq.LastNode)
                                             Choose(t.CMBIElementAction, "Add instance")
                                             strPath = DirectCast(seq.LastNode.Tag, XMLInstanceElement).XPath
                                             t.BtnCancel.PerformClick()
                                         End Sub)
            ClickMenu(mf, "Form", "Edit XML Schema")
            ' The path keeps the visit root and the element numbers even after the save.
            Assert.Equal("/<0001>visit/<0005>phone[2]", strPath)

            ' Reopened, each element lists its control types once and the fixed attribute only as hidden.
            mf.HandleCommand(New String() {strMfd})
            Dim root As XMLInstanceElement = ActiveView(mf).Form.XMLTree.Root
            ' The root's direct children are keyed by name; a repeated name would throw.
            Dim byName = root.Children.Cast(Of XMLInstanceElement).ToDictionary(Function(x) x.Name)
            ' Duplicates added on loading would push these counts above seven.
            Assert.Equal(7, byName("name").ControlTypePriorities.Count)
            Assert.Equal(7, byName("age").ControlTypePriorities.Count)
            ' The fixed attribute offers only the hidden type, and its fixed value survives the
            ' reload.
            Assert.Equal({"MFHidden"}, byName("version").ControlTypePriorities.Cast(Of ControlTypePriority).Select(Function(c) c.ControlType).ToArray())
            Assert.Equal("1", byName("version").FixedValue)
            ' Parent links are restored as references to the same root object.
            Assert.Same(root, byName("name").TrueParent)
            Assert.Equal("XML Schema (visit2.xsd)", ActiveView(mf).Form.DataPalettes.Single().Name)
        End Using
    End Sub

    <Fact>
    Public Sub XfdPalettesPlainAndPackedAreNamedAfterTheirFileAndKeptInTheForm()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            OnFileDialog(WriteFile("claim.xfd", Xfd))
            ClickMenu(mf, "Data Palettes", "Add Data Palette", "Workplace Forms (XFD)")
            Dim d As DataPaletteDlg = Palette(fv)
            ' The window title names the XFD file.
            Assert.Equal("XFD Form (claim.xfd)", d.Text)
            ' The two radios collapse into one item named after their group.
            Assert.Equal({"Name", "Agree"}, Items(d.DataPalette).Select(Function(i) i.Name).ToArray())
            ' The radios become sub-items whose values are their sids.
            Assert.Equal({"Yes", "No"}, Items(d.DataPalette).Last().SubItems.Cast(Of DataPaletteItem).Select(Function(i) i.Value).ToArray())
            ' The source file is attached to the form under its own name and linked through the
            ' palette's AttachmentID.
            Assert.Equal("claim.xfd", fv.Form.AttachmentData.Cast(Of MFAttachmentData).Single(Function(a) a.ID = d.DataPalette.AttachmentID).Name)

            ' A packed XFDL (base64 of gzip after a header line) replaces it, keeping its export settings.
            d.DataPalette.ExportFilename = "/tmp/out.xml"
            Dim ms As New MemoryStream()
            ' The GZipStream must be closed before ms.ToArray so the gzip trailer is written.
            ' MemoryStream.ToArray still works after the stream is closed.
            Using gz As New IO.Compression.GZipStream(ms, IO.Compression.CompressionMode.Compress)
                Dim b As Byte() = Text.Encoding.UTF8.GetBytes(Xfd.Replace("Name", "Surname"))
                gz.Write(b, 0, b.Length)
            End Using
            ' The content-type header line comes first, then the base64 text broken into lines.
            OnFileDialog(WriteFile("claim2.xfd", "application/vnd.xfdl;content-encoding=""base64-gzip""" & vbLf & Convert.ToBase64String(ms.ToArray(), Base64FormattingOptions.InsertLineBreaks)))
            ' OK answers the message box that this second add shows.
            OnMessageBox(DialogResult.OK)
            ClickMenu(mf, "Data Palettes", "Add Data Palette", "Workplace Forms (XFD)")
            ' There is still a single palette: the new one took the old one's place.
            Dim dp As DataPalette = fv.Form.DataPalettes.Single()
            Assert.Equal("XFD Form (claim2.xfd)", dp.Name)
            Assert.Equal("Surname", Items(dp).First().Name)
            Assert.Equal("/tmp/out.xml", dp.ExportFilename)
            ' The old attachment went with its palette.
            Assert.Equal("claim2.xfd", fv.Form.AttachmentData.Cast(Of MFAttachmentData).Single().Name)
        End Using
    End Sub

    <Fact>
    Public Sub CdiscOdmPaletteComesFromTheChosenFormAndAddsTheHiddenOIDFields()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            Dim forms As TreeNode() = Nothing
            ' Yes answers the question, asked further down, whether to replace the palette.
            OnMessageBox(DialogResult.Yes)
            OnFileDialog(WriteFile("study.XML", Odm))
            OnDialog(Of CDISC_DataPalette.ODMtree)(Sub(t)
                                                      Dim tv As TreeView = t.Controls.OfType(Of TreeView)().Single()
                                                      ' Both forms are listed, including Adverse events,
                                                      ' which no event references.
                                                      forms = {Find(tv.Nodes, "Form: Adverse events (F_AE)"), Find(tv.Nodes, "Form: Vitals (F_VITALS)")}
                                                      tv.SelectedNode = forms(1)
                                                      t.AcceptButton.PerformClick()
                                                  End Sub)
            ClickMenu(mf, "Data Palettes", "Add Data Palette", "CDISC ODM")
            ' A Nothing here would mean one of the two forms was not listed.
            Assert.DoesNotContain(Nothing, forms)
            Dim d As DataPaletteDlg = Palette(fv)
            Assert.Equal("Vitals", d.Text)
            ' A Required Fields node comes first, then the item group of the chosen form.
            Assert.Equal({"Required Fields", "Blood pressure"}, d.tvDataPalette.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
            Assert.Equal({"Systolic", "Taken"}, d.tvDataPalette.Nodes(1).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
            Dim taken As DataPaletteItem = d.tvDataPalette.Nodes(1).LastNode.Tag
            ' The date item is named by its OID and gets a date-shaped template and a .NET date
            ' format.
            Assert.Equal({"I_DATE", "NNNN-[01]N-[0-3]N", "yyyy-MM-dd"}, {taken.Name, taken.Format, taken.DateFormat})
            Assert.True(d.cbAutoExport.Visible)
            ' Fields are keyed by name, with each prefill holding an OID taken from the study.
            Dim hidden = Fields(fv).ToDictionary(Function(c) c.Name, Function(c) c.PrefillClean)
            Assert.Equal("S_TRIAL", hidden("StudyOID"))
            Assert.Equal("SE_BASE", hidden("StudyEventOID"))
            Assert.Equal("v1", hidden("MetaDataVersionOID"))
            ' Only the hidden OID fields exist yet; nothing from the palette has been placed.
            Assert.True(Fields(fv).All(Function(c) TypeOf c Is MFHidden))

            ' Agreeing to replace it, then cancelling the file choice, keeps the palette.
            OnCommon(Of OpenFileDialog)(Sub(o) Application.OpenForms.Cast(Of Form)().First(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible).DialogResult = DialogResult.Cancel, False)
            ClickMenu(mf, "Data Palettes", "Add Data Palette", "CDISC ODM")
            ' The same palette object remains, so nothing was replaced.
            Assert.Same(d.DataPalette, fv.Form.DataPalettes.Single())
        End Using
    End Sub

    <Fact>
    Public Sub OdbcPaletteListsTheTablesAndColumnsOfADataSource()
        Dim strDb As String = Path.Combine(Dir, "clinic.db")
        Directory.CreateDirectory(Dir)
        ' Each run starts from a fresh database, and File.Delete does not throw when the file is
        ' missing.
        File.Delete(strDb)
        ' A user DSN of this test's own (unixODBC reads the file ODBCINI names) for Debian's SQLite driver.
        Dim strOld As String = Environment.GetEnvironmentVariable("ODBCINI")
        Environment.SetEnvironmentVariable("ODBCINI", WriteFile("odbc.ini", "[LorveVelClinic]" & vbLf & "Driver=SQLite3" & vbLf & "Database=" & strDb & vbLf))
        Try
            Using cn As New Data.Odbc.OdbcConnection("DSN=LorveVelClinic")
                cn.Open()
                ' The two tables hold several column types, plus a view that the palette should
                ' not list.
                For Each strSql As String In {"create table patient(id integer, name varchar(40), born datetime, smoker bit, photo image)", "create table visit(note text)", "create view adults as select * from patient"}
                    Using cmd As New Data.Odbc.OdbcCommand(strSql, cn)
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            End Using
            Using mf As MainForm = StartDesigner()
                Dim fv As FormView = NewForm(mf)
                OnDialog(Of ODBCDSNDlg)(Sub(o)
                                            o.TBDSN.Text = "LorveVelClinic"
                                            o.BtnOK.PerformClick()
                                        End Sub)
                ClickMenu(mf, "Data Palettes", "Add Data Palette", "ODBC Data Source")
                Dim d As DataPaletteDlg = Palette(fv)
                Assert.Equal("ODBC (LorveVelClinic)", d.Text)
                ' The view adults gets no page.
                Assert.Equal({"patient", "visit"}, d.DataPalette.Pages.Select(Function(p) p.Name).ToArray())
                Dim cols = d.DataPalette.Pages(0).Items.ToDictionary(Function(i) i.Name)
                Assert.Equal({"id", "name", "born", "smoker", "photo"}, cols.Keys.ToArray())
                ' The integer column gives the format 6N.
                Assert.Equal("6N", cols("id").Format)
                ' The datetime column gets a slash-separated template and a US-style .NET format.
                Assert.Equal({"NN/NN/NNNN", "MM/dd/yyyy"}, {cols("born").Format, cols("born").DateFormat})
                ' The bit column becomes a checkbox group whose value is On.
                Assert.Equal({"MFCheckboxGroup", "On"}, {cols("smoker").TypeChosen.ControlType, cols("smoker").Value})
                ' The image column becomes an image annotation.
                Assert.Equal("MFImageAnnotation", cols("photo").TypeChosen.ControlType)
                ' Every item records the table it came from.
                Assert.True(cols.Values.All(Function(i) i.PageName = "patient"))

                ' A data source that can't be opened leaves the palettes as they are.
                Dim texts As New List(Of String)
                OnDialog(Of ODBCDSNDlg)(Sub(o)
                                            o.TBDSN.Text = "NoSuchSource"
                                            o.BtnOK.PerformClick()
                                        End Sub)
                ' The first message box is a question answered Yes; the second is a notice whose
                ' text is collected.
                OnMessageBox(DialogResult.Yes)
                OnMessageBox(DialogResult.OK, texts)
                ClickMenu(mf, "Data Palettes", "Add Data Palette", "ODBC Data Source")
                ' Exactly one notice was shown.
                Assert.Single(texts)
                Assert.Same(d.DataPalette, fv.Form.DataPalettes.Single())
            End Using
        Finally
            ' The old value is put back even when an assertion fails; passing Nothing removes the
            ' variable.
            Environment.SetEnvironmentVariable("ODBCINI", strOld)
        End Try
    End Sub

    <Fact>
    Public Sub McaPaletteOffersTheDevicesOnceAForm()
        ' Before the palette window was ever closed no size is stored; the window keeps its own.
        Dim key As Microsoft.Win32.RegistryKey = RegMgr.OpenOrCreateMFDSubKey("")
        ' Both stored values are kept so they can be written back afterwards.
        Dim old As Object() = {key.GetValue("DataPaletteDialog_Height"), key.GetValue("DataPaletteDialog_Width")}
        ' With False, DeleteValue does not throw when the value is absent.
        key.DeleteValue("DataPaletteDialog_Height", False)
        key.DeleteValue("DataPaletteDialog_Width", False)
        key.Close()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            ClickMenu(mf, "Data Palettes", "Add Data Palette", "MCA")
            Dim d As DataPaletteDlg = Palette(fv)
            Assert.Equal("Intel MCA", d.Text)
            ' Without a stored size the tree still gets a usable height.
            Assert.InRange(d.tvDataPalette.Height, 100, 2000)
            Assert.Equal({10, 10, 9}, d.tvDataPalette.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.ImageIndex).ToArray())
            ' MCA palettes offer no automatic export.
            Assert.False(d.cbAutoExport.Visible)
            Dim texts As New List(Of String)
            OnMessageBox(DialogResult.OK, texts)
            ClickMenu(mf, "Data Palettes", "Add Data Palette", "MCA")
            ' The second add shows one message and adds no palette.
            Assert.Single(texts)
            Assert.Single(fv.Form.DataPalettes)
        End Using
        key = RegMgr.OpenOrCreateMFDSubKey("")
        ' The values are written back only if a height had been stored.
        If old(0) IsNot Nothing Then
            key.SetValue("DataPaletteDialog_Height", old(0))
            key.SetValue("DataPaletteDialog_Width", old(1))
        End If
        key.Close()
    End Sub

    <Fact>
    Public Sub PaletteWindowChangesTypesPlacesItemsJumpsToThemAndKeepsExportSettings()
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            OnFileDialog(WriteFile("claim.xfd", Xfd))
            ClickMenu(mf, "Data Palettes", "Add Data Palette", "Workplace Forms (XFD)")
            Dim d As DataPaletteDlg = Palette(fv)
            Dim tv As TreeView = d.tvDataPalette
            tv.ExpandAll()
            Dim nName As TreeNode = Find(tv.Nodes, "Name")
            Dim nAgree As TreeNode = Find(tv.Nodes, "Agree")
            ' The icons are 0 for the page, 1 for the text item, and 2 for the unplaced radio
            ' group and both its options.
            Assert.Equal({0, 1, 2, 2, 2}, {tv.Nodes(0).ImageIndex, nName.ImageIndex, nAgree.ImageIndex, nAgree.Nodes(0).ImageIndex, nAgree.Nodes(1).ImageIndex})

            ' The context menu of an unplaced text item offers the text types; Ink Edit changes the icon.
            RightClick(tv, nName)
            ' The title and Reset come first, then the control types offered for a text item.
            Assert.Equal({"Name", "Reset to Default", "Text Field", "Freeform", "Ink Edit", "Hidden Field"}, Entries(d.CMFields))
            Choose(d.CMFields, "Ink Edit")
            ' The chosen type changes while the suggestion stays.
            Assert.Equal({"MFInkEdit", "MFCTextGroup"}, {DirectCast(nName.Tag, DataPaletteItem).TypeChosen.ControlType, DirectCast(nName.Tag, DataPaletteItem).TypeSuggestion.ControlType})
            ' The icon follows the chosen type.
            Assert.Equal(4, nName.ImageIndex)
            RightClick(tv, nName)
            Choose(d.CMFields, "Reset")
            ' Reset returns to the suggested type and its icon.
            Assert.Equal(1, nName.ImageIndex)
            RightClick(tv, nAgree.Nodes(0))
            ' An option item offers nothing beyond its title.
            Assert.Empty(Entries(d.CMFields).Skip(1))

            ' Dropped on the middle of the page, the radio group becomes a checkbox group there, and
            ' it and its options show the placed icons.
            OnDialog(Of MFCheckboxGroupProp)(Sub(p) p.BtnOK.PerformClick())
            ' The group is dropped at the control's horizontal middle, a third of the way down.
            DropOnPage(fv, nAgree, New Point(fv.PDCtl.Width \ 2, fv.PDCtl.Height \ 3))
            Dim agree As DataPaletteItem = nAgree.Tag
            Dim cbg As MFCheckboxGroup = Fields(fv).Single()
            ' The item and the control share one id, which links them.
            Assert.Equal(cbg.FormControlID, agree.FormControlID)
            Assert.Equal({"Yes", "No"}, cbg.Checkboxes.Cast(Of MFCheckbox).Select(Function(c) c.Value).ToArray())
            ' Icon 12 marks the group and its options as placed.
            Assert.Equal({12, 12, 12}, {nAgree.ImageIndex, nAgree.Nodes(0).ImageIndex, nAgree.Nodes(1).ImageIndex})
            Dim shp = Enumerable.Range(1, fv.PDCtl.ActivePage.Shapes.Count).Select(Function(i) fv.PDCtl.ActivePage.Shapes.Item(i)).First(Function(s) s.ID = cbg.ShapeID)
            ' The left edge is expected within 300 page units of the page's middle.
            Assert.InRange(CInt(shp.Left), fv.PDCtl.ActivePage.Width \ 2 - 300, fv.PDCtl.ActivePage.Width \ 2 + 300)
            d.LoadTree()
            tv.ExpandAll()
            ' Rebuilding the tree keeps the placed icons.
            Assert.Equal({12, 12}, {Find(tv.Nodes, "Agree").Nodes(0).ImageIndex, Find(tv.Nodes, "Agree").Nodes(1).ImageIndex})
            RightClick(tv, Find(tv.Nodes, "Agree"))
            ' A placed item offers no type choices, only its title.
            Assert.Equal({"Agree"}, Entries(d.CMFields))

            ' Selecting the placed item from another page goes back to its field.
            ClickMenu(mf, "Page", "Insert Page After")
            Assert.Equal(1, fv.Form.PageNum)
            ' Clearing the selection first makes the next assignment a real change of selection.
            tv.SelectedNode = Nothing
            tv.SelectedNode = Find(tv.Nodes, "Agree")
            Pump()
            ' The view is back on page 0, with the field's shape selected.
            Assert.Equal(0, fv.Form.PageNum)
            Assert.Equal(cbg.ShapeID, CInt(fv.PDCtl.ActivePage.Selection.ShapeRange(1).ID))

            ' Export settings go straight to the palette.
            Assert.False(d.tbFilename.Enabled)
            d.cbAutoExport.Checked = True
            d.tbFilename.Text = "/tmp/claim.xml"
            d.rbServer.Checked = True
            Assert.True(d.tbFilename.Enabled)
            ' The palette takes the values as the controls change, without an OK; the server
            ' option gives Scope 1.
            Assert.Equal({"True", "/tmp/claim.xml", "1"}, {CStr(d.DataPalette.AutoExport), d.DataPalette.ExportFilename, CStr(d.DataPalette.Scope)})
            ' Browsing for a folder keeps the file name.
            d.tbFilename.Text = "/claim.xml"
            ' The folder dialog is answered with the Work folder.
            OnCommon(Of FolderBrowserDialog)(Sub(f) f.SelectedPath = Work)
            d.btnBrowseDirs.PerformClick()
            ' The chosen folder is joined with the file name already in the box.
            Assert.Equal(Path.Combine(Work, "claim.xml"), d.DataPalette.ExportFilename)
        End Using
    End Sub

    <Fact>
    Public Sub PaletteMenuOpensAndRemovesPalettesThatSurviveSaveAndReopen()
        Dim strMfd As String = Path.Combine(Dir, "palettes.mfd")
        Using mf As MainForm = StartDesigner()
            Dim fv As FormView = NewForm(mf)
            OnFileDialog(WriteFile("claim.xfd", Xfd))
            ClickMenu(mf, "Data Palettes", "Add Data Palette", "Workplace Forms (XFD)")
            OnFileDialog(WriteFile("study.xml", Odm))
            OnDialog(Of CDISC_DataPalette.ODMtree)(Sub(t)
                                                      Dim tv As TreeView = t.Controls.OfType(Of TreeView)().Single()
                                                      tv.SelectedNode = Find(tv.Nodes, "Form: Vitals (F_VITALS)")
                                                      t.AcceptButton.PerformClick()
                                                  End Sub)
            ClickMenu(mf, "Data Palettes", "Add Data Palette", "CDISC ODM")
            Dim d As DataPaletteDlg = Palette(fv)
            OnDialog(Of MFCTextGroupProp)(Sub(p) p.BtnOK.PerformClick())
            ' Systolic is dropped on the page, and its text field property dialog is accepted.
            DropOnPage(fv, Find(d.tvDataPalette.Nodes, "Systolic"), New Point(fv.PDCtl.Width \ 2, fv.PDCtl.Height \ 3))
            ' The CDISC palette is second, and its item now holds the new control's id.
            Dim nId As Long = Items(fv.Form.DataPalettes(1)).Single(Function(i) i.Name = "I_SYS").FormControlID
            Assert.NotEqual(0L, nId)
            fv.SaveMFForm(strMfd, False)
            ' The loop runs over a copy, since closing windows may change DataPaletteWindows.
            For Each w As DataPaletteDlg In fv.DataPaletteWindows.ToArray()
                w.Close()
            Next

            mf.HandleCommand(New String() {strMfd})
            fv = ActiveView(mf)
            ' Both palettes reload in their saved order.
            Assert.Equal({"XFD Form (claim.xfd)", "Vitals"}, fv.Form.DataPalettes.Select(Function(p) p.Name).ToArray())
            Dim cdisc As CDISCDataPalette = fv.Form.DataPalettes(1)
            ' The CRF's form name and study OID survive the reload.
            Assert.Equal({"Vitals", "S_TRIAL"}, {cdisc.CRF.Name_Attr.Name, cdisc.CRF.Details.StudyOID})
            ' The item keeps its link to the placed control.
            Assert.Equal(nId, Items(cdisc).Single(Function(i) i.Name = "I_SYS").FormControlID)
            ' The linked control keeps its caption Systolic.
            Assert.Equal("Systolic", fv.Form.GetFormControlByID(nId).Caption)

            ' The menu lists the palettes; choosing one opens its window (and greys its entry).
            ClickMenu(mf, "Data Palettes", "Vitals")
            d = Palette(fv)
            Assert.Same(cdisc, d.DataPalette)
            ' The reopened palette still shows Systolic with icon 11.
            Assert.Equal(11, Find(d.tvDataPalette.Nodes, "Systolic").ImageIndex)
            ' The menu text carries the & mnemonic marker.
            Dim mi As ToolStripMenuItem = CType(mf.MenuBar1, MenuStrip).Items.OfType(Of ToolStripMenuItem)().First(Function(x) x.Text = "&Data Palettes")
            mi.ShowDropDown()
            ' The entry is greyed while its palette window is open.
            Assert.False(mi.DropDownItems.OfType(Of ToolStripMenuItem)().Single(Function(x) x.Text = "Vitals").Enabled)
            mi.HideDropDown()

            ' Removing asks first, then drops the palette, its stored file and the open windows.
            OnMessageBox(DialogResult.No)
            ClickMenu(mf, "Data Palettes", "Remove Data Palette", "Vitals")
            ' No keeps both palettes.
            Assert.Equal(2, fv.Form.DataPalettes.Count)
            OnMessageBox(DialogResult.Yes)
            ClickMenu(mf, "Data Palettes", "Remove Data Palette", "Vitals")
            Assert.Equal({"XFD Form (claim.xfd)"}, fv.Form.DataPalettes.Select(Function(p) p.Name).ToArray())
            ' Removing the palette also closed its windows.
            Assert.Empty(fv.DataPaletteWindows)
            ' Only the XFD file stays attached.
            Assert.Equal({"claim.xfd"}, fv.Form.AttachmentData.Cast(Of MFAttachmentData).Select(Function(a) a.Name).ToArray())
        End Using
    End Sub
End Class
