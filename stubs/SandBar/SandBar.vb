' Stand-in for TD.SandBar (Divelements menus, toolbars and status bar), which can't be had here.
' Bars derive from the WinForms ToolStrip family; each item wraps a ToolStripItem.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace TD.SandBar

    Public Class SandBarManager
        Inherits Component
        Public Property OwnerForm As Form
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
    End Class

    ' A docking edge of the form; its bars are laid out in rows.
    Public Class ToolBarContainer
        Inherits ToolStripPanel
        Public Property Guid As System.Guid
        Public Property Manager As SandBarManager
    End Class

    Public Class MenuPopupEventArgs
        Inherits EventArgs
    End Class

    Public Class ToolBarItemEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As ToolbarItemBase
        Public Sub New(item As ToolbarItemBase)
            Me.Item = item
        End Sub
    End Class

    ' Items of a bar or menu; keeps the strip's ToolStripItems (with group separators) in step.
    Public Class ToolbarItemCollection
        Inherits Collection(Of ToolbarItemBase)
        Private ReadOnly _target As ToolStripItemCollection
        Friend ReadOnly Owner As Object

        Friend Sub New(target As ToolStripItemCollection, owner As Object)
            _target = target
            Me.Owner = owner
        End Sub

        Public Sub AddRange(items As ToolbarItemBase())
            For Each x In items
                Add(x)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As ToolbarItemBase)
            If item.Coll IsNot Nothing Then
                If item.Coll Is Me Then index -= If(IndexOf(item) < index, 1, 0)
                item.Coll.Remove(item)
            End If
            MyBase.InsertItem(index, item)
            item.Coll = Me
            Sync()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As ToolbarItemBase)
            RemoveAt(index)
            Insert(index, item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Coll = Nothing
            MyBase.RemoveItem(index)
            Sync()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each x In Me
                x.Coll = Nothing
            Next
            MyBase.ClearItems()
            Sync()
        End Sub

        ' A separator goes before a visible BeginGroup item that follows another visible item.
        Friend Sub Sync()
            Dim want As New List(Of ToolStripItem)
            Dim seen As Boolean = False
            For Each x In Me
                If x.Item Is Nothing Then Continue For
                If x.BeginGroup AndAlso seen AndAlso x.Item.Available Then want.Add(x.Sep)
                want.Add(x.Item)
                seen = seen OrElse x.Item.Available
            Next
            If want.SequenceEqual(_target.Cast(Of ToolStripItem)()) Then Return
            _target.Clear()
            _target.AddRange(want.ToArray())
        End Sub
    End Class

    Public MustInherit Class ToolbarItemBase
        Friend ReadOnly Item As ToolStripItem
        Friend Coll As ToolbarItemCollection
        Private _sep As ToolStripSeparator
        Private _begin As Boolean
        Public Property Tag As Object

        Protected Sub New(item As ToolStripItem)
            Me.Item = item
            If item IsNot Nothing Then item.Tag = Me
        End Sub

        Friend ReadOnly Property Sep As ToolStripSeparator
            Get
                If _sep Is Nothing Then _sep = New ToolStripSeparator()
                Return _sep
            End Get
        End Property

        ' The image list of the bar this item sits in (dropdowns don't inherit it).
        Friend Function FindImageList() As ImageList
            If Coll Is Nothing Then Return Nothing
            If TypeOf Coll.Owner Is ToolStrip Then Return DirectCast(Coll.Owner, ToolStrip).ImageList
            Return DirectCast(Coll.Owner, ToolbarItemBase).FindImageList()
        End Function

        Public Property BeginGroup As Boolean
            Get
                Return _begin
            End Get
            Set(value As Boolean)
                _begin = value
                If Coll IsNot Nothing Then Coll.Sync()
            End Set
        End Property

        Public Property Text As String
            Get
                Return Item.Text
            End Get
            Set(value As String)
                Item.Text = value
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return Item.Enabled
            End Get
            Set(value As Boolean)
                Item.Enabled = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return Item.Available
            End Get
            Set(value As Boolean)
                Item.Available = value
                If Coll IsNot Nothing Then Coll.Sync()
            End Set
        End Property

        Public Property ToolTipText As String
            Get
                Return Item.ToolTipText
            End Get
            Set(value As String)
                Item.ToolTipText = value
            End Set
        End Property

        Public Property Image As Image
            Get
                Return Item.Image
            End Get
            Set(value As Image)
                Item.Image = value
            End Set
        End Property

        Public Property ImageIndex As Integer
            Get
                Return Item.ImageIndex
            End Get
            Set(value As Integer)
                Item.ImageIndex = value
            End Set
        End Property
    End Class

    ' A menu item that counts as a submenu while someone listens to BeforePopup, so that an
    ' empty submenu filled at popup time can open.
    Friend Class SbMenuItem
        Inherits ToolStripMenuItem
        Public Overrides ReadOnly Property HasDropDownItems As Boolean
            Get
                Dim w = TryCast(Tag, MenuButtonItem)
                Return MyBase.HasDropDownItems OrElse (w IsNot Nothing AndAlso w.HasPopupHandler)
            End Get
        End Property
    End Class

    Public Class MenuButtonItem
        Inherits ToolbarItemBase
        Public Event Activate As EventHandler
        Public Event BeforePopup(sender As Object, e As MenuPopupEventArgs)
        Public ReadOnly Property Items As ToolbarItemCollection

        Public Sub New()
            Me.New("")
        End Sub

        Public Sub New(text As String)
            MyBase.New(New SbMenuItem())
            Me.Text = text
            Items = New ToolbarItemCollection(Mi.DropDownItems, Me)
            AddHandler Mi.Click, AddressOf OnItemClick
            AddHandler Mi.DropDownOpening, AddressOf OnOpening
        End Sub

        Public Sub New(text As String, handler As EventHandler)
            Me.New(text)
            AddHandler Me.Activate, handler
        End Sub

        Private ReadOnly Property Mi As ToolStripMenuItem
            Get
                Return DirectCast(Item, ToolStripMenuItem)
            End Get
        End Property

        Friend ReadOnly Property HasPopupHandler As Boolean
            Get
                Return BeforePopupEvent IsNot Nothing
            End Get
        End Property

        Private Sub OnItemClick(sender As Object, e As EventArgs)
            If Items.Count = 0 Then RaiseEvent Activate(Me, e)
        End Sub

        Private Sub OnOpening(sender As Object, e As EventArgs)
            RaiseEvent BeforePopup(Me, New MenuPopupEventArgs())
            Mi.DropDown.ImageList = FindImageList()
        End Sub

        Public Property Checked As Boolean
            Get
                Return Mi.Checked
            End Get
            Set(value As Boolean)
                Mi.Checked = value
            End Set
        End Property

        Public Property Shortcut As Shortcut
            Get
                Return CType(Mi.ShortcutKeys, Shortcut)
            End Get
            Set(value As Shortcut)
                Mi.ShortcutKeys = CType(value, Keys)
            End Set
        End Property
    End Class

    ' A top-level menu of a MenuBar.
    Public Class MenuBarItem
        Inherits MenuButtonItem
    End Class

    ' A popup menu kept in a MenuBar; it shows no item in the bar itself.
    Public Class ContextMenuBarItem
        Inherits ToolbarItemBase
        Friend ReadOnly Menu As New ContextMenuStrip()
        Public ReadOnly Property Items As ToolbarItemCollection

        Public Sub New()
            MyBase.New(Nothing)
            Items = New ToolbarItemCollection(Menu.Items, Me)
            AddHandler Menu.Opening, Sub() Menu.ImageList = FindImageList()
        End Sub

        Public Shadows Property Enabled As Boolean
            Get
                Return Menu.Enabled
            End Get
            Set(value As Boolean)
                Menu.Enabled = value
            End Set
        End Property

        Public Sub Show(control As Control, position As Point)
            Menu.Show(control, position)
        End Sub
    End Class

    Public Class ButtonItem
        Inherits ToolbarItemBase
        Public Sub New()
            MyBase.New(New ToolStripButton())
            AddHandler Item.Click, AddressOf OnClick
        End Sub

        Private Sub OnClick(sender As Object, e As EventArgs)
            Dim bar = If(Coll Is Nothing, Nothing, TryCast(Coll.Owner, ToolBar))
            If bar IsNot Nothing Then bar.OnButtonClick(Me)
        End Sub

        Public Property Checked As Boolean
            Get
                Return DirectCast(Item, ToolStripButton).Checked
            End Get
            Set(value As Boolean)
                DirectCast(Item, ToolStripButton).Checked = value
            End Set
        End Property
    End Class

    ' An item hosting a control; the size properties set the host's size.
    Public Class ControlContainerItem
        Inherits ToolbarItemBase
        Public Sub New(control As Control)
            Me.New(New ToolStripControlHost(control))
        End Sub

        Protected Sub New(host As ToolStripControlHost)
            MyBase.New(host)
        End Sub

        Private ReadOnly Property Host As ToolStripControlHost
            Get
                Return DirectCast(Item, ToolStripControlHost)
            End Get
        End Property

        Public ReadOnly Property ContainedControl As Control
            Get
                Return Host.Control
            End Get
        End Property

        Public Property ControlText As String
            Get
                Return Host.Control.Text
            End Get
            Set(value As String)
                Host.Control.Text = value
            End Set
        End Property

        Public Property ControlHeight As Integer
            Get
                Return Host.Height
            End Get
            Set(value As Integer)
                Host.AutoSize = False
                Host.Height = value
            End Set
        End Property

        Public Property MinimumControlWidth As Integer
            Get
                Return Host.Width
            End Get
            Set(value As Integer)
                Host.AutoSize = False
                Host.Width = value
            End Set
        End Property

        Public Function Clone() As ToolbarItemBase
            Return CreateClonedItem()
        End Function

        Protected Overridable Function CreateClonedItem() As ToolbarItemBase
            Return New ControlContainerItem(CType(Activator.CreateInstance(ContainedControl.GetType()), Control))
        End Function
    End Class

    Public Class ComboBoxItem
        Inherits ControlContainerItem
        Public Sub New()
            MyBase.New(New ToolStripComboBox())
        End Sub

        Private ReadOnly Property Cb As ToolStripComboBox
            Get
                Return DirectCast(Item, ToolStripComboBox)
            End Get
        End Property

        Public ReadOnly Property ComboBox As ComboBox
            Get
                Return Cb.ComboBox
            End Get
        End Property

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return Cb.Items
            End Get
        End Property

        Public Property DropDownStyle As ComboBoxStyle
            Get
                Return Cb.DropDownStyle
            End Get
            Set(value As ComboBoxStyle)
                Cb.DropDownStyle = value
            End Set
        End Property

        Protected Overrides Function CreateClonedItem() As ToolbarItemBase
            Dim c As New ComboBoxItem()
            c.DropDownStyle = DropDownStyle
            c.Items.AddRange(Items.Cast(Of Object)().ToArray())
            Return c
        End Function
    End Class

    Public Class StatusBarItem
        Inherits ToolbarItemBase
        Public Sub New()
            MyBase.New(New ToolStripStatusLabel())
        End Sub

        Public Property Stretch As Boolean
            Get
                Return DirectCast(Item, ToolStripStatusLabel).Spring
            End Get
            Set(value As Boolean)
                DirectCast(Item, ToolStripStatusLabel).Spring = value
            End Set
        End Property
    End Class

    Public Class MenuBar
        Inherits MenuStrip
        Public Property Guid As System.Guid
        Public Property OwnerForm As Form
        Public Property Tearable As Boolean
        Public Shadows ReadOnly Property Items As ToolbarItemCollection

        Public Sub New()
            MyBase.New()
            Items = New ToolbarItemCollection(MyBase.Items, Me)
        End Sub

        Public Property Movable As Boolean
            Get
                Return GripStyle = ToolStripGripStyle.Visible
            End Get
            Set(value As Boolean)
                GripStyle = If(value, ToolStripGripStyle.Visible, ToolStripGripStyle.Hidden)
            End Set
        End Property

        ' The control then shows the menu on right-click (and takes its shortcuts while focused).
        Public Sub SetSandBarMenu(control As Control, menu As ContextMenuBarItem)
            control.ContextMenuStrip = If(menu Is Nothing, Nothing, menu.Menu)
        End Sub
    End Class

    Public Class ToolBar
        Inherits ToolStrip
        Public Property Guid As System.Guid
        Public Property Tearable As Boolean
        Public Property AddRemoveButtonsVisible As Boolean
        Public Property DrawActionsButton As Boolean
        ''' <summary>
        ''' DockLine and DockOffset are only stored in this stub, so they don't place the bar among
        ''' its container's rows, unlike SandBar, where they give the row a docked bar sits on and
        ''' its offset along that row.
        ''' </summary>
        Public Property DockLine As Integer
        Public Property DockOffset As Integer
        Public Shadows ReadOnly Property Items As ToolbarItemCollection
        Public Event ButtonClick(sender As Object, e As ToolBarItemEventArgs)

        Public Sub New()
            MyBase.New()
            Items = New ToolbarItemCollection(MyBase.Items, Me)
        End Sub

        Public Property Movable As Boolean
            Get
                Return GripStyle = ToolStripGripStyle.Visible
            End Get
            Set(value As Boolean)
                GripStyle = If(value, ToolStripGripStyle.Visible, ToolStripGripStyle.Hidden)
            End Set
        End Property

        Friend Sub OnButtonClick(b As ButtonItem)
            RaiseEvent ButtonClick(Me, New ToolBarItemEventArgs(b))
        End Sub
    End Class

    Public Class StatusBar
        Inherits StatusStrip
        Public Property Guid As System.Guid
        Public Property OwnerForm As Form
        Public Shadows ReadOnly Property Items As ToolbarItemCollection

        Public Sub New()
            MyBase.New()
            Items = New ToolbarItemCollection(MyBase.Items, Me)
        End Sub
    End Class

End Namespace
