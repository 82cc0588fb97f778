' Shows a data palette as a tree of pages, items and sub items. The user can change the control
' type of items that are not yet on the form and can edit the palette's auto-export settings. The
' owner assigns DataPalette, and FormView for navigation, before the dialog loads, because Load
' builds the tree from that palette through LoadTree. Icons come from GetImageIndex and are offset
' by DisableImage for items linked to a form control; after a type change, HandleContextMenu
' refreshes them through UpdateTree and UpdateNode. The export controls write straight back into
' the palette as they change, and the dialog size is kept through RegMgr between FormClosing and
' Load.
Imports System.IO

Public Class DataPaletteDlg
    ''' <summary>
    ''' Distance in the image list between an item's icon and the icon used once the item is linked
    ''' to a form control (a nonzero FormControlID).
    ''' </summary>
    Const DisableImage As Integer = 10
    ''' <summary>
    ''' Setting this configures the whole dialog for the palette type, so it has to happen before
    ''' Load calls LoadTree.
    ''' </summary>
    Public Property DataPalette As DataPalette
        Get
            Return _DataPalette
        End Get
        Set(value As DataPalette)
            _DataPalette = value
            Me.Text = _DataPalette.Name

            If TypeOf _DataPalette Is XFDDataPalette Then
                ' The tree is shortened by 90 pixels relative to its current height, which leaves
                ' room for the export controls below it.
                tvDataPalette.Size = New Size(tvDataPalette.Width, tvDataPalette.Height - 90)
                cbAutoExport.Visible = True
                cbAutoExport.Enabled = True
                ' Assigning Checked raises cbAutoExport_CheckedChanged, and assigning
                ' tbFilename.Text raises tbFilename_TextChanged; both write the same values back
                ' into the palette.
                cbAutoExport.Checked = _DataPalette.AutoExport
                pnlScope.Visible = True
                ' These disabled states are provisional, because UpdateAutoExportFields at the end
                ' of the setter re-enables the scope controls whenever auto-export is checked.
                pnlScope.Enabled = False
                rbClient.Visible = True
                rbServer.Visible = True
                rbClient.Enabled = False
                rbServer.Enabled = False
                ' Scope 0 selects the client button and any other value selects the server button,
                ' matching the 0 and 1 written by the radio button handlers.
                If _DataPalette.Scope = 0 Then
                    rbClient.Checked = True
                Else
                    rbServer.Checked = True
                End If
                tbFilename.Text = _DataPalette.ExportFilename
            ElseIf TypeOf _DataPalette Is CDISCDataPalette Then
                tvDataPalette.Size = New Size(tvDataPalette.Width, tvDataPalette.Height - 90)
                cbAutoExport.Visible = True
                cbAutoExport.Enabled = True
                cbAutoExport.Checked = _DataPalette.AutoExport
                pnlScope.Visible = True
                pnlScope.Enabled = False
                rbClient.Visible = True
                rbServer.Visible = True
                rbClient.Enabled = False
                rbServer.Enabled = False
                If _DataPalette.Scope = 0 Then
                    rbClient.Checked = True
                Else
                    rbServer.Checked = True
                End If
                tbFilename.Text = _DataPalette.ExportFilename
            Else
                cbAutoExport.Visible = False
                lblFilename.Visible = False
                tbFilename.Visible = False
                btnBrowseDirs.Visible = False
                pnlScope.Visible = False
                rbClient.Visible = False
                rbServer.Visible = False
            End If
            ' This runs for every palette type, so the check box state is also copied into
            ' AutoExport for palettes whose check box is hidden.
            UpdateAutoExportFields()
        End Set
    End Property
    Private _DataPalette As DataPalette

    Public Property Form As MFForm
        Get
            Return _Form
        End Get
        Set(value As MFForm)
            _Form = value
        End Set
    End Property
    Private _Form As MFForm

    Public Property FormView As FormView
        Get
            Return _FormView
        End Get
        Set(value As FormView)
            _FormView = value
        End Set
    End Property
    Private _FormView As FormView

    ''' <summary>
    ''' Maps the chosen control type to an icon, and an unknown type falls back to 0, the index also
    ''' used for page nodes. For example, an MFPicklist item gives 3, or 13 once it has a
    ''' FormControlID.
    ''' </summary>
    Private Function GetImageIndex(dpItem As DataPaletteItem) As Integer
        Dim nImageIndex As Integer = 0
        If dpItem.TypeChosen.ControlType = "MFCTextGroup" Then
            nImageIndex = 1
        ElseIf dpItem.TypeChosen.ControlType = "MFCheckboxGroup" Then
            nImageIndex = 2
        ElseIf dpItem.TypeChosen.ControlType = "MFFreeform" Then
            nImageIndex = 5
        ElseIf dpItem.TypeChosen.ControlType = "MFInkEdit" Then
            nImageIndex = 4
        ElseIf dpItem.TypeChosen.ControlType = "MFHidden" Then
            nImageIndex = 6
        ElseIf dpItem.TypeChosen.ControlType = "MFPicklist" Then
            nImageIndex = 3
        ElseIf dpItem.TypeChosen.ControlType = "MFHotspot" Then
            nImageIndex = 8
        ElseIf dpItem.TypeChosen.ControlType = "MFImageAnnotation" Then
            nImageIndex = 9
        ElseIf dpItem.TypeChosen.ControlType = "MFBarcode" Then
            ' MFBarcode starts at the offset itself, so a linked barcode item gets 20.
            nImageIndex = disableImage
        End If

        If dpItem.FormControlID <> 0 Then
            nImageIndex += disableImage
        End If

        Return nImageIndex

    End Function

    ''' <summary>
    ''' Recomputes the icon of one item node and then recurses into its children, passing this
    ''' item's FormControlID as their parentControlID.
    ''' </summary>
    Public Sub UpdateNode(node As TreeNode, Optional parentControlID As Integer = 0)
        Dim dpItem As DataPaletteItem = CType(node.Tag, DataPaletteItem)
        Dim imageIndex As Integer = GetImageIndex(dpItem)
        ' A sub item placed with its parent shares its ID and has the offset already.
        If parentControlID <> 0 AndAlso dpItem.FormControlID = 0 Then
            imageIndex += disableImage
        End If

        node.ImageIndex = imageIndex
        node.SelectedImageIndex = imageIndex

        Dim subNode As TreeNode
        ' Each child is checked against this item's ID. An unlinked Picklist sub item under a
        ' linked parent therefore gets 3 + 10 = 13.
        For Each subNode In node.Nodes
            UpdateNode(subNode, dpItem.formControlID)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the tree from scratch with pages at the root, their items below, and each item's
    ''' SubItems one level further down. Each node's Tag holds its DataPalettePage or
    ''' DataPaletteItem, which the event handlers rely on.
    ''' </summary>
    Public Sub LoadTree()
        ' BeginUpdate and EndUpdate suspend redrawing while all nodes are replaced.
        tvDataPalette.BeginUpdate()
        tvDataPalette.Nodes.Clear()

        Dim page As DataPalettePage
        For Each page In _DataPalette.Pages
            Dim pageNode As New TreeNode(page.Name)
            pageNode.ImageIndex = 0
            pageNode.SelectedImageIndex = 0
            pageNode.Tag = page
            tvDataPalette.Nodes.Add(pageNode)
            Dim dpItem As DataPaletteItem
            For Each dpItem In page.Items

                Dim itemNode As New TreeNode(dpItem.Name)
                itemNode.Tag = dpItem
                Dim nImageIndex As Integer = GetImageIndex(dpItem)
                itemNode.ImageIndex = nImageIndex
                itemNode.SelectedImageIndex = nImageIndex

                ' CDISC palettes label item nodes with the item's Label instead of its Name; sub
                ' items always show Name.
                If TypeOf _DataPalette Is CDISCDataPalette Then
                    itemNode.Text = dpItem.Label
                End If

                pageNode.Nodes.Add(itemNode)
                Dim dpSubItem As DataPaletteItem
                For Each dpSubItem In dpItem.SubItems
                    Dim subNode As New TreeNode(dpSubItem.Name)
                    subNode.Tag = dpSubItem
                    nImageIndex = GetImageIndex(dpSubItem)
                    ' This applies the same rule as UpdateNode, so the icons drawn here agree with
                    ' those UpdateTree produces later.
                    If dpItem.FormControlID <> 0 AndAlso dpSubItem.FormControlID = 0 Then
                        nImageIndex += DisableImage
                    End If
                    subNode.ImageIndex = nImageIndex
                    subNode.SelectedImageIndex = nImageIndex
                    itemNode.Nodes.Add(subNode)
                Next

            Next
        Next

        tvDataPalette.EndUpdate()

    End Sub

    Private Sub RestoreSize()
        ' These are the registry values that DataPaletteDlg_FormClosing writes.
        Dim height As Integer = RegMgr.ReadDwordValue("DataPaletteDialog_Height", "")
        Dim width As Integer = RegMgr.ReadDwordValue("DataPaletteDialog_Width", "")

        ' Nothing is stored before the first close; the designed size stands then.
        If height > 0 AndAlso width > 0 Then Me.Size = New Size(width, height)
    End Sub

    Private Sub DataPaletteDlg_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop


    End Sub

    Private Sub DataPaletteDlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The tree is built here, once, from the palette assigned before the dialog was shown.
        LoadTree()
        RestoreSize()
    End Sub

    ''' <summary>
    ''' Only item nodes with FormControlID 0 can be dragged, and pages are excluded by the type
    ''' check. The drag data is the TreeNode itself, offered with the Move effect.
    ''' </summary>
    Private Sub tvDataPalette_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles tvDataPalette.ItemDrag
        Dim node As TreeNode = CType(e.Item, TreeNode)
        If node.Tag IsNot Nothing Then
            If TypeOf node.Tag Is DataPaletteItem Then
                Dim dpItem As DataPaletteItem = CType(node.Tag, DataPaletteItem)
                If dpItem.FormControlID = 0 Then
                    Me.DoDragDrop(e.Item, DragDropEffects.Move)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the icons of existing nodes without rebuilding the tree. For each item under each
    ''' page, UpdateNode does the work and recurses into the sub items.
    ''' </summary>
    Public Sub UpdateTree()
        tvDataPalette.BeginUpdate()
        'First, the pages
        Dim node As TreeNode
        For Each node In tvDataPalette.Nodes
            Dim subNode As TreeNode
            For Each subNode In node.Nodes
                UpdateNode(subNode)
                Dim subSubnode As TreeNode
                For Each subSubnode In subNode.Nodes
                    UpdateNode(subNode)

                Next
            Next
        Next
        tvDataPalette.EndUpdate()
    End Sub
    Private Sub DataPaletteDlg_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The outer size of the form is stored, and RestoreSize applies it on the next Load.
        RegMgr.WriteDwordValue("DataPaletteDialog_Height", Me.Height, "")
        RegMgr.WriteDwordValue("DataPaletteDialog_Width", Me.Width, "")
    End Sub

    ''' <summary>
    ''' Recognizes the choice by comparing the menu text with the same resource strings
    ''' BuildContextMenu used, so those strings must stay identical in both methods.
    ''' Reset_To_Default copies the suggested type back.
    ''' </summary>
    Private Sub HandleContextMenu(sender As Object, e As EventArgs)
        Dim menuItem As TD.SandBar.MenuButtonItem = CType(sender, TD.SandBar.MenuButtonItem)
        Dim dpItem As DataPaletteItem = CType(menuItem.Tag, DataPaletteItem)
        If menuItem.Text = rm.GetString("Text_Field") Then
            dpItem.TypeChosen.ControlType = "MFCTextGroup"
        ElseIf menuItem.Text = rm.GetString("Freeform") Then
            dpItem.TypeChosen.ControlType = "MFFreeform"
        ElseIf menuItem.Text = rm.GetString("Ink_Edit") Then
            dpItem.TypeChosen.ControlType = "MFInkEdit"
        ElseIf menuItem.Text = rm.GetString("Hidden") Then
            dpItem.TypeChosen.ControlType = "MFHidden"
        ElseIf menuItem.Text = rm.GetString("Picklist") Then
            dpItem.TypeChosen.ControlType = "MFPicklist"
        ElseIf menuItem.Text = rm.GetString("Checkbox_Group") Then
            dpItem.TypeChosen.ControlType = "MFCheckboxGroup"
        ElseIf menuItem.Text = rm.GetString("Hotspot") Then
            dpItem.TypeChosen.ControlType = "MFHotspot"
        ElseIf menuItem.Text = rm.GetString("Image_Annotation") Then
            dpItem.TypeChosen.ControlType = "MFImageAnnotation"
        ElseIf menuItem.Text = rm.GetString("Reset_To_Default") Then
            dpItem.TypeChosen.ControlType = dpItem.TypeSuggestion.ControlType
        End If
        Dim subItem As DataPaletteItem
        ' Sub items always follow their parent's chosen type, even when no menu text matched.
        For Each subItem In dpItem.SubItems
            subItem.TypeChosen.ControlType = dpItem.TypeChosen.ControlType
        Next

        ' Only icons change here, so UpdateTree is enough and no rebuild is needed.
        UpdateTree()
    End Sub

    ''' <summary>
    ''' Returns False for sub items, so no menu is shown. A linked item gets only its disabled name
    ''' as a header and still returns True. An unlinked item also gets Reset and the type
    ''' alternatives that fit it.
    ''' </summary>
    Private Function BuildContextMenu(dpItem As DataPaletteItem) As Boolean
        Dim retVal As Boolean
        ' The menu is rebuilt on every right click, and each new item gets its own Activate
        ' handler.
        CMFields.Items.Clear()
        If dpItem.SubItem Then
            retVal = False
        Else
            Dim menuItem As New TD.SandBar.MenuButtonItem(dpItem.Name)
            menuItem.Enabled = False
            CMFields.Items.Add(menuItem)
            ' The integer converts to Boolean, so any nonzero FormControlID takes this branch.
            If dpItem.FormControlID Then
                retVal = True
            Else
                menuItem = New TD.SandBar.MenuButtonItem(rm.GetString("Reset_To_Default"))
                menuItem.BeginGroup = True
                menuItem.Tag = dpItem
                ' Menu image indices mirror those of GetImageIndex, for example 1 for a text field
                ' and 5 for freeform, while 16 marks Reset.
                menuItem.ImageIndex = 16
                AddHandler menuItem.Activate, AddressOf HandleContextMenu
                CMFields.Items.Add(menuItem)
                ' The first two branches key on the suggested type and the rest on the chosen
                ' type. A text-group suggestion therefore offers text field, freeform, ink edit
                ' and hidden.
                If dpItem.TypeSuggestion.ControlType = "MFCTextGroup" Then
                    menuItem = New TD.SandBar.MenuButtonItem(rm.GetString("Text_Field"))
                    menuItem.BeginGroup = True
                    menuItem.Tag = dpItem
                    menuItem.ImageIndex = 1
                    AddHandler menuItem.Activate, AddressOf HandleContextMenu
                    CMFields.Items.Add(menuItem)

                    menuItem = New TD.SandBar.MenuButtonItem(rm.GetString("Freeform"))
                    menuItem.Tag = dpItem
                    menuItem.ImageIndex = 5
                    AddHandler menuItem.Activate, AddressOf HandleContextMenu
                    CMFields.Items.Add(menuItem)

                    menuItem = New TD.SandBar.MenuButtonItem(rm.GetString("Ink_Edit"))
                    menuItem.Tag = dpItem
                    menuItem.ImageIndex = 4
                    AddHandler menuItem.Activate, AddressOf HandleContextMenu
                    CMFields.Items.Add(menuItem)

                    menuItem = New TD.SandBar.MenuButtonItem(rm.GetString("Hidden"))
                    menuItem.Tag = dpItem
                    menuItem.ImageIndex = 6
                    AddHandler menuItem.Activate, AddressOf HandleContextMenu
                    CMFields.Items.Add(menuItem)
                ElseIf dpItem.TypeSuggestion.ControlType = "MFCheckboxGroup" Then
                    menuItem = New TD.SandBar.MenuButtonItem(rm.GetString("Checkbox_Group"))
                    menuItem.BeginGroup = True
                    menuItem.Tag = dpItem
                    menuItem.ImageIndex = 2
                    AddHandler menuItem.Activate, AddressOf HandleContextMenu
                    CMFields.Items.Add(menuItem)
                ElseIf dpItem.TypeChosen.ControlType = "MFPicklist" Then
                    menuItem = New TD.SandBar.MenuButtonItem(rm.GetString("Picklist"))
                    menuItem.Tag = dpItem
                    menuItem.ImageIndex = 3
                    AddHandler menuItem.Activate, AddressOf HandleContextMenu
                    CMFields.Items.Add(menuItem)

                ElseIf dpItem.TypeChosen.ControlType = "MFHotspot" Then
                    menuItem = New TD.SandBar.MenuButtonItem(rm.GetString("Hotspot"))
                    menuItem.Tag = dpItem
                    menuItem.ImageIndex = 8
                    AddHandler menuItem.Activate, AddressOf HandleContextMenu
                    CMFields.Items.Add(menuItem)

                ElseIf dpItem.TypeChosen.ControlType = "MFFreeform" Then
                    menuItem = New TD.SandBar.MenuButtonItem(rm.GetString("Freeform"))
                    menuItem.Tag = dpItem
                    menuItem.ImageIndex = 5
                    AddHandler menuItem.Activate, AddressOf HandleContextMenu
                    CMFields.Items.Add(menuItem)

                    menuItem = New TD.SandBar.MenuButtonItem(rm.GetString("Image_Annotation"))
                    menuItem.Tag = dpItem
                    menuItem.ImageIndex = 9
                    AddHandler menuItem.Activate, AddressOf HandleContextMenu
                    CMFields.Items.Add(menuItem)

                End If
                retVal = True
            End If
        End If
        Return retVal
    End Function
    ''' <summary>
    ''' The menu is built for SelectedNode; tvDataPalette_NodeMouseClick is what moves the selection
    ''' onto a right-clicked node.
    ''' </summary>
    Private Sub tvDataPalette_MouseUp(sender As Object, e As MouseEventArgs) Handles tvDataPalette.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim node As TreeNode = tvDataPalette.SelectedNode
            If node IsNot Nothing Then
                If node.Tag IsNot Nothing Then
                    If TypeOf node.Tag Is DataPaletteItem Then

                        Dim dpItem As DataPaletteItem = CType(node.Tag, DataPaletteItem)
                        If BuildContextMenu(dpItem) Then
                            ' The cursor position is converted to tree coordinates so the menu
                            ' opens where the click happened.
                            CMFields.Show(tvDataPalette, tvDataPalette.PointToClient(Windows.Forms.Cursor.Position))
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub tvDataPalette_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvDataPalette.AfterSelect
        If e.Node.Tag IsNot Nothing Then
            If TypeOf e.Node.Tag Is DataPaletteItem Then
                Dim dpItem As DataPaletteItem = CType(e.Node.Tag, DataPaletteItem)
                ' Selecting a linked item moves the form view to its field, so FormView must be
                ' assigned before such an item can be selected.
                If dpItem.FormControlID <> 0 Then
                    _FormView.GotoFieldByIFieldID(dpItem.FormControlID)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables every export control only while auto-export is checked and stores that state in the
    ''' palette.
    ''' </summary>
    Private Sub UpdateAutoExportFields()
        lblFilename.Enabled = cbAutoExport.Checked
        tbFilename.Enabled = cbAutoExport.Checked
        pnlScope.Enabled = cbAutoExport.Checked
        rbClient.Enabled = cbAutoExport.Checked
        rbServer.Enabled = cbAutoExport.Checked
        btnBrowseDirs.Enabled = cbAutoExport.Checked
        _DataPalette.AutoExport = cbAutoExport.Checked
    End Sub
    Private Sub cbAutoExport_CheckedChanged(sender As Object, e As EventArgs) Handles cbAutoExport.CheckedChanged
        UpdateAutoExportFields()
    End Sub

    Private Sub tbFilename_TextChanged(sender As Object, e As EventArgs) Handles tbFilename.TextChanged
        _DataPalette.ExportFilename = tbFilename.Text
    End Sub

    Private Sub btnBrowseDirs_Click(sender As Object, e As EventArgs) Handles btnBrowseDirs.Click
        If tbFilename.Text <> "" Then
            ' The browser starts in the folder part of the current entry. For a bare file name,
            ' that part is empty.
            FolderBrowserDialog1.SelectedPath = Path.GetDirectoryName(tbFilename.Text)
        End If

        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            If tbFilename.Text <> "" Then
                ' For example, with the folder D:\exp, the entry "data.xml" becomes
                ' D:\exp\data.xml, and "C:\out\data.xml" becomes D:\exp\data.xml by keeping the
                ' file name under the new folder. An empty box gets the folder alone.
                If Path.GetDirectoryName(tbFilename.Text) = "" Then
                    tbFilename.Text = Path.Combine(FolderBrowserDialog1.SelectedPath, tbFilename.Text)
                Else
                    tbFilename.Text = Path.Combine(FolderBrowserDialog1.SelectedPath, Path.GetFileName(tbFilename.Text))
                End If
            Else
                tbFilename.Text = FolderBrowserDialog1.SelectedPath
            End If
        End If
    End Sub

    Private Sub rbClient_CheckedChanged(sender As Object, e As EventArgs) Handles rbClient.CheckedChanged
        ' CheckedChanged fires for both buttons when the choice switches, so only the button that
        ' became checked writes Scope.
        If rbClient.Checked Then
            _DataPalette.Scope = 0
        End If
    End Sub

    Private Sub rbServer_CheckedChanged(sender As Object, e As EventArgs) Handles rbServer.CheckedChanged
        If rbServer.Checked Then
            _DataPalette.Scope = 1
        End If
    End Sub
    Private Sub DataPaletteDlg_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter

    End Sub

    Private Sub DataPaletteDlg_MouseClick(sender As Object, e As MouseEventArgs) Handles MyBase.MouseClick

    End Sub

    Private Sub tvDataPalette_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles tvDataPalette.NodeMouseClick
        ' Right clicks do not select nodes by themselves, so the node under the click is made
        ' current for the context menu.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            tvDataPalette.SelectedNode = e.Node
        End If

    End Sub
End Class
