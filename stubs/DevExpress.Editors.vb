' Stand-in for the DevExpress WinForms editors, tab control and appearance types (DevExpress.XtraEditors
' with .Controls, .Mask and .Repository, DevExpress.XtraTab, DevExpress.Utils), a commercial suite not
' available here. Written from the calls in src/: each editor derives from the nearest Windows Forms
' control and keeps its settings in a Properties object whose changes are applied to that control.
Imports System.ComponentModel
Imports System.Globalization
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Mask
Imports DevExpress.XtraEditors.Repository
Imports BS = DevExpress.XtraEditors.Controls.BorderStyles

Namespace DevExpress.Utils
Public Enum HorzAlignment
    [Default]
    Near
    Center
    Far
End Enum

Public Class TextOptions
    Private _h As HorzAlignment
    Friend Changed As Action
    Public Property HAlignment As HorzAlignment
        Get
            Return _h
        End Get
        Set(value As HorzAlignment)
            _h = value : Changed?.Invoke()
        End Set
    End Property
End Class

Public Class AppearanceObject
    Public ReadOnly Property TextOptions As New TextOptions
    Public Property BackColor As Color
    Public Property ForeColor As Color
End Class
End Namespace

Namespace DevExpress.XtraEditors.Mask
''' <summary>
''' Fewer kinds than DevExpress, which also has RegEx, Regular and more; on a TextEdit only Numeric
''' and Simple change anything, and a DateEdit reads EditMask whatever the type.
''' </summary>
Public Enum MaskType
    None
    Simple
    Numeric
    DateTime
End Enum

' Read by the editors when a key is typed, a value is set or the editor is left.
Public Class MaskProperties
    Public Property MaskType As MaskType
    Public Property EditMask As String = ""
    Public Property UseMaskAsDisplayFormat As Boolean
End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
Public Enum BorderStyles
    [Default]
    NoBorder
    Simple
    Flat
    HotFlat
    Style3D
End Enum

Public Enum BestFitMode
    None
    BestFit
    BestFitResizePopup
End Enum
End Namespace

Namespace DevExpress.XtraEditors.Repository
Public Class RepositoryItem
    Private _ro As Boolean
    Protected ReadOnly Apply As Action
    Public ReadOnly Property Appearance As New AppearanceObject
    Friend Sub New(apply As Action)
        Me.Apply = apply : Appearance.TextOptions.Changed = apply
    End Sub
    Public Property [ReadOnly] As Boolean
        Get
            Return _ro
        End Get
        Set(value As Boolean)
            _ro = value : Apply()
        End Set
    End Property
End Class

Public Class RepositoryItemTextEdit
    Inherits RepositoryItem
    Private _max As Integer
    Public ReadOnly Property Mask As New MaskProperties
    Friend Sub New(apply As Action)
        MyBase.New(apply)
    End Sub
    Public Property MaxLength As Integer
        Get
            Return _max
        End Get
        Set(value As Integer)
            ' Negative lengths become 0, and ApplyProperties turns 0 into the TextBox limit of
            ' 32767 characters, whereas DevExpress takes a MaxLength of 0 as no limit.
            _max = Math.Max(0, value) : Apply()
        End Set
    End Property
End Class

Public Class RepositoryItemLookUpEdit
    Inherits RepositoryItemTextEdit
    Private ReadOnly bind As Action
    Private _ds As Object, _display As String = "", _value As String = ""
    Public Property PopupFilterMode As XtraEditors.PopupFilterMode
    Public Property BestFitMode As XtraEditors.Controls.BestFitMode
    Public Property PopupSizeable As Boolean
    Public Property PopupFormMinSize As Size
    Friend Sub New(apply As Action, bind As Action)
        MyBase.New(apply) : Me.bind = bind
    End Sub
    Public Property DataSource As Object
        Get
            Return _ds
        End Get
        Set(value As Object)
            _ds = value : bind()
        End Set
    End Property
    Public Property DisplayMember As String
        Get
            Return _display
        End Get
        Set(value As String)
            _display = If(value, "") : bind()
        End Set
    End Property
    Public Property ValueMember As String
        Get
            Return _value
        End Get
        Set(value As String)
            _value = If(value, "") : bind()
        End Set
    End Property
End Class
End Namespace

Namespace DevExpress.XtraEditors
Public Enum PopupFilterMode
    [Default]
    StartsWith
    Contains
End Enum

Friend Module Convertir
    Function ToBool(v As Object) As Boolean
        If v Is Nothing OrElse IsDBNull(v) Then Return False
        Dim s = Convert.ToString(v, CultureInfo.InvariantCulture).Trim(), d As Double, b As Boolean
        If Double.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, d) Then Return d <> 0
        Return Boolean.TryParse(s, b) AndAlso b
    End Function
    Function Vacio(v As Object) As Boolean
        Return v Is Nothing OrElse IsDBNull(v) OrElse (TypeOf v Is String AndAlso CStr(v).Trim() = "")
    End Function
End Module

' Text box with read-only, maximum length, alignment and masks: a Numeric mask lets only a number
' be typed and, with UseMaskAsDisplayFormat, shows it in the EditMask format on leaving; a Simple
' mask (0 digit, L letter, A alphanumeric, literals ...) refuses keys that break it.
Public Class TextEdit
    Inherits TextBox
    Public ReadOnly Property Properties As RepositoryItemTextEdit
    Public Sub New()
        Properties = New RepositoryItemTextEdit(AddressOf ApplyProperties)
    End Sub
    Protected Sub ApplyProperties()
        MyBase.ReadOnly = Properties.ReadOnly
        MaxLength = If(Properties.MaxLength > 0, Properties.MaxLength, 32767)
        Select Case Properties.Appearance.TextOptions.HAlignment
            Case HorzAlignment.Far : TextAlign = HorizontalAlignment.Right
            Case HorzAlignment.Center : TextAlign = HorizontalAlignment.Center
            Case Else : TextAlign = HorizontalAlignment.Left
        End Select
        FormatNumber()
    End Sub
    Private ReadOnly Property Numeric As Boolean
        Get
            Return Properties.Mask.MaskType = MaskType.Numeric
        End Get
    End Property
    Public Property EditValue As Object
        Get
            Dim d As Decimal
            If Numeric AndAlso Decimal.TryParse(Text, NumberStyles.Any, CultureInfo.CurrentCulture, d) Then Return d
            Return Text
        End Get
        Set(value As Object)
            Text = If(Vacio(value), "", Convert.ToString(value)) : FormatNumber()
        End Set
    End Property
    Private Sub FormatNumber()
        Dim d As Decimal
        If Numeric AndAlso Properties.Mask.UseMaskAsDisplayFormat AndAlso Not String.IsNullOrEmpty(Properties.Mask.EditMask) AndAlso
           Decimal.TryParse(Text, NumberStyles.Any, CultureInfo.CurrentCulture, d) Then
            Try
                Text = d.ToString(Properties.Mask.EditMask)
            Catch ex As FormatException
            End Try
        End If
    End Sub
    Protected Overrides Sub OnLeave(e As EventArgs)
        FormatNumber() : MyBase.OnLeave(e)
    End Sub
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        If Not MyBase.ReadOnly AndAlso Not Char.IsControl(e.KeyChar) Then
            Dim nf = CultureInfo.CurrentCulture.NumberFormat
            ' A Numeric mask only filters characters here: digits, minus and the culture's
            ' separators pass at any place and any number of times, so "1-2.3" can be typed, while
            ' DevExpress holds the text to what the EditMask allows. A DateTime mask is not
            ' handled, so a TextEdit with one takes any key, unlike DevExpress.
            If Numeric Then
                e.Handled = Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar = "-"c OrElse
                    nf.NumberDecimalSeparator.Contains(e.KeyChar) OrElse nf.NumberGroupSeparator.Contains(e.KeyChar))
            ElseIf Properties.Mask.MaskType = MaskType.Simple AndAlso Not String.IsNullOrEmpty(Properties.Mask.EditMask) Then
                Try
                    Dim p As New MaskedTextProvider(Properties.Mask.EditMask)
                    e.Handled = Not p.VerifyString(Text.Remove(SelectionStart, SelectionLength).Insert(SelectionStart, e.KeyChar))
                Catch ex As ArgumentException
                End Try
            End If
        End If
        MyBase.OnKeyPress(e)
    End Sub
End Class

' Check box; read-only stops the user from changing it. EditValue is the Boolean state.
Public Class CheckEdit
    Inherits CheckBox
    Public ReadOnly Property Properties As RepositoryItem
    Public Sub New()
        Properties = New RepositoryItem(Sub() AutoCheck = Not Properties.ReadOnly)
    End Sub
    Public Property EditValue As Object
        Get
            Return Checked
        End Get
        Set(value As Object)
            Checked = ToBool(value)
        End Set
    End Property
End Class

' Date picker; EditValue is the date, or Nothing when emptied (shown blank). The mask's EditMask
' ("d" short date, "D" long, or a custom pattern) sets the shown format. Read-only undoes any
' change made by the user.
Public Class DateEdit
    Inherits DateTimePicker
    Private _empty As Boolean, _fixed As Date = Date.Today, _setting As Boolean
    Public ReadOnly Property Properties As RepositoryItemTextEdit
    Public Sub New()
        Properties = New RepositoryItemTextEdit(AddressOf ApplyProperties)
        Format = DateTimePickerFormat.Short
    End Sub
    Private Sub ApplyProperties()
        Dim m = If(Properties.Mask.EditMask, "")
        If _empty Then
            Format = DateTimePickerFormat.Custom : CustomFormat = " "
        ElseIf m = "" OrElse m = "d" Then
            Format = DateTimePickerFormat.Short
        ElseIf m = "D" Then
            Format = DateTimePickerFormat.Long
        Else
            Format = DateTimePickerFormat.Custom : CustomFormat = m
        End If
    End Sub
    Public Property EditValue As Object
        Get
            Return If(_empty, Nothing, CObj(Value))
        End Get
        Set(v As Object)
            _empty = Vacio(v)
            If Not _empty Then
                Dim d = Convert.ToDateTime(v)
                If d < MinDate Then d = MinDate
                If d > MaxDate Then d = MaxDate
                _setting = True : Value = d : _fixed = d : _setting = False
            End If
            ApplyProperties()
        End Set
    End Property
    Protected Overrides Sub OnValueChanged(e As EventArgs)
        If Not _setting Then
            If Properties.ReadOnly Then
                If Value <> _fixed Then _setting = True : Value = _fixed : _setting = False
                Return
            End If
            _fixed = Value
            If _empty Then _empty = False : ApplyProperties()
        End If
        MyBase.OnValueChanged(e)
    End Sub
    Protected Overrides Sub OnCreateControl()
        ApplyProperties() : MyBase.OnCreateControl()
    End Sub
End Class

' Drop-down list bound to Properties.DataSource (DisplayMember shown, ValueMember as EditValue).
' Typing searches the shown texts (by Contains or StartsWith per PopupFilterMode); read-only undoes
' any change of selection by the user; the list is widened to PopupFormMinSize and, with
' BestFitResizePopup, to its widest text.
Public Class LookUpEdit
    Inherits ComboBox
    Private _value As Object, _setting As Boolean, _fixedIndex As Integer = -1, _search As String = "", _searchAt As Date
    Public ReadOnly Property Properties As RepositoryItemLookUpEdit
    Public Sub New()
        DropDownStyle = ComboBoxStyle.DropDownList
        BindingContext = New BindingContext()
        Properties = New RepositoryItemLookUpEdit(Sub() Invalidate(), AddressOf Bind)
    End Sub
    Private Sub Bind()
        _setting = True
        Try
            DataSource = Nothing
            DataSource = Properties.DataSource
            Try
                DisplayMember = Properties.DisplayMember
            Catch ex As ArgumentException
            End Try
            Try
                ValueMember = Properties.ValueMember
            Catch ex As ArgumentException
            End Try
        Finally
            _setting = False
        End Try
        SelectValue(_value)
    End Sub
    Private Function ItemValue(i As Integer) As Object
        Return If(ValueMember = "", Items(i), FilterItemOnProperty(Items(i), ValueMember))
    End Function
    Private Sub SelectValue(v As Object)
        Dim idx = -1
        If v IsNot Nothing AndAlso Not IsDBNull(v) Then
            For i = 0 To Items.Count - 1
                If Convert.ToString(ItemValue(i)) = Convert.ToString(v) Then idx = i : Exit For
            Next
        End If
        _setting = True : SelectedIndex = idx : _fixedIndex = idx : _setting = False
    End Sub
    Public Property EditValue As Object
        Get
            Return _value
        End Get
        Set(v As Object)
            _value = v : SelectValue(v)
        End Set
    End Property
    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(v As String)
            If String.IsNullOrEmpty(v) Then EditValue = Nothing Else MyBase.Text = v
        End Set
    End Property
    Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
        If Not _setting Then
            If Properties.ReadOnly Then
                If SelectedIndex <> _fixedIndex Then _setting = True : SelectedIndex = _fixedIndex : _setting = False
                Return
            End If
            _fixedIndex = SelectedIndex
            _value = If(SelectedIndex < 0, Nothing, ItemValue(SelectedIndex))
        End If
        MyBase.OnSelectedIndexChanged(e)
    End Sub
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        If Not Char.IsControl(e.KeyChar) Then
            If (Date.Now - _searchAt).TotalSeconds > 1 Then _search = ""
            _search &= e.KeyChar : _searchAt = Date.Now : e.Handled = True
            For i = 0 To Items.Count - 1
                Dim t = GetItemText(Items(i))
                If If(Properties.PopupFilterMode = PopupFilterMode.Contains, t.IndexOf(_search, StringComparison.CurrentCultureIgnoreCase) >= 0,
                      t.StartsWith(_search, StringComparison.CurrentCultureIgnoreCase)) Then SelectedIndex = i : Exit For
            Next
        End If
        MyBase.OnKeyPress(e)
    End Sub
    Protected Overrides Sub OnDropDown(e As EventArgs)
        Dim w = Math.Max(Width, Properties.PopupFormMinSize.Width)
        If Properties.BestFitMode = XtraEditors.Controls.BestFitMode.BestFitResizePopup Then
            For Each it In Items : w = Math.Max(w, TextRenderer.MeasureText(GetItemText(it), Font).Width + 24) : Next
        End If
        DropDownWidth = w
        DropDownHeight = Math.Max(DropDownHeight, Properties.PopupFormMinSize.Height)
        MyBase.OnDropDown(e)
    End Sub
End Class

Public Class SimpleButton
    Inherits Button
    Private _style As BS
    Public Property ButtonStyle As BS
        Get
            Return _style
        End Get
        Set(value As BS)
            _style = value
            Select Case value
                Case BS.HotFlat : FlatStyle = FlatStyle.Popup
                Case BS.Flat, BS.Simple : FlatStyle = FlatStyle.Flat
                Case BS.NoBorder : FlatStyle = FlatStyle.Flat : FlatAppearance.BorderSize = 0
                Case Else : FlatStyle = FlatStyle.Standard
            End Select
        End Set
    End Property
End Class

Public Class LabelControl
    Inherits Label
    Public Sub New()
        AutoSize = True
    End Sub
End Class
End Namespace

Namespace DevExpress.XtraTab
' Tab control whose pages can be hidden (PageVisible = False takes the page out of the tab row)
' and shown again in their first order.
Public Class XtraTabControl
    Inherits TabControl
    Friend ReadOnly AllPages As New List(Of XtraTabPage)
    Public Property SelectedTabPage As XtraTabPage
        Get
            Return TryCast(SelectedTab, XtraTabPage)
        End Get
        Set(value As XtraTabPage)
            If value IsNot Nothing AndAlso TabPages.Contains(value) Then SelectedTab = value
        End Set
    End Property
    Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
        Dim p = TryCast(e.Control, XtraTabPage)
        If p IsNot Nothing AndAlso Not AllPages.Contains(p) Then AllPages.Add(p) : p.Owner = Me
        MyBase.OnControlAdded(e)
    End Sub
End Class

Public Class XtraTabPage
    Inherits TabPage
    Private _visible As Boolean = True
    Friend Owner As XtraTabControl
    Public Property PageVisible As Boolean
        Get
            Return _visible
        End Get
        Set(value As Boolean)
            If value = _visible Then Return
            _visible = value
            ' A page hidden before it is added to an XtraTabControl has no Owner yet, so it is not
            ' taken out of the tab row and still shows once added, unlike DevExpress, where
            ' PageVisible = False keeps it out.
            If Owner Is Nothing Then Return
            If value Then
                Owner.TabPages.Insert(Owner.AllPages.TakeWhile(Function(p) p IsNot Me).Count(Function(p) Owner.TabPages.Contains(p)), Me)
                If Owner.SelectedTab Is Me Then Show()
            Else
                Owner.TabPages.Remove(Me)
            End If
        End Set
    End Property
End Class
End Namespace
