' Stand-in for the DevExpress WinForms bars and ribbon (DevExpress.XtraBars, DevExpress.XtraBars.Ribbon),
' a commercial suite not available here. Written from the calls in src/. The ribbon shows as a menu strip:
' each visible page is a top-level menu, each visible group a bold header inside it, each linked item a
' menu entry whose click raises the item's ItemClick (the same path as BarItem.PerformClick).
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
    Private _initializing As Boolean, _bold As Font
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
            Dim top As New ToolStripMenuItem(p.Text) With {.Name = p.Name, .Tag = p}
            Fill(top, p) : Items.Add(top)
        Next
        ResumeLayout()
    End Sub
    ' A change inside one page refills only that page's menu.
    Friend Sub RebuildPage(p As RibbonPage)
        If _initializing Then Return
        Dim top = Items.OfType(Of ToolStripMenuItem)().FirstOrDefault(Function(t) t.Tag Is p)
        If top IsNot Nothing Then Fill(top, p) Else If p.Visible Then Rebuild()
    End Sub
    Private Sub Fill(top As ToolStripMenuItem, p As RibbonPage)
        If _bold Is Nothing Then _bold = New Font(Font, FontStyle.Bold)
        BarItem.ClearViews(top.DropDownItems)
        For Each g In p.Groups.Where(Function(x) x.Visible)
            If top.DropDownItems.Count > 0 Then top.DropDownItems.Add(New ToolStripSeparator())
            top.DropDownItems.Add(New ToolStripLabel(g.Text) With {.Name = g.Name, .Font = _bold})
            For Each l In g.ItemLinks : top.DropDownItems.Add(l.Item.CreateView(False)) : Next
        Next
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
