' Provides a dialog that shows an XML instance tree in a TreeView and lets the user shape it
' before a form is built from it. Each tree node's Tag holds its XMLInstanceElement, and each
' node's font, colour and icon follow that element's Active flag and kind. A right-click selects a
' node on MouseDown, and MouseUp then builds a context menu whose items add, remove or switch
' instances or change the control type, editing the model and the matching nodes together. The
' same form also edits a DataPalette's auto-export settings. OK hands the tree to the MFForm, and
' Build Form first turns it into form controls and a schema script.
#Region "Imports"
Imports System.IO

#End Region


Public Class FrmInstanceTree


#Region "Declarations and Properties"

    ''' <summary>
    ''' Bold and regular copies of the TreeView font, made by InitializeFonts; UpdateNode uses them
    ''' to show active and inactive elements.
    ''' </summary>
    Private _xInactiveFont As System.Drawing.Font
    Private _xActiveFont As System.Drawing.Font
    ''' <summary>
    ''' These four are set only by the four-argument constructor. The parameterless one leaves them
    ''' Nothing, yet OK and Build Form use them.
    ''' </summary>
    Private _xInstanceTree As XMLInstanceTree
    Private _xForm As MFForm
    Private _xsfb As XMLSchemaFormBuilder
    Private _xfv As FormView
    ''' <summary>
    ''' Non-passive control types whose Priority is not above this value are left off the context
    ''' menu; passive ones are listed whatever their priority.
    ''' </summary>
    Private _fPriorityCutoff As Single = 35.0

    ''' <summary>
    ''' The setter needs a non-Nothing value because it reads Name at once. Setting the checkbox,
    ''' radio buttons and filename box here raises their change handlers, which write the same
    ''' values back to the palette.
    ''' </summary>
    Public Property DataPalette() As DataPalette
        Get
            Return _DataPalette
        End Get
        Set(ByVal Value As DataPalette)
            _DataPalette = Value
            Me.Text = _DataPalette.Name
            If TypeOf _DataPalette Is XSDDataPalette Then
                Me.cbAutoExport.Visible = True
                Me.cbAutoExport.Enabled = True
                Me.cbAutoExport.Checked = _DataPalette.AutoExport

                Me.pnlScope.Visible = True
                Me.pnlScope.Enabled = False
                Me.rbClient.Visible = True
                Me.rbServer.Visible = True
                Me.rbClient.Enabled = False
                Me.rbServer.Enabled = False

                If _DataPalette.Scope = MFBusinessRule.ScopeType.Client Then
                    Me.rbClient.Checked = True
                Else
                    Me.rbServer.Checked = True
                End If

                Me.tbFilename.Text = _DataPalette.ExportFilename
            Else
                Me.cbAutoExport.Visible = False

                Me.lblFilename.Visible = False
                Me.tbFilename.Visible = False
                Me.btnBrowseDirs.Visible = False

                Me.pnlScope.Visible = False
                Me.rbClient.Visible = False
                Me.rbServer.Visible = False
            End If
            ' Runs for both kinds of palette, so AutoExport is rewritten from the checkbox even
            ' when the checkbox is hidden.
            UpdateAutoExportFields()
        End Set
    End Property
    Private _DataPalette As DataPalette

#End Region


#Region "Data Palette Helper Functions"

    ''' <summary>
    ''' Greys out the export filename, browse button and scope options while auto-export is off, and
    ''' stores the checkbox state on the palette.
    ''' </summary>
    Private Sub UpdateAutoExportFields()
        Me.lblFilename.Enabled = Me.cbAutoExport.Checked
        Me.tbFilename.Enabled = Me.cbAutoExport.Checked
        Me.pnlScope.Enabled = Me.cbAutoExport.Checked
        Me.rbClient.Enabled = Me.cbAutoExport.Checked
        Me.rbServer.Enabled = Me.cbAutoExport.Checked
        Me.btnBrowseDirs.Enabled = Me.cbAutoExport.Checked
        _DataPalette.AutoExport = Me.cbAutoExport.Checked
    End Sub

    Private Sub cbAutoExport_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbAutoExport.CheckedChanged
        UpdateAutoExportFields()
    End Sub

    Private Sub tbFilename_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbFilename.TextChanged
        _DataPalette.ExportFilename = Me.tbFilename.Text
    End Sub

    ''' <summary>
    ''' Keeps any file name already typed and swaps in the chosen folder. For example, "out.xml"
    ''' becomes the selected folder joined with "out.xml", and "data\out.xml" keeps "out.xml" under
    ''' the new folder. An empty box receives the bare folder path.
    ''' </summary>
    Private Sub btnBrowseDirs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseDirs.Click

        ' show the FolderBrowserDialog
        If Not Me.tbFilename.Text = "" Then
            ' Opens the dialog at the folder of the current file name.
            Me.FolderBrowserDialog1.SelectedPath = Path.GetDirectoryName(Me.tbFilename.Text)
        End If
        Dim xResult As DialogResult = FolderBrowserDialog1.ShowDialog
        If (xResult = DialogResult.OK) Then
            ' get the selected path
            If Not Me.tbFilename.Text = "" Then
                If Path.GetDirectoryName(Me.tbFilename.Text) = "" Then
                    Me.tbFilename.Text = Path.Combine(Me.FolderBrowserDialog1.SelectedPath, Me.tbFilename.Text)
                Else
                    Me.tbFilename.Text = Path.Combine(Me.FolderBrowserDialog1.SelectedPath, Path.GetFileName(Me.tbFilename.Text))
                End If
            Else
                Me.tbFilename.Text = Me.FolderBrowserDialog1.SelectedPath
            End If
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires on the button being cleared, so the scope is written only by the
    ''' button that becomes checked.
    ''' </summary>
    Private Sub rbClient_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbClient.CheckedChanged
        If Me.rbClient.Checked Then
            _DataPalette.Scope = MFBusinessRule.ScopeType.Client
        End If
    End Sub

    Private Sub rbServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbServer.CheckedChanged
        If Me.rbServer.Checked Then
            _DataPalette.Scope = MFBusinessRule.ScopeType.Server
        End If
    End Sub

#End Region

#Region "GUI and Tree Utility Functions"

    ''' <summary>
    ''' Maps a control type to an icon index in the tree's image list. Active elements get 2 to 8,
    ''' and inactive ones get the same index plus 10. An unrecognised control type falls through to
    ''' 1.
    ''' </summary>
    Private Function GetFormControlImageIndex(ByVal xctp As ControlTypePriority, ByVal xie As XMLInstanceElement) As Integer
        GetFormControlImageIndex = 1
        Select Case xctp.ControlType
            Case "MFCTextGroup"
                If xie.Active Then
                    GetFormControlImageIndex = 2
                Else
                    GetFormControlImageIndex = 12
                End If
            Case "MFCheckboxGroup"
                If xie.Active Then
                    GetFormControlImageIndex = 3
                Else
                    GetFormControlImageIndex = 13
                End If
            Case "MFPicklist"
                If xie.Active Then
                    GetFormControlImageIndex = 4
                Else
                    GetFormControlImageIndex = 14
                End If
            Case "MFInkEdit"
                If xie.Active Then
                    GetFormControlImageIndex = 5
                Else
                    GetFormControlImageIndex = 15
                End If
            Case "MFFreeform"
                If xie.Active Then
                    GetFormControlImageIndex = 6
                Else
                    GetFormControlImageIndex = 16
                End If
            Case "MFHidden"
                If xie.Active Then
                    GetFormControlImageIndex = 7
                Else
                    GetFormControlImageIndex = 17
                End If
            Case "MFStatic"
                If xie.Active Then
                    GetFormControlImageIndex = 8
                Else
                    GetFormControlImageIndex = 18
                End If
        End Select
    End Function

    ''' <summary>
    ''' Picks an icon by element kind in a fixed order: simple, union, choice, sequence, all, then
    ''' anything else. An element that is both a union and a choice therefore gets the union icon.
    ''' Pairs run 9/19 for union, 1/11 for choice, 20/21 for sequence, 22/23 for all and 0/10
    ''' otherwise.
    ''' </summary>
    Private Function GetFormControlImageIndex(ByVal xie As XMLInstanceElement) As Integer
        GetFormControlImageIndex = 1
        If xie.Simple Then
            Try
                ' Reading SelectedControlType can throw ArgumentOutOfRangeException; it is logged
                ' and the icon stays at 1.
                Dim xctp As ControlTypePriority = xie.SelectedControlType
                GetFormControlImageIndex = GetFormControlImageIndex(xctp, xie)
            Catch ex As ArgumentOutOfRangeException
                Utils.DumpException(ex)
            End Try
        ElseIf xie.IsUnion Then
            If xie.Active Then
                GetFormControlImageIndex = 9
            Else
                GetFormControlImageIndex = 19
            End If
        ElseIf xie.IsChoice Then
            If xie.Active Then
                GetFormControlImageIndex = 1
            Else
                GetFormControlImageIndex = 11
            End If
        ElseIf xie.IsSequence Then
            If xie.Active Then
                GetFormControlImageIndex = 20
            Else
                GetFormControlImageIndex = 21
            End If
        ElseIf xie.IsAll Then
            If xie.Active Then
                GetFormControlImageIndex = 22
            Else
                GetFormControlImageIndex = 23
            End If
        Else
            If xie.Active Then
                GetFormControlImageIndex = 0
            Else
                GetFormControlImageIndex = 10
            End If
        End If
    End Function

    ''' <summary>
    ''' Must run before any node is loaded, because UpdateNode assigns these fonts to every node.
    ''' </summary>
    Private Sub InitializeFonts()
        _xActiveFont = New Font(Me.TVInstance.Font, FontStyle.Bold)
        _xInactiveFont = New Font(Me.TVInstance.Font, FontStyle.Regular)
    End Sub

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Sub New(ByVal xit As XMLInstanceTree, ByVal xform As MFForm, ByVal xsfb As XMLSchemaFormBuilder, ByVal xfv As FormView)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitializeFonts()
        _xInstanceTree = xit
        LoadTree(xit.Root)
        _xForm = xform
        _xsfb = xsfb
        _xfv = xfv
    End Sub

    ''' <summary>
    ''' Refreshes a node and its whole subtree, reading each child's element from its Tag instead of
    ''' from the model.
    ''' </summary>
    Private Sub RUpdateNode(ByVal xnode As TreeNode, ByVal xie As XMLInstanceElement)
        UpdateNode(xnode, xie)
        Dim tnChild As TreeNode
        For Each tnChild In xnode.Nodes
            RUpdateNode(tnChild, tnChild.Tag)
        Next
    End Sub

    ''' <summary>
    ''' Styles one node from its element: bold with normal text colour when active, regular and grey
    ''' when inactive. It sets the icon for both the normal and the selected state.
    ''' </summary>
    Private Sub UpdateNode(ByVal xnode As TreeNode, ByVal xie As XMLInstanceElement)
        If xie.Active Then
            xnode.NodeFont = _xActiveFont
            xnode.ForeColor = System.Drawing.SystemColors.ControlText
        Else
            xnode.NodeFont = _xInactiveFont
            xnode.ForeColor = System.Drawing.SystemColors.GrayText
        End If
        xnode.ImageIndex = GetFormControlImageIndex(xie)
        xnode.SelectedImageIndex = xnode.ImageIndex
    End Sub

    ''' <summary>
    ''' Expects a tree with no nodes yet, since it expands Nodes(0) as the root. It opens the root
    ''' and its direct children only. BeginUpdate and EndUpdate keep the view from redrawing at
    ''' every insert.
    ''' </summary>
    Private Sub LoadTree(ByVal xie As XMLInstanceElement)

        TVInstance.BeginUpdate()
        RLoadTree(Nothing, xie)
        TVInstance.Nodes(0).Expand()
        Dim tnChild As TreeNode
        For Each tnChild In TVInstance.Nodes(0).Nodes
            tnChild.Expand()
        Next
        TVInstance.Nodes(0).EnsureVisible()
        TVInstance.EndUpdate()

    End Sub

    ''' <summary>
    ''' Builds a node for the element and, by recursion, for all its descendants. An nIndex of -1
    ''' appends the node. Any other value inserts it at that position, which AddChildTreeNode uses
    ''' to slot a new instance in among existing siblings. Descendants are always appended below the
    ''' new node.
    ''' </summary>
    Private Sub RLoadTree(ByVal xnode As TreeNode, ByVal xie As XMLInstanceElement, Optional ByVal nIndex As Integer = -1)
        Dim TVNNode As New TreeNode
        Dim xieChild As XMLInstanceElement

        TVNNode.Text = xie.Name
        TVNNode.ImageIndex = GetFormControlImageIndex(xie)
        TVNNode.SelectedImageIndex = TVNNode.ImageIndex
        TVNNode.Tag = xie

        UpdateNode(TVNNode, xie)
        If nIndex = -1 Then
            If xnode Is Nothing Then
                TVInstance.Nodes.Add(TVNNode)
            Else
                xnode.Nodes.Add(TVNNode)
            End If
        Else
            If xnode Is Nothing Then
                TVInstance.Nodes.Insert(nIndex, TVNNode)
            Else
                xnode.Nodes.Insert(nIndex, TVNNode)
            End If
        End If

        For Each xieChild In xie.Children
            RLoadTree(TVNNode, xieChild)
        Next

    End Sub

    ''' <summary>
    ''' Brings the child nodes of xnode in line with the element's Children, inserting a subtree
    ''' wherever position i is missing or holds a different element. Each insert shifts later nodes
    ''' down, so the walk stays aligned. Example: children A, A2, B with nodes A, B gives a match at
    ''' 0, then A2 inserted at 1, then a match for B at 2. Nodes are only added, never removed.
    ''' </summary>
    Private Sub AddChildTreeNode(ByVal xnode As TreeNode)

        Me.TVInstance.BeginUpdate()

        Dim xie, xieChild As XMLInstanceElement
        Dim tnChild As TreeNode
        xie = xnode.Tag
        Dim i As Integer = 0
        For Each xieChild In xie.Children
            If i > xnode.Nodes.Count - 1 Then
                RLoadTree(xnode, xieChild, i)
            Else
                tnChild = xnode.Nodes(i)
                If Not (tnChild.Tag Is xieChild) Then
                    RLoadTree(xnode, xieChild, i)
                End If
            End If
            i += 1
        Next
        Me.TVInstance.EndUpdate()

    End Sub

    ''' <summary>
    ''' A right-click first selects the node under the pointer. MouseUp and the menu handlers all
    ''' act on SelectedNode, so this must happen before the menu is built.
    ''' </summary>
    Private Sub TVInstance_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TVInstance.MouseDown
        If Not e.Button = MouseButtons.Right Then Exit Sub

        Dim tnSelected As TreeNode
        tnSelected = Me.TVInstance.GetNodeAt(e.X, e.Y)

        If tnSelected IsNot Nothing Then
            Me.TVInstance.SelectedNode = tnSelected
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the context menu for xie under xieParent. The first item is the element name.
    ''' Nothing else is offered when the parent is inactive. Later items are grouped, and
    ''' bMakeGroupBegin puts a separator before the first item of each group.
    ''' </summary>
    Private Sub BuildContextMenu(ByVal xie As XMLInstanceElement, ByVal xieParent As XMLInstanceElement)
        Dim bMakeGroupBegin As Boolean

        CMBIElementAction.Items.Clear()

        Dim MBI As TD.SandBar.MenuButtonItem = New TD.SandBar.MenuButtonItem(xie.Name)
        CMBIElementAction.Items.Add(MBI)

        If Not xieParent.Active Then Exit Sub
        bMakeGroupBegin = True
        If xieParent.IsChoice Then
            ' In a union, more than one child may be active. Remove is offered only while another
            ' child stays active, and Add reactivates an inactive child.
            If xieParent.IsUnion Then
                If xie.Active Then
                    If xieParent.CountActiveChildren > 1 Then
                        MBI = New TD.SandBar.MenuButtonItem
                        MBI.BeginGroup = bMakeGroupBegin
                        bMakeGroupBegin = False
                        MBI.Text = rm.GetString("Remove_instance")
                        AddHandler MBI.Activate, AddressOf RemoveInstance
                        CMBIElementAction.Items.Add(MBI)
                    End If
                Else
                    MBI = New TD.SandBar.MenuButtonItem
                    MBI.BeginGroup = bMakeGroupBegin
                    bMakeGroupBegin = False
                    MBI.Text = rm.GetString("Add_instance")
                    AddHandler MBI.Activate, AddressOf AddInstance
                    CMBIElementAction.Items.Add(MBI)
                End If
            Else
                ' In a plain choice only one branch is active, so an inactive branch offers just a
                ' switch.
                If Not xie.Active Then
                    MBI = New TD.SandBar.MenuButtonItem
                    MBI.BeginGroup = bMakeGroupBegin
                    bMakeGroupBegin = False
                    MBI.Text = rm.GetString("Switch_choice")
                    AddHandler MBI.Activate, AddressOf SwitchChoice
                    CMBIElementAction.Items.Add(MBI)
                End If
            End If
        Else

            ' For repeated elements, the count of active siblings with the same ID is compared
            ' with the occurrence limits.
            Dim nElemcount As Integer = xieParent.CountActiveChildrenByName(xie.ID)
            Dim nInstanceNumber As Integer = xieParent.GetInstanceNumber(xie)
            bMakeGroupBegin = True
            ' Add shows while the count is below MaxOccurs. For example, with MaxOccurs 3 and two
            ' active instances, Add is offered.
            If xie.MaxOccurs >= 1 And nElemcount < xie.MaxOccurs Then
                If nElemcount < xie.MaxOccurs Then   ' make decision
                    MBI = New TD.SandBar.MenuButtonItem
                    MBI.BeginGroup = bMakeGroupBegin
                    bMakeGroupBegin = False
                    MBI.Text = rm.GetString("Add_instance")
                    AddHandler MBI.Activate, AddressOf AddInstance
                    CMBIElementAction.Items.Add(MBI)
                End If
            End If
            ' Remove shows only on the instance whose number equals count minus one, and only
            ' above MinOccurs. With MinOccurs 1 and three active instances numbered 0 to 2, only
            ' instance 2 gets Remove.
            If nElemcount > xie.MinOccurs And nInstanceNumber = nElemcount - 1 Then
                MBI = New TD.SandBar.MenuButtonItem
                MBI.BeginGroup = bMakeGroupBegin
                bMakeGroupBegin = False
                MBI.Text = rm.GetString("Remove_instance")
                AddHandler MBI.Activate, AddressOf RemoveInstance
                CMBIElementAction.Items.Add(MBI)
            End If
        End If
        bMakeGroupBegin = True
        ' Lists non-passive control types above the cutoff as "name (priority)". CInt rounds the
        ' priority, so 40.6 shows as 41.
        For Each xctp As ControlTypePriority In xie.ControlTypePriorities()
            If Not xctp.Passive And xctp.Priority > _fPriorityCutoff Then
                MBI = New TD.SandBar.MenuButtonItem
                MBI.BeginGroup = bMakeGroupBegin
                bMakeGroupBegin = False
                MBI.Text = rm.GetString(xctp.ControlType) & " (" & CStr(CInt(xctp.Priority)) & ")"
                MBI.ImageIndex = GetFormControlImageIndex(xctp, xie)
                ' ChangeControlType reads the chosen ControlTypePriority back from this Tag.
                MBI.Tag = xctp
                Dim tnSelected As TreeNode
                tnSelected = Me.TVInstance.SelectedNode
                Dim xieSelected As XMLInstanceElement
                xieSelected = CType(tnSelected.Tag, XMLInstanceElement)
                ' Control types are listed but disabled while the selected element is inactive.
                If Not xieSelected.Active Then
                    MBI.Enabled = False
                End If
                AddHandler MBI.Activate, AddressOf ChangeControlType
                CMBIElementAction.Items.Add(MBI)
            End If
        Next
        bMakeGroupBegin = True
        ' A second group lists every passive control type, with no priority cutoff.
        For Each xctp As ControlTypePriority In xie.ControlTypePriorities()
            If xctp.Passive Then
                MBI = New TD.SandBar.MenuButtonItem
                MBI.BeginGroup = bMakeGroupBegin
                bMakeGroupBegin = False
                MBI.Text = rm.GetString(xctp.ControlType) & " (" & CStr(CInt(xctp.Priority)) & ")"
                MBI.ImageIndex = GetFormControlImageIndex(xctp, xie)

                MBI.Tag = xctp
                Dim tnSelected2 As TreeNode
                tnSelected2 = Me.TVInstance.SelectedNode
                Dim xieSelected2 As XMLInstanceElement
                xieSelected2 = CType(tnSelected2.Tag, XMLInstanceElement)
                If Not xieSelected2.Active Then
                    MBI.Enabled = False
                End If
                AddHandler MBI.Activate, AddressOf ChangeControlType
                CMBIElementAction.Items.Add(MBI)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The root node has no parent element, so it never gets a context menu.
    ''' </summary>
    Private Sub TVInstance_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TVInstance.MouseUp
        If Not e.Button = MouseButtons.Right Then Exit Sub

        Dim tnSelected As TreeNode = TVInstance.SelectedNode
        If tnSelected Is Nothing Then Exit Sub

        Dim xieSelected As XMLInstanceElement = tnSelected.Tag
        Dim xieParent As XMLInstanceElement
        If tnSelected.Parent IsNot Nothing Then
            xieParent = tnSelected.Parent.Tag
        Else
            Exit Sub
        End If

        BuildContextMenu(xieSelected, xieParent)
        CMBIElementAction.Show(TVInstance, TVInstance.PointToClient(Windows.Forms.Cursor.Position))
    End Sub

    ''' <summary>
    ''' Activates the selected branch and deactivates every sibling under the same parent, then
    ''' refreshes each sibling's subtree. Despite its name, xieChoiceParent holds the selected
    ''' element, not the parent.
    ''' </summary>
    Public Sub SwitchChoice(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tnSelected As TreeNode
        tnSelected = Me.TVInstance.SelectedNode
        If tnSelected Is Nothing Then Exit Sub

        Dim tnChoiceParent As TreeNode = tnSelected.Parent
        Dim xieChoiceParent As XMLInstanceElement = tnSelected.Tag
        Dim tnChild As TreeNode
        Dim xieChild As XMLInstanceElement

        Me.TVInstance.BeginUpdate()
        For Each tnChild In tnChoiceParent.Nodes
            xieChild = tnChild.Tag
            If xieChild Is xieChoiceParent Then
                _xInstanceTree.RSetActive(xieChild, True)
            Else
                _xInstanceTree.RSetActive(xieChild, False)
            End If
            RUpdateNode(tnChild, xieChild)
        Next
        Me.TVInstance.EndUpdate()
    End Sub

    ''' <summary>
    ''' Reactivates an inactive instance in place. Otherwise it deep-copies the selected element as
    ''' a new sibling, inserts it after the last instance with the same ID, and adds the matching
    ''' tree nodes.
    ''' </summary>
    Public Sub AddInstance(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tnSelected As TreeNode
        tnSelected = Me.TVInstance.SelectedNode
        If tnSelected Is Nothing Then Exit Sub

        If tnSelected.Parent Is Nothing Then Exit Sub

        Dim xieSelected As XMLInstanceElement = tnSelected.Tag
        Dim xieParent As XMLInstanceElement = tnSelected.Parent.Tag

        If Not xieSelected.Active Then
            _xInstanceTree.RSetActive(xieSelected, True)
            Me.TVInstance.BeginUpdate()
            RUpdateNode(tnSelected, xieSelected)
            Me.TVInstance.EndUpdate()
        Else

            ' Copies the selected element under xieParent.
            Dim xieNewChild As XMLInstanceElement = _xInstanceTree.DeepCopy(xieParent, xieSelected, xieParent)
            Dim xieOldChild As XMLInstanceElement = xieParent.GetLastInstance(xieSelected.ID)
            Dim xieChild As XMLInstanceElement = xieOldChild
            Dim sSeqNum As String = ""

            ' Walks down the last-child chain of the last existing instance. Each descendant whose
            ' XPath, up to its last "/", matches the new copy's gives the four characters after
            ' its last "<". The deepest such match wins.
            While (xieChild.Children.Count > 0)
                xieChild = xieChild.Children.Item(xieChild.Children.Count - 1)
                If xieChild.XPath.Substring(0, xieChild.XPath.LastIndexOf("/")) = _
                    xieNewChild.XPath.Substring(0, xieNewChild.XPath.LastIndexOf("/")) Then
                    sSeqNum = xieChild.XPath.Substring(xieChild.XPath.LastIndexOf("<") + 1, 4)
                End If
            End While
            Dim nBaseSeqNum As Integer = 0
            ' Those four characters must parse as an integer. With no match the base stays 0, and
            ' FixSeqNum renumbers the copy's paths from the old instance's XPath and this base.
            If sSeqNum <> "" Then nBaseSeqNum = Convert.ToInt32(sSeqNum)  ' determine this by finding the first instance of a matching child instance
            xieNewChild.FixSeqNum(xieOldChild.XPath, nBaseSeqNum)
            Dim nIndex As Integer = xieParent.Children.IndexOf(xieOldChild)
            xieParent.Children.Insert(nIndex + 1, xieNewChild)
            ' The model is changed first; AddChildTreeNode then inserts the node for the copy at
            ' the same index.
            AddChildTreeNode(tnSelected.Parent)
        End If
    End Sub

    ''' <summary>
    ''' In a union, or when this is the last active instance of its ID, the element is only
    ''' deactivated so it stays in the tree. Otherwise it is deleted from both the model and the
    ''' TreeView.
    ''' </summary>
    Public Sub RemoveInstance(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tnSelected As TreeNode
        tnSelected = Me.TVInstance.SelectedNode
        If tnSelected Is Nothing Then Exit Sub
        If tnSelected.Parent Is Nothing Then Exit Sub

        Dim xieSelected As XMLInstanceElement = tnSelected.Tag
        Dim xieParent As XMLInstanceElement = tnSelected.Parent.Tag

        If xieParent.IsUnion Then
            _xInstanceTree.RSetActive(xieSelected, False)
            Me.TVInstance.BeginUpdate()
            RUpdateNode(tnSelected, xieSelected)
            Me.TVInstance.EndUpdate()
        Else
            If xieParent.CountActiveChildrenByName(xieSelected.ID) = 1 Then
                _xInstanceTree.RSetActive(xieSelected, False)
                Me.TVInstance.BeginUpdate()
                RUpdateNode(tnSelected, xieSelected)
                Me.TVInstance.EndUpdate()
            Else
                xieParent.Children.Remove(xieSelected)
                tnSelected.Parent.Nodes.Remove(tnSelected)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records the chosen control type on the element and updates only this node's icon; the font
    ''' and colour stay as they are.
    ''' </summary>
    Private Sub ChangeControlType(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim tnSelected As TreeNode
        tnSelected = Me.TVInstance.SelectedNode
        If tnSelected Is Nothing Then Exit Sub

        Dim xieSelected As XMLInstanceElement = tnSelected.Tag
        Dim xctp As ControlTypePriority = CType(sender, TD.SandBar.MenuButtonItem).Tag
        xieSelected.SelectedControlType = xctp

        tnSelected.ImageIndex = GetFormControlImageIndex(xctp, xieSelected)
        tnSelected.SelectedImageIndex = tnSelected.ImageIndex
    End Sub

#End Region

    ''' <summary>
    ''' Hands the edited instance tree and its root name to the form and closes the dialog with OK.
    ''' </summary>
    Private Sub CommitSchema()
        _xForm.XMLTree = _xInstanceTree
        _xForm.XMLRootElement = _xInstanceTree.Root.Name
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        CommitSchema()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BtnBuildForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBuildForm.Click
        ' A lock blocks the build only if one of the three checked flags is set, and the first set
        ' flag picks the message. A lock with none of them set lets the build go on.
        If _xForm.FormLock.IsLocked Then
            Dim sMsg As String = String.Empty
            If _xForm.FormLock.PageAddNewLocked Then
                sMsg = rm.GetString("FrmLock_AddNewPagesLocked")
            ElseIf _xForm.FormLock.PageEditCurrentLocked Then
                sMsg = rm.GetString("FrmLock_CurrentFormPageIsLocked")
            ElseIf _xForm.FormLock.FieldAddNewFieldsLocked Then
                sMsg = rm.GetString("FrmLock_AddNewControlsLocked")
            End If
            If sMsg <> String.Empty Then
                sMsg &= vbCr & rm.GetString("FrmLock_ImportingFromXSD")
                MFDMsgBox(sMsg, MsgBoxStyle.Exclamation)
                Exit Sub
            End If
        End If

        Dim sScript As String
        ' Rendering is switched off while the form builder creates controls from the tree and the
        ' schema script is generated, then switched back on before committing.
        _xfv.EnableRendering = False
        _xsfb.CreateTree(_xInstanceTree)
        Dim xScript As New XMLSchemaScriptGenerator()

        sScript = xScript.GenerateSchemaScript(_xInstanceTree, _xForm)
        _xForm.Script.SchemaScript = sScript
        _xfv.EnableRendering = True
        CommitSchema()

    End Sub

    ''' <summary>
    ''' Shows the selected element's properties in the grid. It clears the grid when there is no
    ''' selection or the node has no element.
    ''' </summary>
    Private Sub TVInstance_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TVInstance.AfterSelect

        Dim xtnSelected As TreeNode
        xtnSelected = Me.TVInstance.SelectedNode
        If xtnSelected Is Nothing Then
            Me.PropertyGrid1.SelectedObject = Nothing
            Exit Sub
        End If
        Dim xieSelected As XMLInstanceElement = xtnSelected.Tag
        If xieSelected Is Nothing Then
            Me.PropertyGrid1.SelectedObject = Nothing
            Exit Sub
        End If
        Me.PropertyGrid1.SelectedObject = xieSelected

    End Sub
End Class
