' Stand-in for the items of Resco.Controls.DetailView (ItemTextBox, ItemComboBox, ItemCheckBox,
' ItemDateTime, ItemNumeric). Written from myTimeEasy's calls: each item is a label plus a WinForms
' editor the user types or picks in; Text never returns Nothing, and a change is reported to the
' view only when the item's value really changed.

''' <summary>Common part of all items: label, editor, size, visibility and change reporting.</summary>
Public MustInherit Class DetailItem
    Friend ReadOnly Caption As New System.Windows.Forms.Label
    Friend ReadOnly Editor As Control
    Friend Owner As DetailView
    Private _visible As Boolean = True
    Private _height As Integer = 16
    Private _border As ItemBorder = ItemBorder.Normal
    Private _lastState As String
    Private _quiet As Boolean

    Protected Sub New(ByVal editor As Control)
        Me.Editor = editor
        Caption.AutoSize = False
        Caption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        AddHandler editor.Enter, AddressOf EditorEnter
        AddHandler editor.Leave, AddressOf EditorLeave
    End Sub

    ''' <summary>Key for Items(name).</summary>
    Public Property Name As String = ""

    Public Property Label As String
        Get
            Return Caption.Text
        End Get
        Set(ByVal value As String)
            Caption.Text = value
        End Set
    End Property

    Public MustOverride Property Text As String

    Public Overridable Property Value As Object
        Get
            Return Text
        End Get
        Set(ByVal value As Object)
            Text = CStr(value)
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            _visible = value
            If Owner IsNot Nothing Then Owner.PerformLayout()
        End Set
    End Property

    Public Property Enabled As Boolean
        Get
            Return Editor.Enabled
        End Get
        Set(ByVal value As Boolean)
            Editor.Enabled = value
            If Owner IsNot Nothing Then Owner.PerformLayout()
        End Set
    End Property

    Public Property Height As Integer
        Get
            Return _height
        End Get
        Set(ByVal value As Integer)
            _height = value
            If Owner IsNot Nothing Then Owner.PerformLayout()
        End Set
    End Property

    Public Property ItemBorder As ItemBorder
        Get
            Return _border
        End Get
        Set(ByVal value As ItemBorder)
            _border = value
            If Owner IsNot Nothing Then Owner.PerformLayout()
        End Set
    End Property

    ''' <summary>The view draws a frame around this item's editor (a text field without ItemBorder.None).</summary>
    Friend ReadOnly Property Framed As Boolean
        Get
            Return _border <> ItemBorder.None AndAlso TypeOf Editor Is TextBox
        End Get
    End Property

    ''' <summary>A disabled item without border shows only as empty space of its Height (the forms
    ''' use such items as gaps between the others).</summary>
    Friend ReadOnly Property Spacer As Boolean
        Get
            Return _border = ItemBorder.None AndAlso Not Editor.Enabled
        End Get
    End Property

    Public Property LabelFont As Font
        Get
            Return Caption.Font
        End Get
        Set(ByVal value As Font)
            Caption.Font = value
        End Set
    End Property

    Public Property TextFont As Font
        Get
            Return Editor.Font
        End Get
        Set(ByVal value As Font)
            Editor.Font = value
        End Set
    End Property

    Public Sub SetFocus()
        Editor.Select()
    End Sub

    ''' <summary>What the item holds now, to tell a real change from a repeated one.</summary>
    Friend Overridable Function State() As String
        Return Text
    End Function

    Friend Sub Remember()
        _lastState = State()
    End Sub

    ''' <summary>Called after every possible change; raises ItemChanged only when State moved.</summary>
    Protected Sub Changed()
        If _quiet Then Return
        Dim s As String = State()
        If s = _lastState Then Return
        _lastState = s
        If Owner IsNot Nothing Then Owner.RaiseItemChanged(Me)
    End Sub

    Protected Sub EditorChanged(ByVal sender As Object, ByVal e As EventArgs)
        Changed()
    End Sub

    ''' <summary>Runs an action without reporting it as a change.</summary>
    Protected Sub Quietly(ByVal action As Action)
        _quiet = True
        Try
            action()
        Finally
            _quiet = False
            Remember()
        End Try
    End Sub

    ''' <summary>Runs the steps of one change of the editor and reports it once at the end.</summary>
    Protected Sub AsOneChange(ByVal action As Action)
        _quiet = True
        Try
            action()
        Finally
            _quiet = False
        End Try
        Changed()
    End Sub

    Private Sub EditorEnter(ByVal sender As Object, ByVal e As EventArgs)
        If Owner IsNot Nothing Then Owner.RaiseItemGotFocus(Me)
    End Sub

    Private Sub EditorLeave(ByVal sender As Object, ByVal e As EventArgs)
        If Owner IsNot Nothing Then Owner.RaiseItemLostFocus(Me)
    End Sub
End Class

''' <summary>A text field.</summary>
Public Class ItemTextBox
    Inherits DetailItem

    Private ReadOnly _box As TextBox

    Public Sub New()
        MyBase.New(New TextBox)
        _box = DirectCast(Editor, TextBox)
        _box.AutoSize = False
        _box.BorderStyle = BorderStyle.None
        AddHandler _box.TextChanged, AddressOf EditorChanged
    End Sub

    ''' <summary>Setting the text keeps the caret where it was, so a handler that rewrites the text
    ''' while the user types does not move the caret back to the start.</summary>
    Public Overrides Property Text As String
        Get
            Return _box.Text
        End Get
        Set(ByVal value As String)
            Dim caret As Integer = _box.SelectionStart
            _box.Text = value
            _box.SelectionStart = Math.Min(caret, _box.TextLength)
            Changed()
        End Set
    End Property

    Public Property MaxLength As Integer
        Get
            Return _box.MaxLength
        End Get
        Set(ByVal value As Integer)
            _box.MaxLength = value
        End Set
    End Property

    Public Property MultiLine As Boolean
        Get
            Return _box.Multiline
        End Get
        Set(ByVal value As Boolean)
            _box.Multiline = value
        End Set
    End Property

    Public Property ScrollBars As ScrollBars
        Get
            Return _box.ScrollBars
        End Get
        Set(ByVal value As ScrollBars)
            _box.ScrollBars = value
        End Set
    End Property

    Public Property TextAlign As HorizontalAlignment
        Get
            Return _box.TextAlign
        End Get
        Set(ByVal value As HorizontalAlignment)
            _box.TextAlign = value
        End Set
    End Property

    Public Property SelectionStart As Integer
        Get
            Return _box.SelectionStart
        End Get
        Set(ByVal value As Integer)
            _box.SelectionStart = value
        End Set
    End Property

    Public Property SelectionLength As Integer
        Get
            Return _box.SelectionLength
        End Get
        Set(ByVal value As Integer)
            _box.SelectionLength = value
        End Set
    End Property
End Class

''' <summary>A list to pick from; with DropDown style the user may also type free text.</summary>
Public Class ItemComboBox
    Inherits DetailItem

    Private ReadOnly _combo As ComboBox
    ''' <summary>A SelectedIndex given before its entry exists, applied when the entries arrive.</summary>
    Private _pendingIndex As Integer = -1

    Public Sub New()
        MyBase.New(New ComboBox)
        _combo = DirectCast(Editor, ComboBox)
        _combo.DropDownStyle = ComboBoxStyle.DropDown
        AddHandler _combo.SelectedIndexChanged, AddressOf EditorChanged
        AddHandler _combo.TextChanged, AddressOf EditorChanged
    End Sub

    Public Property DropDownStyle As RescoComboBoxStyle
        Get
            Return If(_combo.DropDownStyle = ComboBoxStyle.DropDownList, RescoComboBoxStyle.DropDownList, RescoComboBoxStyle.DropDown)
        End Get
        Set(ByVal value As RescoComboBoxStyle)
            _combo.DropDownStyle = If(value = RescoComboBoxStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
        End Set
    End Property

    ''' <summary>The entries as text; setting it replaces all entries.</summary>
    Public Property StringData As String()
        Get
            Dim a(_combo.Items.Count - 1) As String
            For i As Integer = 0 To a.Length - 1
                a(i) = _combo.Items(i).ToString()
            Next
            Return a
        End Get
        Set(ByVal value As String())
            AsOneChange(Sub()
                            _combo.Items.Clear()
                            For Each s As String In value
                                _combo.Items.Add(s)
                            Next
                            If _pendingIndex >= 0 AndAlso _pendingIndex < _combo.Items.Count Then _combo.SelectedIndex = _pendingIndex
                            _pendingIndex = -1
                        End Sub)
        End Set
    End Property

    ''' <summary>-1 means nothing selected.</summary>
    Public Property SelectedIndex As Integer
        Get
            Return _combo.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            AsOneChange(Sub()
                            If value < _combo.Items.Count Then
                                _combo.SelectedIndex = value
                                _pendingIndex = -1
                            Else
                                _pendingIndex = value
                            End If
                        End Sub)
        End Set
    End Property

    ''' <summary>Text of the selected entry (or the typed text). Setting it selects the matching
    ''' entry; with DropDown style other text is kept as typed text.</summary>
    Public Overrides Property Text As String
        Get
            Return _combo.Text
        End Get
        Set(ByVal value As String)
            Dim i As Integer = If(String.IsNullOrEmpty(value), -1, _combo.FindStringExact(value))
            AsOneChange(Sub()
                            _combo.SelectedIndex = i
                            If i < 0 AndAlso _combo.DropDownStyle = ComboBoxStyle.DropDown Then _combo.Text = value
                        End Sub)
        End Set
    End Property

    ''' <summary>The selected entry itself (as added), or the text when none is selected.</summary>
    Public Overrides Property Value As Object
        Get
            If _combo.SelectedIndex >= 0 Then Return _combo.SelectedItem
            Return Text
        End Get
        Set(ByVal value As Object)
            Text = CStr(value)
        End Set
    End Property

    ''' <summary>Removes all entries (not reported as a change).</summary>
    Public Sub Clear()
        Quietly(Sub()
                    _combo.Items.Clear()
                    _combo.Text = ""
                End Sub)
    End Sub

    ''' <summary>Adds an entry; it shows as item.ToString().</summary>
    Public Sub Add(ByVal item As Object)
        _combo.Items.Add(item)
    End Sub

End Class

''' <summary>A check box; Value is a Boolean, Text the caption beside the box.</summary>
Public Class ItemCheckBox
    Inherits DetailItem

    Private ReadOnly _check As CheckBox

    Public Sub New()
        MyBase.New(New CheckBox)
        _check = DirectCast(Editor, CheckBox)
        AddHandler _check.CheckedChanged, AddressOf EditorChanged
    End Sub

    Public Overrides Property Text As String
        Get
            Return _check.Text
        End Get
        Set(ByVal value As String)
            _check.Text = value
        End Set
    End Property

    Public Overrides Property Value As Object
        Get
            Return _check.Checked
        End Get
        Set(ByVal value As Object)
            _check.Checked = CBool(value)
            Changed()
        End Set
    End Property

    ''' <summary>One tap toggles the box (the WinForms check box always does).</summary>
    Public Property QuickChange As Boolean = True

    Public Property ThreeState As Boolean
        Get
            Return _check.ThreeState
        End Get
        Set(ByVal value As Boolean)
            _check.ThreeState = value
        End Set
    End Property

    Friend Overrides Function State() As String
        Return _check.CheckState.ToString()
    End Function
End Class

''' <summary>A date and time field. Text always holds the full date and time, also with the Time
''' style, which only shows and edits the time part.</summary>
Public Class ItemDateTime
    Inherits DetailItem

    Private ReadOnly _picker As DateTimePicker
    Private _value As Date = Date.Now
    Private _style As RescoDateTimePickerStyle = RescoDateTimePickerStyle.DateTime
    Private _showing As Boolean

    Public Sub New()
        MyBase.New(New DateTimePicker)
        _picker = DirectCast(Editor, DateTimePicker)
        _picker.Format = DateTimePickerFormat.Custom
        ApplyStyle()
        ShowValue()
        AddHandler _picker.ValueChanged, AddressOf PickerChanged
    End Sub

    Public Overrides Property Text As String
        Get
            Return _value.ToString()
        End Get
        Set(ByVal value As String)
            Me.Value = value
        End Set
    End Property

    Public Overrides Property Value As Object
        Get
            Return _value
        End Get
        Set(ByVal value As Object)
            _value = CDate(value)
            ShowValue()
            Changed()
        End Set
    End Property

    Public Property DateTimeStyle As RescoDateTimePickerStyle
        Get
            Return _style
        End Get
        Set(ByVal value As RescoDateTimePickerStyle)
            _style = value
            ApplyStyle()
        End Set
    End Property

    Private Sub ApplyStyle()
        Dim f As Globalization.DateTimeFormatInfo = Globalization.DateTimeFormatInfo.CurrentInfo
        If _style = RescoDateTimePickerStyle.Time Then
            _picker.CustomFormat = f.ShortTimePattern
            _picker.ShowUpDown = True
        Else
            _picker.CustomFormat = f.ShortDatePattern & " " & f.ShortTimePattern
            _picker.ShowUpDown = False
        End If
    End Sub

    ''' <summary>The picker cannot show dates before its MinDate; the item still keeps them.</summary>
    Private Sub ShowValue()
        If _value < DateTimePicker.MinimumDateTime OrElse _value > DateTimePicker.MaximumDateTime Then Return
        _showing = True
        Try
            _picker.Value = _value
        Finally
            _showing = False
        End Try
    End Sub

    Private Sub PickerChanged(ByVal sender As Object, ByVal e As EventArgs)
        If _showing Then Return
        _value = _picker.Value
        Changed()
    End Sub

    Friend Overrides Function State() As String
        Return _value.Ticks.ToString()
    End Function
End Class

''' <summary>A number field with limits; Text gives the number as text.</summary>
Public Class ItemNumeric
    Inherits DetailItem

    Private ReadOnly _num As NumericUpDown

    Public Sub New()
        MyBase.New(New NumericUpDown)
        _num = DirectCast(Editor, NumericUpDown)
        AddHandler _num.ValueChanged, AddressOf EditorChanged
    End Sub

    Public Property Maximum As Decimal
        Get
            Return _num.Maximum
        End Get
        Set(ByVal value As Decimal)
            _num.Maximum = value
        End Set
    End Property

    Public Property Minimum As Decimal
        Get
            Return _num.Minimum
        End Get
        Set(ByVal value As Decimal)
            _num.Minimum = value
        End Set
    End Property

    Public Property NumericValue As Decimal
        Get
            Return _num.Value
        End Get
        Set(ByVal value As Decimal)
            _num.Value = value
            Changed()
        End Set
    End Property

    Public Overrides Property Text As String
        Get
            Return _num.Value.ToString()
        End Get
        Set(ByVal value As String)
            NumericValue = CDec(value)
        End Set
    End Property

    Public Overrides Property Value As Object
        Get
            Return _num.Value
        End Get
        Set(ByVal value As Object)
            NumericValue = CDec(value)
        End Set
    End Property
End Class
