' Stand-in for Resco.Controls.DetailView, the label-and-editor form of myTimeEasy's dialogs (entry
' dialog, plan panel, settings, database, info, customer editor, statistics filter). Written from
' the program's calls: the items are stacked top to bottom, each with its label on the left and a
' WinForms editor on the right, and the view reports changes and focus moves of its items.
Imports System.Collections.ObjectModel

Public Class DetailView
    Inherits Control

    Private ReadOnly _items As ItemCollection
    Private ReadOnly _scroll As New VScrollBar
    Private _labelWidth As Integer = 80
    Private _separatorWidth As Integer = 2

    ''' <summary>An item's value really changed, by the user or by code.</summary>
    Public Event ItemChanged As EventHandler(Of ItemEventArgs)
    Public Event ItemGotFocus As EventHandler(Of ItemEventArgs)
    Public Event ItemLostFocus As EventHandler(Of ItemEventArgs)

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        _items = New ItemCollection(Me)
        BackColor = Color.White
        _scroll.Visible = False
        AddHandler _scroll.ValueChanged, AddressOf ScrollMoved
        Controls.Add(_scroll)
    End Sub

    ''' <summary>The items in display order; Items(name) finds one by its Name.</summary>
    Public ReadOnly Property Items As ItemCollection
        Get
            Return _items
        End Get
    End Property

    ''' <summary>Width of the label column; 0 shows no labels.</summary>
    Public Property LabelWidth As Integer
        Get
            Return _labelWidth
        End Get
        Set(ByVal value As Integer)
            _labelWidth = value
            PerformLayout()
        End Set
    End Property

    ''' <summary>Gap between the label and the editor.</summary>
    Public Property SeparatorWidth As Integer
        Get
            Return _separatorWidth
        End Get
        Set(ByVal value As Integer)
            _separatorWidth = value
            PerformLayout()
        End Set
    End Property

    Public Property ScrollbarWidth As Integer
        Get
            Return _scroll.Width
        End Get
        Set(ByVal value As Integer)
            _scroll.Width = value
            PerformLayout()
        End Set
    End Property

    Friend Sub RaiseItemChanged(ByVal item As DetailItem)
        RaiseEvent ItemChanged(Me, New ItemEventArgs(item, _items.IndexOf(item)))
    End Sub

    ''' <summary>Also scrolls the focused item into view.</summary>
    Friend Sub RaiseItemGotFocus(ByVal item As DetailItem)
        Dim b As Rectangle = item.Editor.Bounds
        If _scroll.Visible AndAlso b.Top < 0 Then
            _scroll.Value = Math.Max(0, _scroll.Value + b.Top)
        ElseIf _scroll.Visible AndAlso b.Bottom > ClientSize.Height Then
            _scroll.Value = Math.Min(_scroll.Maximum - _scroll.LargeChange + 1, _scroll.Value + b.Bottom - ClientSize.Height)
        End If
        RaiseEvent ItemGotFocus(Me, New ItemEventArgs(item, _items.IndexOf(item)))
    End Sub

    Friend Sub RaiseItemLostFocus(ByVal item As DetailItem)
        RaiseEvent ItemLostFocus(Me, New ItemEventArgs(item, _items.IndexOf(item)))
    End Sub

    Friend Sub Attach(ByVal item As DetailItem)
        item.Owner = Me
        item.Remember()
        Controls.Add(item.Caption)
        Controls.Add(item.Editor)
        PerformLayout()
    End Sub

    Private Sub ScrollMoved(ByVal sender As Object, ByVal e As EventArgs)
        PerformLayout()
    End Sub

    ''' <summary>Height of an item's row: its Height, or more where the editor cannot be that low.</summary>
    Private Function RowHeight(ByVal it As DetailItem) As Integer
        If it.Spacer Then Return it.Height
        Dim inset As Integer = If(it.Framed, 1, 0)
        it.Editor.Height = Math.Max(it.Height - 2 * inset, 1)
        Return Math.Max(it.Height, it.Editor.Height + 2 * inset)
    End Function

    ''' <summary>Places the visible items one under another, labels left and editors right, with a
    ''' scroll bar when they do not fit.</summary>
    Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
        MyBase.OnLayout(levent)
        Dim total As Integer = 0
        For Each it As DetailItem In _items
            If it.Visible Then total += RowHeight(it)
        Next
        Dim show As Boolean = ClientSize.Height > 0 AndAlso total > ClientSize.Height
        If show Then
            _scroll.SetBounds(ClientSize.Width - _scroll.Width, 0, _scroll.Width, ClientSize.Height)
            _scroll.Maximum = total - 1
            _scroll.LargeChange = ClientSize.Height
            If _scroll.Value > total - ClientSize.Height Then _scroll.Value = total - ClientSize.Height
        End If
        _scroll.Visible = show
        Dim w As Integer = ClientSize.Width - If(show, _scroll.Width, 0)
        Dim y As Integer = If(show, -_scroll.Value, 0)
        Dim x As Integer = If(_labelWidth > 0, _labelWidth + _separatorWidth, 0)
        For Each it As DetailItem In _items
            it.Caption.Visible = it.Visible AndAlso _labelWidth > 0
            it.Editor.Visible = it.Visible AndAlso Not it.Spacer
            If it.Visible Then
                Dim h As Integer = RowHeight(it)
                Dim inset As Integer = If(it.Framed, 1, 0)
                it.Editor.SetBounds(x + inset, y + inset, Math.Max(w - x - 2 * inset, 1), it.Editor.Height)
                it.Caption.SetBounds(0, y, Math.Max(_labelWidth, 0), h)
                y += h
            End If
        Next
        Invalidate()
    End Sub

    ''' <summary>Draws the frame of items whose editor has none of its own.</summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        e.Graphics.Clear(BackColor)
        For Each it As DetailItem In _items
            If it.Editor.Visible AndAlso it.Framed Then
                Dim b As Rectangle = it.Editor.Bounds
                e.Graphics.DrawRectangle(SystemPens.ControlDark, b.X - 1, b.Y - 1, b.Width + 1, b.Height + 1)
            End If
        Next
        MyBase.OnPaint(e)
    End Sub
End Class

''' <summary>The items of a DetailView, by index or by name (Nothing for an unknown name).</summary>
Public Class ItemCollection
    Inherits Collection(Of DetailItem)

    Private ReadOnly _view As DetailView

    Friend Sub New(ByVal view As DetailView)
        _view = view
    End Sub

    Default Public Overloads ReadOnly Property Item(ByVal name As String) As DetailItem
        Get
            For Each it As DetailItem In Me
                If it.Name = name Then Return it
            Next
            Return Nothing
        End Get
    End Property

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As DetailItem)
        MyBase.InsertItem(index, item)
        _view.Attach(item)
    End Sub
End Class

''' <summary>Arguments of the item events: the item, its Name and its position in Items.</summary>
Public Class ItemEventArgs
    Inherits EventArgs

    Private ReadOnly _item As DetailItem
    Private ReadOnly _index As Integer

    Public Sub New(ByVal item As DetailItem, ByVal index As Integer)
        _item = item
        _index = index
    End Sub

    Public ReadOnly Property Item As DetailItem
        Get
            Return _item
        End Get
    End Property

    Public ReadOnly Property Index As Integer
        Get
            Return _index
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return _item.Name
        End Get
    End Property
End Class
