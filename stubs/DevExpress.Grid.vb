' Stand-in for the DevExpress WinForms grid (DevExpress.XtraGrid with .Columns and .Views.Grid/.Base)
' and DevExpress.Data, a commercial suite not available here. Written from the calls in src/.
' A GridView owns a DataGridView and a footer line; the GridControl (a panel) shows its MainView's
' DataGridView and footer, and hands its DataSource to that view. Row handles are DataGridView row
' indexes. The footer line shows every visible column's summaries (Sum, Count) as text.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.Data
''' <summary>
''' Only two of the DevExpress kinds; Min, Max, Average, Custom and None do not exist here.
''' </summary>
Public Enum SummaryItemType
    Sum
    Count
End Enum
End Namespace

Namespace DevExpress.XtraGrid
Public Class GridControl
    Inherits Panel
    Public Const InvalidRowHandle As Integer = Integer.MinValue
    Private _view As GridView, _ds As Object
    Public Sub New()
        MainView = New GridView()
    End Sub
    Public Property MainView As GridView
        Get
            Return _view
        End Get
        Set(v As GridView)
            If _view IsNot Nothing Then Controls.Remove(_view.HostGrid) : Controls.Remove(_view.FooterLabel) : _view.GridControl = Nothing
            _view = v
            If v Is Nothing Then Return
            v.GridControl = Me : Controls.Add(v.HostGrid) : Controls.Add(v.FooterLabel) : v.SetDataSource(_ds)
        End Set
    End Property
    ''' <summary>
    ''' Holds only the MainView, while DevExpress also lists the detail views it creates for
    ''' expanded master rows.
    ''' </summary>
    Public ReadOnly Property Views As IList(Of GridView)
        Get
            Return If(_view Is Nothing, New GridView() {}, {_view})
        End Get
    End Property
    Public Property DataSource As Object
        Get
            Return _ds
        End Get
        Set(v As Object)
            _ds = v : _view?.SetDataSource(v)
        End Set
    End Property
    Friend Sub RaiseFromView(what As String, e As EventArgs)
        Select Case what
            Case "Paint" : OnPaint(CType(e, PaintEventArgs))
            Case "KeyDown" : OnKeyDown(CType(e, KeyEventArgs))
            Case Else : OnDoubleClick(e)
        End Select
    End Sub
End Class

Public Class GridColumnSummaryItem
    Public Property SummaryType As SummaryItemType
    Public Property FieldName As String = ""
    Public Property DisplayFormat As String = ""
End Class
End Namespace

Namespace DevExpress.XtraGrid.Columns
Public Class GridColumnSummaryItemCollection
    Inherits Collection(Of GridColumnSummaryItem)
    Private ReadOnly col As GridColumn
    Friend Sub New(col As GridColumn)
        Me.col = col
    End Sub
    Public Overloads Function Add(summaryType As SummaryItemType, fieldName As String, displayFormat As String) As GridColumnSummaryItem
        Dim s As New GridColumnSummaryItem With {.SummaryType = summaryType, .FieldName = If(fieldName, ""), .DisplayFormat = If(displayFormat, "")}
        Add(s) : col.View?.UpdateFooter() : Return s
    End Function
End Class

' A grid column over a DataGridView column.
Public Class GridColumn
    Friend ReadOnly Col As DataGridViewColumn
    Friend View As GridView
    Public ReadOnly Property Summary As GridColumnSummaryItemCollection
    Public Sub New()
        Me.New(New DataGridViewTextBoxColumn())
    End Sub
    Friend Sub New(c As DataGridViewColumn)
        Col = c : c.SortMode = DataGridViewColumnSortMode.Automatic
        Summary = New GridColumnSummaryItemCollection(Me)
    End Sub
    Public Property FieldName As String
        Get
            Return Col.DataPropertyName
        End Get
        Set(value As String)
            Col.DataPropertyName = value
            If Col.Name = "" Then Col.Name = value
            If Col.HeaderText = "" Then Col.HeaderText = value
        End Set
    End Property
    Public Property Caption As String
        Get
            Return Col.HeaderText
        End Get
        Set(value As String)
            Col.HeaderText = value
        End Set
    End Property
    Public Property Visible As Boolean
        Get
            Return Col.Visible
        End Get
        Set(value As Boolean)
            Col.Visible = value : View?.UpdateFooter()
        End Set
    End Property
    Public ReadOnly Property AbsoluteIndex As Integer
        Get
            Return If(View Is Nothing, -1, View.AllColumns.IndexOf(Me))
        End Get
    End Property
    ' Position among the shown columns, -1 when hidden; setting 0 or more shows the column there.
    Public Property VisibleIndex As Integer
        Get
            If Not Col.Visible OrElse Col.DataGridView Is Nothing Then Return -1
            Return Col.DataGridView.Columns.Cast(Of DataGridViewColumn)().Count(Function(c) c.Visible AndAlso c.DisplayIndex < Col.DisplayIndex)
        End Get
        Set(v As Integer)
            Col.Visible = v >= 0
            If v >= 0 Then View?.MoveColumn(Me, v)
            View?.UpdateFooter()
        End Set
    End Property
    Public Overrides Function ToString() As String
        Return If(Caption <> "", Caption, FieldName)
    End Function
End Class

' The view's columns in the order they were made (AbsoluteIndex); the shown order is separate.
Public Class GridColumnCollection
    Implements IEnumerable(Of GridColumn)
    Private ReadOnly v As GridView
    Friend Sub New(v As GridView)
        Me.v = v
    End Sub
    Public ReadOnly Property Count As Integer
        Get
            Return v.AllColumns.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(index As Integer) As GridColumn
        Get
            Return v.AllColumns(index)
        End Get
    End Property
    ' By field name; Nothing when no column has it.
    Default Public ReadOnly Property Item(fieldName As String) As GridColumn
        Get
            Return v.AllColumns.FirstOrDefault(Function(c) String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase))
        End Get
    End Property
    Public Sub Add(column As GridColumn)
        column.View = v : v.AllColumns.Add(column)
        column.Col.DisplayIndex = v.HostGrid.Columns.Count : v.HostGrid.Columns.Add(column.Col)
    End Sub
    Public Sub AddRange(columns As GridColumn())
        For Each c In columns : Add(c) : Next
    End Sub
    Public Function GetEnumerator() As IEnumerator(Of GridColumn) Implements IEnumerable(Of GridColumn).GetEnumerator
        Return v.AllColumns.ToList().GetEnumerator()
    End Function
    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid
Public Enum GridMultiSelectMode
    RowSelect
    CellSelect
    CheckBoxRowSelect
End Enum

Public MustInherit Class GridOptions
    Protected ReadOnly View As GridView
    Friend Sub New(view As GridView)
        Me.View = view
    End Sub
    Protected Sub [Set](Of T)(ByRef field As T, value As T)
        field = value : View.ApplyOptions()
    End Sub
End Class

Public Class GridOptionsView
    Inherits GridOptions
    Private _footer As Boolean, _auto As Boolean = True
    Friend Sub New(v As GridView)
        MyBase.New(v)
    End Sub
    Public Property ShowFooter As Boolean
        Get
            Return _footer
        End Get
        Set(value As Boolean)
            [Set](_footer, value)
        End Set
    End Property
    Public Property ColumnAutoWidth As Boolean
        Get
            Return _auto
        End Get
        Set(value As Boolean)
            [Set](_auto, value)
        End Set
    End Property
End Class

Public Class GridOptionsBehavior
    Inherits GridOptions
    Private _ro As Boolean, _editable As Boolean = True
    Friend Sub New(v As GridView)
        MyBase.New(v)
    End Sub
    Public Property [ReadOnly] As Boolean
        Get
            Return _ro
        End Get
        Set(value As Boolean)
            [Set](_ro, value)
        End Set
    End Property
    Public Property Editable As Boolean
        Get
            Return _editable
        End Get
        Set(value As Boolean)
            [Set](_editable, value)
        End Set
    End Property
End Class

Public Class GridOptionsSelection
    Inherits GridOptions
    Private _multi As Boolean, _mode As GridMultiSelectMode
    Friend Sub New(v As GridView)
        MyBase.New(v)
    End Sub
    Public Property MultiSelect As Boolean
        Get
            Return _multi
        End Get
        Set(value As Boolean)
            [Set](_multi, value)
        End Set
    End Property
    ' CheckBoxRowSelect shows the row selectors; rows are picked with Ctrl/Shift as in RowSelect.
    Public Property MultiSelectMode As GridMultiSelectMode
        Get
            Return _mode
        End Get
        Set(value As GridMultiSelectMode)
            [Set](_mode, value)
        End Set
    End Property
End Class

Public Class GridViewAppearances
    Public ReadOnly Property Row As New AppearanceObject
    Public ReadOnly Property FocusedRow As New AppearanceObject
End Class

' Lets Ctrl+0 pass: Mono's ProcessZeroKey blanks the current cell, and fails when there is none.
Friend Class HostDataGridView
    Inherits DataGridView
    Protected Overrides Function ProcessDataGridViewKey(e As KeyEventArgs) As Boolean
        Return e.KeyCode <> Keys.D0 AndAlso e.KeyCode <> Keys.NumPad0 AndAlso MyBase.ProcessDataGridViewKey(e)
    End Function
End Class

Public Class GridView
    Inherits Component
    Private _grid As GridControl, _prevRow As Integer = GridControl.InvalidRowHandle, _custom As Form, _cm As CurrencyManager
    Public ReadOnly Property HostGrid As DataGridView = New HostDataGridView With {
        .Dock = DockStyle.Fill, .AutoGenerateColumns = False, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .RowHeadersWidth = 24,
        .BindingContext = New BindingContext()}
    Public ReadOnly Property FooterLabel As New Label With {.Dock = DockStyle.Bottom, .Height = 20, .Visible = False,
        .BorderStyle = BorderStyle.FixedSingle, .TextAlign = ContentAlignment.MiddleLeft}
    Public Property Name As String = ""
    Friend ReadOnly AllColumns As New List(Of GridColumn)
    Public ReadOnly Property Columns As GridColumnCollection
    Public ReadOnly Property OptionsView As GridOptionsView
    Public ReadOnly Property OptionsBehavior As GridOptionsBehavior
    Public ReadOnly Property OptionsSelection As GridOptionsSelection
    Public ReadOnly Property Appearance As New GridViewAppearances
    Public Event FocusedRowChanged As EventHandler
    Public Event DoubleClick As EventHandler
    Public Event KeyDown As KeyEventHandler

    Public Sub New()
        Dim g = HostGrid
        Columns = New GridColumnCollection(Me)
        OptionsView = New GridOptionsView(Me) : OptionsBehavior = New GridOptionsBehavior(Me) : OptionsSelection = New GridOptionsSelection(Me)
        With Appearance
            .Row.BackColor = g.DefaultCellStyle.BackColor : .Row.ForeColor = g.DefaultCellStyle.ForeColor
            .FocusedRow.BackColor = g.DefaultCellStyle.SelectionBackColor : .FocusedRow.ForeColor = g.DefaultCellStyle.SelectionForeColor
        End With
        ApplyOptions()
        AddHandler g.CellValueChanged, Sub() UpdateFooter()
        AddHandler g.CellFormatting, AddressOf PaintCell
        AddHandler g.CurrentCellChanged, Sub()
                                             Dim now = FocusedRowHandle
                                             If now = _prevRow Then Return
                                             _prevRow = now
                                             RaiseEvent FocusedRowChanged(Me, EventArgs.Empty)
                                         End Sub
        AddHandler g.DoubleClick, Sub(s, e)
                                      RaiseEvent DoubleClick(Me, e) : _grid?.RaiseFromView("DoubleClick", e)
                                  End Sub
        AddHandler g.KeyDown, Sub(s, e)
                                  RaiseEvent KeyDown(Me, e) : _grid?.RaiseFromView("KeyDown", e)
                              End Sub
        AddHandler g.Paint, Sub(s, e) _grid?.RaiseFromView("Paint", e)
    End Sub

    Public Property GridControl As GridControl
        Get
            Return _grid
        End Get
        Set(value As GridControl)
            _grid = value
        End Set
    End Property

    ' Binds the rows; columns are made from the source's fields only while the view has none.
    Friend Sub SetDataSource(ds As Object)
        If ds IsNot Nothing AndAlso HostGrid.Columns.Count = 0 Then
            For Each p As PropertyDescriptor In ListBindingHelper.GetListItemProperties(ds)
                Dim c As New GridColumn(If(p.PropertyType Is GetType(Boolean), New DataGridViewCheckBoxColumn(), CType(New DataGridViewTextBoxColumn(), DataGridViewColumn)))
                c.FieldName = p.Name
                Columns.Add(c)
            Next
        End If
        If _cm IsNot Nothing Then RemoveHandler _cm.ListChanged, AddressOf ListChanged
        HostGrid.DataSource = ds
        _cm = If(ds Is Nothing, Nothing, TryCast(HostGrid.BindingContext(ds), CurrencyManager))
        If _cm IsNot Nothing Then AddHandler _cm.ListChanged, AddressOf ListChanged
        UpdateFooter()
    End Sub
    Private Sub ListChanged(sender As Object, e As ListChangedEventArgs)
        UpdateFooter()
    End Sub

    ' Puts a column at a shown position. The DataGridView columns are put back in the new order,
    ' since Mono's DataGridView does not move columns reliably by DisplayIndex.
    Friend Sub MoveColumn(c As GridColumn, v As Integer)
        Dim now = HostGrid.Columns.Cast(Of DataGridViewColumn)().OrderBy(Function(x) x.DisplayIndex).ToList()
        Dim order = now.Where(Function(x) x IsNot c.Col).ToList()
        Dim shown = order.Where(Function(x) x.Visible).ToList()
        order.Insert(If(v < shown.Count, order.IndexOf(shown(v)), order.Count), c.Col)
        If order.SequenceEqual(now) Then Return
        Dim ds = HostGrid.DataSource, row = FocusedRowHandle
        HostGrid.DataSource = Nothing : HostGrid.Columns.Clear()
        For i = 0 To order.Count - 1 : order(i).DisplayIndex = i : HostGrid.Columns.Add(order(i)) : Next
        HostGrid.DataSource = ds : FocusedRowHandle = row
    End Sub

    Friend Sub ApplyOptions()
        If OptionsSelection Is Nothing Then Return
        HostGrid.ReadOnly = OptionsBehavior.ReadOnly OrElse Not OptionsBehavior.Editable
        HostGrid.MultiSelect = OptionsSelection.MultiSelect
        HostGrid.RowHeadersVisible = OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect
        HostGrid.AutoSizeColumnsMode = If(OptionsView.ColumnAutoWidth, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
        FooterLabel.Visible = OptionsView.ShowFooter
        UpdateFooter()
    End Sub

    ' Row colours (Appearance.Row) and the selected row's (Appearance.FocusedRow) as each cell is drawn.
    Private Sub PaintCell(sender As Object, e As DataGridViewCellFormattingEventArgs)
        With Appearance
            If Not .Row.BackColor.IsEmpty Then e.CellStyle.BackColor = .Row.BackColor
            If Not .Row.ForeColor.IsEmpty Then e.CellStyle.ForeColor = .Row.ForeColor
            If Not .FocusedRow.BackColor.IsEmpty Then e.CellStyle.SelectionBackColor = .FocusedRow.BackColor
            If Not .FocusedRow.ForeColor.IsEmpty Then e.CellStyle.SelectionForeColor = .FocusedRow.ForeColor
        End With
    End Sub

    Friend Sub UpdateFooter()
        If OptionsView Is Nothing OrElse Not OptionsView.ShowFooter Then Return
        Dim parts As New List(Of String)
        For Each c In Columns.Where(Function(x) x.Visible).OrderBy(Function(x) x.Col.DisplayIndex)
            For Each s In c.Summary
                Dim src = If(s.FieldName = "", c, If(Columns(s.FieldName), c))
                Dim v As Object = RowCount
                If s.SummaryType = SummaryItemType.Sum Then
                    Dim total As Decimal, d As Decimal
                    For Each r As DataGridViewRow In HostGrid.Rows
                        Dim x = r.Cells(src.Col.Index).Value
                        If x IsNot Nothing AndAlso Not IsDBNull(x) AndAlso Decimal.TryParse(Convert.ToString(x), NumberStyles.Any, CultureInfo.CurrentCulture, d) Then total += d
                    Next
                    v = total
                End If
                Dim f = s.DisplayFormat, txt As String
                Try
                    txt = If(f.Contains("{"), String.Format(f, v), c.ToString() & ": " & CType(v, IFormattable).ToString(f, CultureInfo.CurrentCulture))
                Catch ex As FormatException
                    txt = c.ToString() & ": " & v.ToString()
                End Try
                parts.Add(txt)
            Next
        Next
        FooterLabel.Text = String.Join("     ", parts)
    End Sub

    Public ReadOnly Property RowCount As Integer
        Get
            Return HostGrid.Rows.Count
        End Get
    End Property

    Public Property FocusedRowHandle As Integer
        Get
            Return If(HostGrid.CurrentRow Is Nothing, GridControl.InvalidRowHandle, HostGrid.CurrentRow.Index)
        End Get
        Set(v As Integer)
            If v < 0 OrElse v >= RowCount Then Return
            Dim c = HostGrid.Columns.Cast(Of DataGridViewColumn)().Where(Function(x) x.Visible).OrderBy(Function(x) x.DisplayIndex).FirstOrDefault()
            If c IsNot Nothing Then HostGrid.CurrentCell = HostGrid.Rows(v).Cells(c.Index)
            HostGrid.ClearSelection() : HostGrid.Rows(v).Selected = True
        End Set
    End Property

    ' The selected rows' handles in row order; without multi-select, the focused row.
    Public Function GetSelectedRows() As Integer()
        If Not OptionsSelection.MultiSelect Then
            Return If(FocusedRowHandle >= 0, {FocusedRowHandle}, New Integer() {})
        End If
        Return HostGrid.SelectedRows.Cast(Of DataGridViewRow)().Select(Function(r) r.Index).OrderBy(Function(i) i).ToArray()
    End Function

    Public ReadOnly Property SelectedRowsCount As Integer
        Get
            Return GetSelectedRows().Length
        End Get
    End Property

    Public Function GetRow(rowHandle As Integer) As Object
        Return If(rowHandle >= 0 AndAlso rowHandle < RowCount, HostGrid.Rows(rowHandle).DataBoundItem, Nothing)
    End Function

    Public Function GetDataRow(rowHandle As Integer) As DataRow
        Return TryCast(GetRow(rowHandle), DataRowView)?.Row
    End Function

    ' Widths from the header and cell text (Mono's GetPreferredWidth gives a constant); with
    ' ColumnAutoWidth they become shares of the view's width.
    Public Sub BestFitColumns()
        For Each c As DataGridViewColumn In HostGrid.Columns
            Dim w = HostGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) Convert.ToString(r.Cells(c.Index).FormattedValue)).Append(c.HeaderText).Max(Function(t) TextRenderer.MeasureText(t, HostGrid.Font).Width) + 16
            If OptionsView.ColumnAutoWidth Then c.FillWeight = Math.Max(1, w) Else c.Width = Math.Max(c.MinimumWidth, w)
        Next
        HostGrid.PerformLayout()
    End Sub

    Public Sub Focus()
        HostGrid.Focus()
    End Sub

    ' A small window listing every column with a check box that shows or hides it.
    Public ReadOnly Property CustomizationForm As Form
        Get
            Return If(_custom Is Nothing OrElse _custom.IsDisposed, Nothing, _custom)
        End Get
    End Property

    ''' <summary>
    ''' DevExpress's customization form lists only the hidden columns, which are shown again by
    ''' dragging them to the column header; here every column is listed, and checking or unchecking
    ''' its box shows or hides it.
    ''' </summary>
    Public Sub ShowCustomization()
        If CustomizationForm Is Nothing Then
            _custom = New Form With {.Text = "Columnas", .FormBorderStyle = FormBorderStyle.SizableToolWindow, .ShowInTaskbar = False, .Size = New Size(220, 300)}
            Dim list As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True, .Name = "lstColumnas"}
            For Each c In Columns : list.Items.Add(c, c.Visible) : Next
            AddHandler list.ItemCheck, Sub(s, e) CType(list.Items(e.Index), GridColumn).Visible = e.NewValue = CheckState.Checked
            _custom.Controls.Add(list)
            _custom.Owner = HostGrid.FindForm()
        End If
        _custom.Show()
    End Sub

    Public Sub HideCustomization()
        If CustomizationForm IsNot Nothing Then _custom.Close()
        _custom = Nothing
    End Sub
End Class
End Namespace
