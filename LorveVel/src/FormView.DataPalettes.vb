' Adds, opens, edits and removes the data palettes attached to the edited form, and lets the user
' reorder form fields by dragging them in the field tree. The schema, XFD and ODBC paths follow
' one shape: gather a source, ask whether an existing palette of the same kind should be replaced,
' build the new palette, add it to m_form.DataPalettes, remove the old one through
' RemoveDataPalette, then show a window for it. Each DataPaletteDlg opened here is added to
' _DataPaletteWindows, and its FormClosed event reaches DataPaletteClosed, which takes it out
' again. Schema palettes are shown through FrmInstanceTree with the shared m_xXMLFormBuilder
' instead of a DataPaletteDlg.
#Region " Imports "

Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports TalroVel.MiForms
Imports TalroVel.ElroVel.Schema
Imports TalroVel.ElroVel.BizRules
Imports TalroVel.ElroVel.Designer.ExprBuilder
Imports TD.SandBar
Imports AxPOLARDRAW20Lib
Imports TalroVel.ElroVel.Server.ServerInterface
Imports TalroVel.ElroVel.Designer.Utilities

#End Region 'Imports

Partial Public Class FormView
    Inherits System.Windows.Forms.Form

#Region " Private Members "

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Load the XML schema and display the instance tree
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub LoadXMLSchema()
        ' Both geometry preferences must be set before a schema can be loaded; if either is empty
        ' the method stops with a message before any file dialog opens.
        If m_form.DPrefs.CTGeometry = "" Then
            MFDMsgBox(rm.GetString("Err_NoCTGeometry"), MsgBoxStyle.Exclamation)
            Return
        ElseIf m_form.DPrefs.CBGeometry = "" Then
            MFDMsgBox(rm.GetString("Err_NoCBGeometry"), MsgBoxStyle.Exclamation)
            Return
        End If

        ' Set True when the form has no stored root element, or when the stored root is found
        ' among the schema's roots.
        Dim isRootElementFound As Boolean
        Dim dpXSD As XSDDataPalette = Nothing
        ' Holds the existing schema palette the user agreed to replace; it is removed only after
        ' the new palette is built and added, so a parse failure leaves it in place.
        Dim dpOldXSD As XSDDataPalette = Nothing

        'select XSD file
        'Browse to get file names
        Dim myDlg As New System.Windows.Forms.OpenFileDialog()
        myDlg.RestoreDirectory = True
        myDlg.Filter = rm.GetString("xsd_files")

        Dim LongName As String
        ' Starts browsing in the folder last saved under the "OpenXMLSchema" key, if any was
        ' saved.
        Dim myDir As String = RegMgr.ReadDir("OpenXMLSchema")
        If myDir <> "" Then
            myDlg.InitialDirectory = myDir
        End If
        If myDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then

            LongName = GetLongName(myDlg.FileName)
            ' The path is saved before the extension check, so even a rejected file sets the
            ' starting folder for the next browse.
            RegMgr.WriteDir("OpenXMLSchema", LongName)

            ' The comparison ignores case: "Orders.XSD" passes, "orders.xml" is rejected.
            If Not LongName.EndsWith(".xsd", StringComparison.OrdinalIgnoreCase) Then
                Globals.MFDMsgBox(Globals.rm.GetString("NonXSDdoc"), MsgBoxStyle.Exclamation, Globals.rm.GetString("NonXSDdocTitle"))
                Exit Sub
            End If

            ' Only the first schema palette found is considered: Yes records it for later removal
            ' and ends the loop, No leaves the method with nothing changed.
            For Each dp As DataPalette In m_form.DataPalettes
                If TypeOf dp Is XSDDataPalette Then

                    Dim currXSD As XSDDataPalette = DirectCast(dp, XSDDataPalette)

                    '  All XML data for existing form must be removed when adding new XML schema.
                    '  Remove current XML Schema.If they click OK here, then it gets removed.
                    If MFDMsgBox(rm.GetString("Question_ExistingSchema"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
                                 rm.GetString("Replace_DataPalette")) = MsgBoxResult.Yes Then
                        dpOldXSD = currXSD
                        Exit For
                    Else
                        Return
                    End If
                End If
            Next
        Else
            Exit Sub
        End If

        Dim myRootElement As New Schema.Element

        Dim P As Schema.Parser
        Try
            Cursor = Cursors.WaitCursor
            ' Any exception from here through ParseSchema is reported with the file path and the
            ' exception message, and the method ends without touching the form's palettes.
            P = New Schema.Parser(LongName)
            ' Get roots from here. Then choose one or if only one is found
            Cursor = Cursors.Default
            Dim roots As ArrayList = P.RetrieveRootElementNames()
            Dim selectedRoot As String = ""
            ' With no stored root, zero roots is an error, one root is taken directly and several
            ' open a picker; with a stored root, it must match one of the schema's roots exactly.
            ' For example, stored root "Order" with roots {"Invoice", "Order"} selects "Order".
            If m_form.XMLRootElement = "" Then
                isRootElementFound = True
                If roots.Count = 0 Then
                    MFDMsgBox(rm.GetString("Err_NoRootElements"), MsgBoxStyle.Exclamation)
                    Exit Sub
                ElseIf roots.Count > 1 Then
                    ' Display Root element form
                    Dim frm As New RootElementForm()
                    frm.InitializeList(roots)
                    ' Cancel in the picker ends the method; the Finally block still restores the
                    ' default cursor.
                    If frm.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                    selectedRoot = CType(frm.LBGlobalElements.SelectedItem, String)
                ElseIf roots.Count = 1 Then
                    selectedRoot = CType(roots(0), String)
                End If
            Else
                For Each rt As String In roots
                    If rt = m_form.XMLRootElement Then
                        isRootElementFound = True
                    End If
                Next
                If Not isRootElementFound Then
                    Globals.MFDMsgBox(rm.GetString("Err_XMLRootNotFound"), MsgBoxStyle.Exclamation)
                    Return
                End If
                selectedRoot = m_form.XMLRootElement
            End If
            Cursor = Cursors.WaitCursor
            myRootElement = P.ParseSchema(selectedRoot)
        Catch ex As Exception
            Utils.DumpException(ex)
            MFDMsgBox(String.Format(rm.GetString("Err_XMLSchemaRead"), LongName, ex.Message), MsgBoxStyle.Exclamation)
            Exit Sub
        Finally
            Cursor = Cursors.Default
        End Try

        ' The instance tree combines the parsed root element with the form's current XMLTree.
        Dim tree As XMLInstanceTree = New XMLInstanceTree(myRootElement, m_form.XMLTree)

        Cursor = Cursors.WaitCursor
        ' A new builder is made on every load, sized from the active page and the form page
        ' margins; EditXMLSchema reuses this field and only creates one when it is still Nothing.
        m_xXMLFormBuilder = New XMLSchemaFormBuilder(Me, m_form, PDCtl.ActivePage.Width, PDCtl.ActivePage.Height, _
                        m_formPage.LMargin, m_formPage.RMargin, m_formPage.TMargin, m_formPage.BMargin)
        Dim ifrm As New FrmInstanceTree(tree, m_form, m_xXMLFormBuilder, Me)

        Cursor = Cursors.Default

        dpXSD = New XSDDataPalette()
        dpXSD.Name = rm.GetString("XML_Schema") + " (" + Path.GetFileName(LongName) + ")"

        ' The new palette is added before the old one is removed; RemoveDataPalette closes every
        ' open palette window and, for a schema palette, sets m_form.XMLTree to Nothing.
        m_form.DataPalettes.Add(dpXSD)

        If dpOldXSD IsNot Nothing Then
            RemoveDataPalette(dpOldXSD, False)
        End If
        ifrm.DataPalette = dpXSD
        ' Shown modeless here, while EditXMLSchema shows the same kind of window modally.
        ifrm.Show()

    End Sub

    ''' <summary>
    ''' Edit the xml data palette
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub EditXMLSchema()
        Dim rootElement As New Schema.Element
        ' Editing needs an existing XML tree; without one the method returns without any message.
        If m_form.XMLTree Is Nothing Then Exit Sub
        If m_form.DPrefs.CTGeometry = "" Then
            MFDMsgBox(rm.GetString("Err_NoCTGeometry"), MsgBoxStyle.Exclamation)
            Return
        ElseIf m_form.DPrefs.CBGeometry = "" Then
            MFDMsgBox(rm.GetString("Err_NoCBGeometry"), MsgBoxStyle.Exclamation)
            Return
        End If
        If m_xXMLFormBuilder Is Nothing Then
            m_xXMLFormBuilder = New XMLSchemaFormBuilder(Me, m_form, PDCtl.ActivePage.Width, PDCtl.ActivePage.Height, _
                m_formPage.LMargin, m_formPage.RMargin, m_formPage.TMargin, m_formPage.BMargin)

        End If
        Dim ifrm As New FrmInstanceTree(m_form.XMLTree, m_form, m_xXMLFormBuilder, Me)
        Dim currXSD As XSDDataPalette

        ' The first schema palette in the collection is attached to the window; if there is none,
        ' its DataPalette is left unset.
        For Each dp As DataPalette In m_form.DataPalettes
            If TypeOf dp Is XSDDataPalette Then
                currXSD = DirectCast(dp, XSDDataPalette)
                ifrm.DataPalette = currXSD
                Exit For
            End If
        Next
        ifrm.ShowDialog()
    End Sub

    ''' <summary>
    ''' The node is selected first in every case; a drag starts only if the page is not edit-locked
    ''' and the node's Tag is an MFFormControl.
    ''' </summary>
    Private Sub FieldList_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles FieldList.ItemDrag
        '//
        '// Set the drop node to be the node being dragged.
        '//
        FieldList.SelectedNode = CType(e.Item, TreeNode)

        '//
        '// Start a drag-and-drop operation with the dragged node.
        '//
        If Not IsFormPageEditLocked(True) Then
            If TypeOf (CType(e.Item, TreeNode)).Tag Is MFFormControl Then DoDragDrop(e.Item, DragDropEffects.Move)
        End If

    End Sub

    Private Sub FieldList_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FieldList.DragEnter
        '//
        '// See if the data being dragged is a tree node; if it is, allow the move.
        '//
        With e
            ' Only data offered in the TreeNode format is accepted, and only as a move.
            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
                .Effect = DragDropEffects.Move
            Else
                .Effect = DragDropEffects.None
            End If
        End With
    End Sub

    Private Sub FieldList_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FieldList.DragDrop
        '         // Drop the drop node onto the dropped node.

        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
            Dim view1 As System.Windows.Forms.TreeView = _
            CType(sender, TreeView)
            ' DragEventArgs carries screen coordinates, so they are converted to client
            ' coordinates before the hit test.
            Dim targetPoint As Point = view1.PointToClient(New _
            Point(e.X, e.Y))

            '//
            '// Retrieve the node at the drop location.
            '//
            Dim targetNode As TreeNode = _
            CType(sender, TreeView).GetNodeAt(targetPoint)

            '//
            '// Retrieve the node that was dragged.
            '//
            Dim draggedNode As TreeNode = _
            CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)

            '//
            '// Confirm that the node at the drop location is not
            '// the dragged node and that target node isn't null
            '// (for example if you drag outside the control)
            '//
            If targetNode IsNot Nothing AndAlso Not (draggedNode Is targetNode) Then
                ' This is where you change MF form field sequence
                If TypeOf targetNode.Tag Is MFFormControl Then
                    Dim targetControl As MFFormControl = CType(targetNode.Tag, MFFormControl)
                    Dim t As MFFormPage = Nothing
                    Dim draggedControl As MFFormControl = CType(draggedNode.Tag, MFFormControl)
                    Dim d As MFFormPage = Nothing

                    ' Finds the page holding each control by reference, scanning every page; if a
                    ' control appears on several pages, the last one scanned wins.
                    For Each p As MFFormPage In Form.Pages
                        For Each c As MFFormControl In p.ControlList
                            If c Is targetControl Then t = p
                            If c Is draggedControl Then d = p
                        Next
                    Next
                    ' Fields can only be reordered within one page.
                    If d IsNot t Then
                        MFDMsgBox(rm.GetString("Err_CantDragFieldAcrossPages"), MsgBoxStyle.Information)
                        Return
                    End If

                    ' Removing first and then looking up the target's index places the dragged
                    ' control just before the target. With A,B,C,D, dropping D on B gives A,B,C,
                    ' index 1, then A,D,B,C; dropping A on C gives B,C,D, index 1, then B,A,C,D.
                    d.ControlList.Remove(draggedControl)
                    d.ControlList.Insert(d.ControlList.IndexOf(targetControl), draggedControl)
                    Dirty = True
                    ' Marks the form as changed and rebuilds the field tree so it shows the new
                    ' order.
                    RefreshFieldList(Nothing)
                Else
                    ' The same message is shown for a drop onto any node whose Tag is not an
                    ' MFFormControl.
                    MFDMsgBox(rm.GetString("Err_CantDragFieldAcrossPages"), MsgBoxStyle.Information)
                End If
            End If
        End If
    End Sub

    Private Sub FieldList_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FieldList.DragOver
        '// See that the node being moved is being dragged over a folder.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
            Dim view1 As System.Windows.Forms.TreeView = _
            CType(sender, TreeView)
            Dim targetPoint As Point = view1.PointToClient(New _
            Point(e.X, e.Y))

            '//
            '// Select the node at the mouse position.
            '//
            Dim targetNode As TreeNode = _
            CType(sender, TreeView).GetNodeAt(targetPoint)

            '//
            '// Retrieve the node that was dragged.
            '//
            Dim draggedNode As TreeNode = _
            CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            ' Clears the drop highlight from every second-level node except the current target,
            ' comparing only the red, green and blue parts of the color, so only the node under
            ' the cursor stays highlighted.
            For Each n As TreeNode In FieldList.Nodes
                For Each cn As TreeNode In n.Nodes
                    If Not (cn Is targetNode) Then
                        If cn.BackColor.R = SystemColors.InactiveBorder.R And _
                                cn.BackColor.G = SystemColors.InactiveBorder.G And _
                                cn.BackColor.B = SystemColors.InactiveBorder.B Then
                            cn.BackColor = SystemColors.Window
                        End If
                    End If
                Next
            Next

            ' The target is highlighted only when both controls sit on the same page, using the
            ' same page lookup as FieldList_DragDrop.
            If targetNode IsNot Nothing AndAlso TypeOf targetNode.Tag Is MFFormControl Then
                Dim targetControl As MFFormControl = CType(targetNode.Tag, MFFormControl)
                Dim t As MFFormPage = Nothing
                Dim draggedControl As MFFormControl = CType(draggedNode.Tag, MFFormControl)
                Dim d As MFFormPage = Nothing

                For Each p As MFFormPage In Form.Pages
                    For Each c As MFFormControl In p.ControlList
                        If c Is targetControl Then t = p
                        If c Is draggedControl Then d = p
                    Next
                Next
                ' Here we show a bm drag style
                If d Is t Then targetNode.BackColor = SystemColors.InactiveBorder
            End If
        End If
    End Sub

    Public ReadOnly Property DataPaletteWindows() As List(Of DataPaletteDlg)
        Get
            ' Returns the live list, the same instance the open and close handlers change.
            Return _DataPaletteWindows
        End Get
    End Property

    Public Sub HandleNewXSDDataPalette()
        ' Exceptions from loading are logged through Utils.DumpException and then passed on to the
        ' caller.
        CheckForBrokenGroup()
        Try
            LoadXMLSchema()
        Catch ex As Exception
            Utils.DumpException(ex)
            Throw ex
        End Try
    End Sub

    Public Sub HandleNewCDISCDataPalette()
        Try
            ' Exceptions are logged through Utils.DumpException and passed on to the caller.
            LoadCDISC_XML()
        Catch ex As Exception
            Utils.DumpException(ex)
            Throw ex
        End Try
    End Sub

    Public Sub HandleNewMCADataPalette()
        ' Check single instance only here
        For Each dp As DataPalette In m_form.DataPalettes
            If TypeOf dp Is MCADataPalette Then
                MFDMsgBox(rm.GetString("OneMCApaletteAtTheMost"), MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        Next
        Dim mcaDP As New MCADataPalette
        mcaDP.Name = "Intel MCA"

        Dim deviceP As New DataPalettePage
        deviceP.Name = "Embedded Devices"
        mcaDP.Pages.Add(deviceP)

        Dim dpItem As DataPaletteItem
        ' The two scanner items are added at every feature level except Business, while the camera
        ' item is always added; each item uses priority 100 for both the suggested and the chosen
        ' control type.
        If FeatureLevel <> LicenseLevel.Business Then
            dpItem = New DataPaletteItem()
            dpItem.Name = "Barcode Scanner"
            dpItem.TypeSuggestion = New ControlTypePriority("MFBarcode", 100)
            dpItem.TypeChosen = New ControlTypePriority("MFBarcode", 100)
            deviceP.Items.Add(dpItem)

            dpItem = New DataPaletteItem()
            dpItem.Name = "RFID Scanner"
            dpItem.TypeSuggestion = New ControlTypePriority("MFBarcode", 100)
            dpItem.TypeChosen = New ControlTypePriority("MFBarcode", 100)
            deviceP.Items.Add(dpItem)
        End If
        dpItem = New DataPaletteItem
        dpItem.Name = "Camera"
        dpItem.TypeSuggestion = New ControlTypePriority("MFImageAnnotation", 100)
        dpItem.TypeChosen = New ControlTypePriority("MFImageAnnotation", 100)
        deviceP.Items.Add(dpItem)

        m_form.DataPalettes.Add(mcaDP)
        ' The script reference DLL is read from the process's current working directory and added
        ' to the form's script.
        Dim script As New MFScriptReference
        script.AssemblyName = "Intel.Healthcare"
        script.DLLName = "Intel.Healthcare.dll"
        script.ReadDLL(System.IO.Path.Combine(System.Environment.CurrentDirectory, "Intel.Healthcare.dll"))
        m_form.Script.AddReference(script)
        ' The window is added to _DataPaletteWindows before it is shown, and the FormClosed
        ' handler takes it out again.
        Dim pdlg As New DataPaletteDlg
        _DataPaletteWindows.Add(pdlg)

        pdlg.Form = m_form
        pdlg.DataPalette = mcaDP
        pdlg.FormView = Me
        AddHandler pdlg.FormClosed, AddressOf DataPaletteClosed
        pdlg.Show(Me)

    End Sub
    Public Sub HandleNewXFDDataPalette()
        CheckForBrokenGroup()
        Dim myDlg As New System.Windows.Forms.OpenFileDialog
        myDlg.RestoreDirectory = True
        myDlg.Filter = rm.GetString("xfd_files")
        Dim myDir As String = RegMgr.ReadDir("OpenXFD")
        If myDir <> "" Then
            myDlg.InitialDirectory = myDir

        End If
        ' Cancel returns here, before the folder is saved, so it does not change where the next
        ' browse starts.
        If myDlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Return
        End If
        Dim LongName As String = GetLongName(myDlg.FileName)
        Dim parser As New XFDParser()
        RegMgr.WriteDir("OpenXFD", LongName)
        Dim xfdPal As XFDDataPalette = Nothing
        Dim attID As MFAttachmentData
        ' Every existing XFD palette needs an OK to go on. If its name contains the chosen file
        ' name, a second Yes/No is asked; otherwise it is marked for replacement without that
        ' question. With several XFD palettes, the last one seen becomes xfdPal.
        For Each dp As DataPalette In m_form.DataPalettes
            If TypeOf dp Is XFDDataPalette Then
                If MFDMsgBox(rm.GetString("ReplaceXFDquestion"), _
                         MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, _
                         rm.GetString("RepalceXFDtitle")) <> MsgBoxResult.Ok Then
                    Exit Sub
                End If
                If Not myDlg.FileName.EndsWith(".xfd", StringComparison.OrdinalIgnoreCase) Then
                    MFDMsgBox(rm.GetString("NonXFDfileMsg"), MsgBoxStyle.Exclamation, rm.GetString("NonXFDfileMsgTitle"))
                    Exit Sub
                End If
                Dim currXFD As XFDDataPalette = DirectCast(dp, XFDDataPalette)
                If dp.Name.Contains(Path.GetFileName(myDlg.FileName)) Then
                    If MFDMsgBox(rm.GetString("Replace_DataPalette_Question"), MsgBoxStyle.YesNo Or _
                                    MsgBoxStyle.Question, rm.GetString("Replace_DataPalette")) = _
                                    MsgBoxResult.Yes Then
                        xfdPal = currXFD
                    Else
                        Exit Sub
                    End If
                Else ' Typical 1 XFD to 1 DP association 
                    xfdPal = currXFD
                End If
            End If
        Next

        ' The parser returning Nothing ends the method with a message, and any existing palette
        ' stays as it was.
        Dim dPalette As DataPalette = parser.ParseXFD(myDlg.FileName)
        If dPalette Is Nothing Then
            MFDMsgBox(rm.GetString("Err_Parse_XFD"), MsgBoxStyle.Exclamation, rm.GetString("Err_Add_Data_Palette"))
            Exit Sub
        End If
        If xfdPal IsNot Nothing Then
            ' The replacement keeps the old palette's export settings and scope.
            dPalette.AutoExport = xfdPal.AutoExport
            dPalette.ExportFilename = xfdPal.ExportFilename
            dPalette.Scope = xfdPal.Scope
            'Try to restore field stitching
            Dim nonstitchedItems As New List(Of String)
            Dim n As Integer = 0
            ' Tries to carry links over: pages are matched by position n and items by Name within
            ' that page, and the old FormControlID is copied to every matching item. For example,
            ' if old page 0 has "Age" linked to control 12, an "Age" item on new page 0 gets 12.
            ' Items with FormControlID 0 are skipped.
            For Each p As DataPalettePage In xfdPal.Pages
                For Each o As DataPaletteItem In p.Items
                    If o.FormControlID <> 0 Then
                        Dim found As Boolean = False
                        'Don't know why, but it seems that items per page gets shorter
                        ' with each re-creation
                        If dPalette.Pages.Count > n Then
                            Dim q As DataPalettePage = dPalette.Pages(n)
                            For Each r As DataPaletteItem In q.Items
                                If r.Name = o.Name Then
                                    r.FormControlID = o.FormControlID
                                    found = True
                                End If
                            Next
                        End If
                        ' An unmatched link is listed as "item name -> control name" so the user
                        ' can see which controls lose their connection.
                        If Not found Then nonstitchedItems.Add(o.Name & " -> " & m_form.GetFormControlByID(o.FormControlID).Name)
                    End If
                Next
                n += 1
            Next
            ' The unmatched links are shown one per line; answering No cancels the whole
            ' replacement, so the old palette and its attachment stay on the form.
            If nonstitchedItems.Count >= 1 Then
                Dim strNonstitched As String = ""
                For Each s As String In nonstitchedItems
                    strNonstitched += s & vbCrLf
                Next
                If MFDMsgBox(String.Format(rm.GetString("DP_MissingControls_Question"), strNonstitched), _
                             MsgBoxStyle.YesNo Or MsgBoxStyle.Question, rm.GetString("DP_MissingControl")) = _
                             MsgBoxResult.No Then Exit Sub
            End If
            ' The old palette is removed only after the link transfer has been accepted.
            RemoveDataPalette(xfdPal, False)
        End If
        m_form.DataPalettes.Add(dPalette)
        ' The XFD file itself is stored in the form as an internal, locked attachment, and its ID
        ' is kept on the palette so that RemoveDataPalette can delete it later.
        attID = New MFAttachmentData
        attID.LoadData(LongName)
        attID.Name = Path.GetFileName(LongName)
        attID.Internal = True
        attID.Locked = True
        m_form.AddAttachmentData(attID)
        dPalette.AttachmentID = attID.ID

        Dim pDlg As New DataPaletteDlg
        _DataPaletteWindows.Add(pDlg)

        pDlg.Form = m_form
        pDlg.DataPalette = dPalette
        pDlg.FormView = Me
        AddHandler pDlg.FormClosed, AddressOf DataPaletteClosed
        pDlg.Show(Me)

    End Sub

    Public Sub HandleNewODBCDataPalette()
        CheckForBrokenGroup()
        Dim ODBC As New ODBCConnector
        Dim dlg As New ODBCDSNDlg
        Dim dPalette As DataPalette
        Dim ODBCdp As ODBCDataPalette = Nothing
        ' Nothing happens unless the DSN dialog returns OK.
        If dlg.ShowDialog = DialogResult.OK Then
            ' Each existing ODBC palette triggers its own question; any No ends the method, and
            ' after all Yes answers the last one seen is the one replaced.
            For Each dp As DataPalette In m_form.DataPalettes
                If TypeOf dp Is ODBCDataPalette Then
                    Dim currODBC As ODBCDataPalette = DirectCast(dp, ODBCDataPalette)
                    If MFDMsgBox(rm.GetString("Replace_ODBC_DataPalette_Question"), MsgBoxStyle.YesNo Or _
                                 MsgBoxStyle.Question, rm.GetString("Replace_DataPalette")) = MsgBoxResult.Yes Then
                        ODBCdp = currODBC
                    Else
                        Exit Sub
                    End If
                End If
            Next
            ' If reading the structure returns Nothing, no palette is replaced or added and no
            ' window is shown.
            dPalette = ODBC.ReadODBCStructure(dlg.DSN, dlg.Username, dlg.Password)
            If dPalette IsNot Nothing Then
                If ODBCdp IsNot Nothing Then
                    RemoveDataPalette(ODBCdp, False)
                End If
                m_form.DataPalettes.Add(dPalette)

                Dim pdlg As New DataPaletteDlg
                _DataPaletteWindows.Add(pdlg)

                pdlg.Form = m_form
                pdlg.DataPalette = dPalette
                pdlg.FormView = Me
                AddHandler pdlg.FormClosed, AddressOf DataPaletteClosed
                pdlg.Show(Me)

            End If
        End If
    End Sub

    Public Sub UpdateDataPaletteWindows()
        For Each d As DataPaletteDlg In _DataPaletteWindows
            ' Refreshes the tree in each palette window that is still open.
            d.UpdateTree()
        Next
    End Sub

#End Region

#Region " DataPalettes Menu "

    Private Sub DataPaletteClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        ' The sender is the closing dialog; removing it keeps the list limited to open windows.
        If _DataPaletteWindows.Contains(DirectCast(sender, DataPaletteDlg)) Then
            _DataPaletteWindows.Remove(DirectCast(sender, DataPaletteDlg))
        End If
    End Sub

    Private Sub HandleDataPaletteMenu(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CheckForBrokenGroup()
        Dim mbi As MenuButtonItem = CType(sender, MenuButtonItem)
        ' Menu items without a Tag are ignored; a schema palette opens the instance tree editor
        ' instead of a palette window.
        If mbi.Tag Is Nothing Then Return
        ' Open the data palette if they click it
        If TypeOf mbi.Tag Is XSDDataPalette Then
            EditXMLSchema()
        Else
            Dim dp As DataPalette = CType(mbi.Tag, DataPalette)
            Dim pdlg As New DataPaletteDlg
            _DataPaletteWindows.Add(pdlg)

            pdlg.Form = m_form
            pdlg.DataPalette = dp
            pdlg.FormView = Me
            AddHandler pdlg.FormClosed, AddressOf DataPaletteClosed
            pdlg.Show(Me)

        End If
    End Sub

    Private Sub RemoveDataPalette(ByVal dp As DataPalette, ByVal showQuestion As Boolean)
        ' The question is asked only when showQuestion is True; the replace paths pass False so
        ' they skip it.
        If (showQuestion AndAlso _
             MFDMsgBox(rm.GetString("Remove_Data_Palette_Question"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
             rm.GetString("Remove_Data_Palette")) = MsgBoxResult.No) Then Exit Sub
        ' Close the datapalette given and remove it from the form
        Dim tdpd() As DataPaletteDlg
        ' The windows are copied to an array first because each Close raises FormClosed, and
        ' DataPaletteClosed then removes the window from _DataPaletteWindows, which would break a
        ' For Each over the list itself. Every open palette window is closed, not only the one for
        ' dp. With no windows, ReDim to -1 gives an empty array.
        ReDim tdpd(_DataPaletteWindows.Count - 1)
        Dim n As Integer
        For Each d As DataPaletteDlg In _DataPaletteWindows
            tdpd(n) = d
            n += 1
        Next
        For Each d As DataPaletteDlg In tdpd
            d.Close()
        Next
        ' The attachment is removed only if an attachment with that ID is still on the form.
        If dp.AttachmentID <> "" Then
            Dim found As Boolean = False
            For Each att As MFAttachmentData In m_form.AttachmentData
                If att.ID = dp.AttachmentID Then found = True
            Next
            If found Then
                m_form.RemoveAttachmentData(dp.AttachmentID)
            End If
        End If
        If dp.DataPathID <> "" Then
            Dim dpath As MFDatapath = Nothing
            ' If more than one datapath has the ID, the last match is the one removed.
            For Each path As MFDatapath In m_form.Datapaths
                If path.ID = dp.DataPathID Then dpath = path
            Next
            If dpath IsNot Nothing Then m_form.Datapaths.Remove(dpath)
        End If

        m_form.DataPalettes.Remove(dp)
        ' Removing a schema palette also drops the form's XML tree, after which EditXMLSchema
        ' returns at once.
        If TypeOf dp Is XSDDataPalette Then
            m_form.XMLTree = Nothing
        End If
    End Sub

    Private Sub HandleRemovePalette(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CheckForBrokenGroup()
        Dim mbi As MenuButtonItem = CType(sender, MenuButtonItem)
        ' The menu item's Tag is cast straight to DataPalette, and removal asks the user to
        ' confirm first.
        Dim dp As DataPalette = CType(mbi.Tag, DataPalette)
        RemoveDataPalette(dp, True)
    End Sub

#End Region

End Class
