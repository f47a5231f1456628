' Stand-in for the DevExpress WinForms bars and ribbon (DevExpress.XtraBars, DevExpress.XtraBars.Ribbon),
' a commercial suite not available here. Written from the calls in src/. The ribbon shows as a menu strip:
' each visible page is a top-level menu, each visible group an entry in it whose submenu holds the group's
' linked items, each a menu entry whose click raises the item's ItemClick (the same path as
' BarItem.PerformClick). A drop-down that would run past the screen goes on in a last entry.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace DevExpress.XtraBars
Public Enum BarItemVisibility
    Always
    Never
    OnlyInCustomizing
End Enum

Public Class ItemClickEventArgs
    Inherits EventArgs
    Public ReadOnly Property Item As BarItem
    Public Sub New(item As BarItem)
        Me.Item = item
    End Sub
End Class

Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

' A collection that tells its owner of every insertion and removal.
Public Class StandInCollection(Of T)
    Inherits Collection(Of T)
    Private ReadOnly attach As Action(Of T, Boolean)
    Friend Sub New(attach As Action(Of T, Boolean))
        Me.attach = attach
    End Sub
    Protected Overrides Sub InsertItem(index As Integer, item As T)
        MyBase.InsertItem(index, item) : attach(item, True)
    End Sub
    Protected Overrides Sub SetItem(index As Integer, item As T)
        Dim old = Me(index) : MyBase.SetItem(index, item) : attach(old, False) : attach(item, True)
    End Sub
    Protected Overrides Sub RemoveItem(index As Integer)
        Dim old = Me(index) : MyBase.RemoveItem(index) : attach(old, False)
    End Sub
    Protected Overrides Sub ClearItems()
        Dim old = Items.ToList() : MyBase.ClearItems()
        For Each x In old : attach(x, False) : Next
    End Sub
End Class

Public Class BarItemLink
    Public ReadOnly Property Item As BarItem
    Friend Sub New(item As BarItem)
        Me.Item = item
    End Sub
End Class

Public Class BarItemLinkCollection
    Inherits StandInCollection(Of BarItemLink)
    Friend Sub New(changed As Action)
        MyBase.New(Sub(l, a) changed())
    End Sub
    Public Overloads Function Add(item As BarItem) As BarItemLink
        Dim l As New BarItemLink(item) : Add(l) : Return l
    End Function
    Public Overloads Sub Remove(item As BarItem)
        For i = Count - 1 To 0 Step -1
            If Me(i).Item Is item Then RemoveAt(i)
        Next
    End Sub
End Class

Public Class BarItem
    Inherits Component
    Private _caption As String = "", _vis As BarItemVisibility, _enabled As Boolean = True
    ' Menu or status entries now showing this item, kept in step with Caption, Visibility, Enabled.
    Protected ReadOnly Views As New List(Of ToolStripItem)
    Public Property Name As String = ""
    Public Event ItemClick As ItemClickEventHandler

    Public Property Caption As String
        Get
            Return _caption
        End Get
        Set(value As String)
            _caption = If(value, "") : SyncAll()
        End Set
    End Property
    Public Property Visibility As BarItemVisibility
        Get
            Return _vis
        End Get
        Set(value As BarItemVisibility)
            _vis = value : SyncAll()
        End Set
    End Property
    Public Property Enabled As Boolean
        Get
            Return _enabled
        End Get
        Set(value As Boolean)
            _enabled = value : SyncAll()
        End Set
    End Property

    Public Sub PerformClick()
        RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me))
    End Sub

    Private Sub SyncAll()
        For Each v In Views : Sync(v) : Next
    End Sub
    Private Sub Sync(v As ToolStripItem)
        v.Text = _caption : v.Available = _vis = BarItemVisibility.Always : v.Enabled = _enabled
    End Sub

    Friend Overridable Function CreateView(status As Boolean) As ToolStripItem
        Dim v As ToolStripItem = If(status, CType(New ToolStripStatusLabel(), ToolStripItem), New ToolStripMenuItem())
        v.Name = Name
        AddHandler v.Click, Sub() If _enabled Then PerformClick()
        AddHandler v.Disposed, Sub() Views.Remove(v)
        Views.Add(v) : Sync(v)
        Return v
    End Function

    Friend Shared Sub ClearViews(items As ToolStripItemCollection)
        Dim old = items.Cast(Of ToolStripItem)().ToList() : items.Clear()
        For Each i In old
            Dim m = TryCast(i, ToolStripMenuItem)
            If m IsNot Nothing AndAlso m.HasDropDownItems Then ClearViews(m.DropDownItems)
            i.Dispose()
        Next
    End Sub
End Class

Public Class BarButtonItem
    Inherits BarItem
End Class

Public Class BarStaticItem
    Inherits BarItem
End Class

' A menu of its own: its linked items show as a submenu.
Public Class BarSubItem
    Inherits BarItem
    Public ReadOnly Property ItemLinks As BarItemLinkCollection
    Public Sub New()
        ItemLinks = New BarItemLinkCollection(Sub() Views.ForEach(AddressOf Fill))
    End Sub
    Friend Overrides Function CreateView(status As Boolean) As ToolStripItem
        Dim v = MyBase.CreateView(status) : Fill(v) : Return v
    End Function
    Private Sub Fill(v As ToolStripItem)
        Dim m = TryCast(v, ToolStripMenuItem)
        If m Is Nothing Then Return
        ClearViews(m.DropDownItems)
        For Each l In ItemLinks : m.DropDownItems.Add(l.Item.CreateView(False)) : Next
    End Sub
End Class

Public Class BarManager
    Inherits Component
    ' Kept as a setting only: the menu strip stand-in has no separate F10 handling to switch off.
    Public Property UseF10KeyForMenu As Boolean = True
End Class
End Namespace

Namespace DevExpress.XtraBars.Ribbon
Public Class RibbonPageGroup
    Inherits Component
    Private _text As String = "", _visible As Boolean = True
    Friend Page As RibbonPage
    Public Property Name As String = ""
    Public ReadOnly Property ItemLinks As BarItemLinkCollection
    Public Sub New()
        ItemLinks = New BarItemLinkCollection(AddressOf Changed)
    End Sub
    Public Sub New(text As String)
        Me.New() : _text = text
    End Sub
    Public Property Text As String
        Get
            Return _text
        End Get
        Set(value As String)
            _text = If(value, "") : Changed()
        End Set
    End Property
    Public Property Visible As Boolean
        Get
            Return _visible
        End Get
        Set(value As Boolean)
            _visible = value : Changed()
        End Set
    End Property
    Private Sub Changed()
        If Page IsNot Nothing Then Page.Changed()
    End Sub
End Class

Public Class RibbonPage
    Inherits Component
    Private _text As String = "", _visible As Boolean = True
    Friend Ribbon As RibbonControl
    Public Property Name As String = ""
    Public ReadOnly Property Groups As StandInCollection(Of RibbonPageGroup)
    Public Sub New()
        Groups = New StandInCollection(Of RibbonPageGroup)(Sub(g, added)
                                                                If added Then g.Page = Me Else If g.Page Is Me Then g.Page = Nothing
                                                                Changed()
                                                            End Sub)
    End Sub
    Public Sub New(text As String)
        Me.New() : _text = text
    End Sub
    Public Property Text As String
        Get
            Return _text
        End Get
        Set(value As String)
            _text = If(value, "") : Ribbon?.Rebuild()
        End Set
    End Property
    Public Property Visible As Boolean
        Get
            Return _visible
        End Get
        Set(value As Boolean)
            _visible = value : Ribbon?.Rebuild()
        End Set
    End Property
    Friend Sub Changed()
        If Ribbon IsNot Nothing Then Ribbon.RebuildPage(Me)
    End Sub
End Class

' The menu is rebuilt on every change of pages, groups or links (only the page concerned; between
' BeginInit and EndInit only once, at EndInit); item captions and visibility update in place.
Public Class RibbonControl
    Inherits MenuStrip
    Implements ISupportInitialize
    Private _initializing As Boolean
    Public ReadOnly Property Manager As New BarManager()
    Public ReadOnly Property Pages As StandInCollection(Of RibbonPage)
    Public Sub New()
        Pages = New StandInCollection(Of RibbonPage)(Sub(p, added)
                                                          If added Then p.Ribbon = Me Else If p.Ribbon Is Me Then p.Ribbon = Nothing
                                                          Rebuild()
                                                      End Sub)
    End Sub
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        _initializing = True
    End Sub
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        _initializing = False : Rebuild()
    End Sub
    Public Sub Rebuild()
        If _initializing Then Return
        SuspendLayout()
        BarItem.ClearViews(Items)
        For Each p In Pages.Where(Function(x) x.Visible)
            Dim top As New MenuEntry(p.Text, p.Name, {}) With {.Tag = p}
            Fill(top, p) : Items.Add(top)
        Next
        ResumeLayout()
    End Sub
    ' A change inside one page refills only that page's menu.
    Friend Sub RebuildPage(p As RibbonPage)
        If _initializing Then Return
        Dim top = Items.OfType(Of MenuEntry)().FirstOrDefault(Function(t) t.Tag Is p)
        If top IsNot Nothing Then Fill(top, p) Else If p.Visible Then Rebuild()
    End Sub
    Private Sub Fill(top As MenuEntry, p As RibbonPage)
        BarItem.ClearViews(top.DropDownItems)
        top.Views.Clear()
        For Each g In p.Groups.Where(Function(x) x.Visible)
            top.Views.Add(New MenuEntry(g.Text, g.Name, g.ItemLinks.Select(Function(l) l.Item.CreateView(False))))
        Next
        top.Spread()
    End Sub
End Class

' A menu entry whose submenu shows its views. Those that would run past the screen's working area
' go on in a last entry that opens the rest; spread again each time the submenu opens, so changes
' of visibility since are counted.
Friend Class MenuEntry
    Inherits ToolStripMenuItem
    Friend ReadOnly Views As New List(Of ToolStripItem)
    Friend Sub New(text As String, name As String, views As IEnumerable(Of ToolStripItem))
        MyBase.New(text)
        Me.Name = name : Me.Views.AddRange(views) : Spread()
        AddHandler DropDownOpening, Sub() Spread()
    End Sub
    Friend Sub Spread()
        Detach()
        If Views.Count = 0 Then Return
        Dim height = Views.Max(Function(v) v.GetPreferredSize(Size.Empty).Height + v.Margin.Vertical)
        Dim rows = Math.Max(2, (Screen.PrimaryScreen.WorkingArea.Height - 2 * height) \ height)
        Dim shown = 0
        For i = 0 To Views.Count - 1
            If Views(i).Available Then
                If shown = rows - 1 AndAlso Views.Skip(i).Count(Function(v) v.Available) > 1 Then
                    DropDownItems.Add(New MenuEntry("Más…", "", Views.Skip(i))) : Return
                End If
                shown += 1
            End If
            DropDownItems.Add(Views(i))
        Next
    End Sub
    ' Takes the views out of the submenu, and away with the entries that held the rest.
    Private Sub Detach()
        For Each rest In DropDownItems.OfType(Of MenuEntry)().Where(Function(m) Not Views.Contains(m)).ToList()
            rest.Detach() : rest.Dispose()
        Next
        DropDownItems.Clear()
    End Sub
End Class

' Status line under the ribbon: its linked items (BarStaticItem captions) show as status labels.
Public Class RibbonStatusBar
    Inherits StatusStrip
    Public Property Ribbon As RibbonControl
    Public ReadOnly Property ItemLinks As BarItemLinkCollection
    Public Sub New()
        ItemLinks = New BarItemLinkCollection(Sub()
                                                  BarItem.ClearViews(Items)
                                                  For Each l In ItemLinks : Items.Add(l.Item.CreateView(True)) : Next
                                              End Sub)
    End Sub
End Class
End Namespace
