' Stand-in for Resco.Controls.AdvancedList, the template-drawn list of myTimeEasy's screens
' (days and entries of the month, plan, menus, customers and work types, statistics, month
' picker). Written from the program's calls: rows are drawn with their current template (the
' selected one while selected), bound values are formatted by the cells, and a tap raises
' CellClick for the cell under the mouse and then RowSelect. The list never changes the
' selection itself; the program's handlers do that.
Imports System.Collections.ObjectModel
Imports System.Data

Public Class AdvancedList
    Inherits Control

    Private ReadOnly _templates As New Collection(Of RowTemplate)
    Private ReadOnly _rows As RowCollection
    Private ReadOnly _connector As DataConnector
    Private ReadOnly _scroll As New VScrollBar
    Private _selected As Row
    Private _dataSource As Object
    Private _header As HeaderRow
    Private _footer As HeaderRow
    Private _showHeader As Boolean
    Private _showFooter As Boolean
    Private _gridColor As Color = Color.LightGray
    Private _border As Boolean = True
    Private _building As Boolean

    ''' <summary>A cell was tapped. SelectedRow is still the earlier selection while this runs.</summary>
    Public Event CellClick As EventHandler(Of CellEventArgs)
    ''' <summary>A row was tapped (raised after CellClick).</summary>
    Public Event RowSelect As EventHandler(Of RowEventArgs)

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        _rows = New RowCollection(Me)
        _connector = New DataConnector(Me)
        BackColor = Color.White
        _scroll.Visible = False
        AddHandler _scroll.ValueChanged, AddressOf ScrollMoved
        Controls.Add(_scroll)
    End Sub

#Region "Properties"
    Public ReadOnly Property Templates As Collection(Of RowTemplate)
        Get
            Return _templates
        End Get
    End Property

    Public ReadOnly Property DataRows As RowCollection
        Get
            Return _rows
        End Get
    End Property

    ''' <summary>The one selected row, or Nothing.</summary>
    Public ReadOnly Property SelectedRow As Row
        Get
            Return _selected
        End Get
    End Property

    ''' <summary>Template of bound rows that are not selected.</summary>
    Public Property TemplateIndex As Integer
    ''' <summary>Template of bound rows while selected.</summary>
    Public Property SelectedTemplateIndex As Integer
    Public Property SelectionMode As SelectionMode = SelectionMode.FullRow

    ''' <summary>Binding settings; the same two template indexes as the list's own properties.</summary>
    Public ReadOnly Property DbConnector As DataConnector
        Get
            Return _connector
        End Get
    End Property

    ''' <summary>A DataTable. Every assignment, even of the same table, rebuilds the rows: one row
    ''' per table row with the values by column; the column names stay known to the cells.</summary>
    Public Property DataSource As Object
        Get
            Return _dataSource
        End Get
        Set(ByVal value As Object)
            _dataSource = value
            _building = True
            Try
                _rows.Clear()
                Dim table As DataTable = TryCast(value, DataTable)
                If table IsNot Nothing Then
                    For Each dr As System.Data.DataRow In table.Rows
                        If dr.RowState <> DataRowState.Deleted Then
                            Dim r As New Row(TemplateIndex, SelectedTemplateIndex, table.Columns.Count)
                            r.Columns = table.Columns
                            For i As Integer = 0 To table.Columns.Count - 1
                                r(i) = dr(i)
                            Next
                            _rows.Add(r)
                        End If
                    Next
                End If
            Finally
                _building = False
            End Try
            RowsChanged()
        End Set
    End Property

    Public Property HeaderRow As HeaderRow
        Get
            Return _header
        End Get
        Set(ByVal value As HeaderRow)
            _header = value
            RowsChanged()
        End Set
    End Property

    Public Property FooterRow As HeaderRow
        Get
            Return _footer
        End Get
        Set(ByVal value As HeaderRow)
            _footer = value
            RowsChanged()
        End Set
    End Property

    Public Property ShowHeader As Boolean
        Get
            Return _showHeader
        End Get
        Set(ByVal value As Boolean)
            _showHeader = value
            RowsChanged()
        End Set
    End Property

    Public Property ShowFooter As Boolean
        Get
            Return _showFooter
        End Get
        Set(ByVal value As Boolean)
            _showFooter = value
            RowsChanged()
        End Set
    End Property

    ''' <summary>Colour of the 1-pixel line under every row.</summary>
    Public Property GridColor As Color
        Get
            Return _gridColor
        End Get
        Set(ByVal value As Color)
            _gridColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>Frame around the list.</summary>
    Public Property Border As Boolean
        Get
            Return _border
        End Get
        Set(ByVal value As Boolean)
            _border = value
            Invalidate()
        End Set
    End Property

    Public Property ScrollbarWidth As Integer
        Get
            Return _scroll.Width
        End Get
        Set(ByVal value As Integer)
            _scroll.Width = value
            RowsChanged()
        End Set
    End Property
#End Region

#Region "Rows and selection"
    Friend Sub RowsChanged()
        If _building Then Return
        UpdateScroll()
        Invalidate()
    End Sub

    ''' <summary>Keeps a single selection: a newly selected row deselects the earlier one.</summary>
    Friend Sub SelectionChanged(ByVal r As Row)
        If r.Selected Then
            If _selected IsNot Nothing AndAlso _selected IsNot r Then _selected.Deselect()
            _selected = r
        ElseIf _selected Is r Then
            _selected = Nothing
        End If
        RowsChanged()
    End Sub

    Friend Sub RowRemoved(ByVal r As Row)
        If r Is Nothing OrElse r Is _selected Then _selected = Nothing
        RowsChanged()
    End Sub
#End Region

#Region "Layout and painting"
    Private Function TemplateOf(ByVal r As Row) As RowTemplate
        Dim i As Integer = r.CurrentTemplateIndex
        If i < 0 OrElse i >= _templates.Count Then Return Nothing
        Return _templates(i)
    End Function

    Private Function RowWidth() As Integer
        Return ClientSize.Width - If(_scroll.Visible, _scroll.Width, 0)
    End Function

    Private Function Offset() As Integer
        Return If(_scroll.Visible, _scroll.Value, 0)
    End Function

    ''' <summary>Height of a row without its grid line; 0 for a hidden row (template height 0).</summary>
    Private Function HeightOf(ByVal r As Row, ByVal width As Integer) As Integer
        Dim t As RowTemplate = TemplateOf(r)
        If t Is Nothing OrElse t.Height <= 0 Then Return 0
        Dim h As Integer = t.Height
        For i As Integer = 0 To t.CellTemplates.Count - 1
            h = Math.Max(h, t.CellTemplates(i).NeededHeight(r, i, width, Me))
        Next
        Return h
    End Function

    ''' <summary>Height of a row with the grid line below it.</summary>
    Private Function Pitch(ByVal r As Row, ByVal width As Integer) As Integer
        Dim h As Integer = HeightOf(r, width)
        Return If(h > 0, h + 1, 0)
    End Function

    Private Function HeaderHeight() As Integer
        Return If(_showHeader AndAlso _header IsNot Nothing, Pitch(_header, RowWidth()), 0)
    End Function

    Private Function FooterHeight() As Integer
        Return If(_showFooter AndAlso _footer IsNot Nothing, Pitch(_footer, RowWidth()), 0)
    End Function

    ''' <summary>Shows the scroll bar beside the rows (between header and footer) when they do not fit.</summary>
    Private Sub UpdateScroll()
        Dim area As Integer = ClientSize.Height - HeaderHeight() - FooterHeight()
        _scroll.SetBounds(ClientSize.Width - _scroll.Width, HeaderHeight(), _scroll.Width, Math.Max(area, 1))
        Dim total As Integer = 0
        Dim w As Integer = RowWidth()
        For Each r As Row In _rows
            total += Pitch(r, w)
        Next
        If area > 0 AndAlso total > area Then
            _scroll.Maximum = total - 1
            _scroll.LargeChange = area
            _scroll.SmallChange = 16
            If _scroll.Value > total - area Then _scroll.Value = total - area
            _scroll.Visible = True
        Else
            _scroll.Value = 0
            _scroll.Visible = False
        End If
    End Sub

    Private Sub ScrollMoved(ByVal sender As Object, ByVal e As EventArgs)
        Invalidate()
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)
        RowsChanged()
    End Sub

    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        MyBase.OnFontChanged(e)
        RowsChanged()
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        If Not _scroll.Visible Then Return
        Dim v As Integer = _scroll.Value - Math.Sign(e.Delta) * 3 * _scroll.SmallChange
        _scroll.Value = Math.Max(0, Math.Min(v, _scroll.Maximum - _scroll.LargeChange + 1))
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.Clear(BackColor)
        Dim w As Integer = RowWidth()
        Dim hh As Integer = HeaderHeight()
        Dim bottom As Integer = ClientSize.Height - FooterHeight()
        g.SetClip(New Rectangle(0, hh, w, Math.Max(bottom - hh, 0)))
        Dim y As Integer = hh - Offset()
        For Each r As Row In _rows
            Dim h As Integer = HeightOf(r, w)
            If h > 0 Then
                If y + h >= hh AndAlso y < bottom Then DrawRow(g, r, New Rectangle(0, y, w, h))
                y += h + 1
            End If
        Next
        g.ResetClip()
        If hh > 0 Then DrawRow(g, _header, New Rectangle(0, 0, ClientSize.Width, hh - 1))
        If bottom < ClientSize.Height Then DrawRow(g, _footer, New Rectangle(0, bottom, ClientSize.Width, ClientSize.Height - bottom - 1))
        If _border Then g.DrawRectangle(Pens.Black, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>Draws a row with its current template, the template read as it is now.</summary>
    Private Sub DrawRow(ByVal g As Graphics, ByVal r As Row, ByVal rect As Rectangle)
        Dim t As RowTemplate = TemplateOf(r)
        If t Is Nothing Then Return
        Using b As New SolidBrush(If(t.BackColor.IsEmpty, BackColor, t.BackColor))
            g.FillRectangle(b, rect)
        End Using
        For i As Integer = 0 To t.CellTemplates.Count - 1
            Dim c As Cell = t.CellTemplates(i)
            Dim cr As Rectangle = c.Place(rect)
            If cr.Width > 0 AndAlso cr.Height > 0 Then
                Dim state As Drawing2D.GraphicsState = g.Save()
                g.IntersectClip(cr)
                c.Draw(g, cr, r, i, Me)
                g.Restore(state)
            End If
        Next
        Using p As New Pen(_gridColor)
            g.DrawLine(p, rect.Left, rect.Bottom, rect.Right - 1, rect.Bottom)
        End Using
    End Sub
#End Region

#Region "Taps"
    ''' <summary>Row and cell under a point. Where cells overlap, the one added later (drawn on top)
    ''' wins. Returns False outside the rows; cellIndex is -1 where the row has no cell.</summary>
    Private Function HitTest(ByVal pt As Point, ByRef rowIndex As Integer, ByRef cellIndex As Integer) As Boolean
        rowIndex = -1
        cellIndex = -1
        Dim w As Integer = RowWidth()
        Dim hh As Integer = HeaderHeight()
        If pt.X < 0 OrElse pt.X >= w OrElse pt.Y < hh OrElse pt.Y >= ClientSize.Height - FooterHeight() Then Return False
        Dim y As Integer = hh - Offset()
        For i As Integer = 0 To _rows.Count - 1
            Dim h As Integer = HeightOf(_rows(i), w)
            If h > 0 AndAlso pt.Y >= y AndAlso pt.Y <= y + h Then
                rowIndex = i
                Dim t As RowTemplate = TemplateOf(_rows(i))
                For j As Integer = t.CellTemplates.Count - 1 To 0 Step -1
                    If t.CellTemplates(j).Place(New Rectangle(0, y, w, h)).Contains(pt) Then
                        cellIndex = j
                        Exit For
                    End If
                Next
                Return True
            End If
            If h > 0 Then y += h + 1
        Next
        Return False
    End Function

    Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        Tap(e)
    End Sub

    ''' <summary>The second of two quick taps arrives as a double click; it is a tap as well.</summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        Tap(e)
    End Sub

    Private Sub Tap(ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Return
        Dim ri, ci As Integer
        If Not HitTest(e.Location, ri, ci) Then Return
        Dim r As Row = _rows(ri)
        If ci >= 0 Then RaiseEvent CellClick(Me, New CellEventArgs(r, TemplateOf(r).CellTemplates(ci), ri, ci))
        RaiseEvent RowSelect(Me, New RowEventArgs(r, ri))
    End Sub

    ''' <summary>For tests: scrolls the row into view and taps the named cell at a point where it
    ''' is on top, through the same mouse handlers a user's tap runs. False if the row's template
    ''' has no such visible cell.</summary>
    Public Function ClickCell(ByVal rowIndex As Integer, ByVal cellName As String) As Boolean
        Dim r As Row = _rows(rowIndex)
        Dim w As Integer = RowWidth()
        Dim top As Integer = 0
        For i As Integer = 0 To rowIndex - 1
            top += Pitch(_rows(i), w)
        Next
        Dim h As Integer = HeightOf(r, w)
        Dim area As Integer = ClientSize.Height - HeaderHeight() - FooterHeight()
        If _scroll.Visible AndAlso (top < Offset() OrElse top + h > Offset() + area) Then
            _scroll.Value = Math.Min(top, _scroll.Maximum - _scroll.LargeChange + 1)
        End If
        Dim rect As New Rectangle(0, HeaderHeight() - Offset() + top, w, h)
        Dim t As RowTemplate = TemplateOf(r)
        If t Is Nothing Then Return False
        For j As Integer = 0 To t.CellTemplates.Count - 1
            If t.CellTemplates(j).Name = cellName Then
                Dim cr As Rectangle = Rectangle.Intersect(t.CellTemplates(j).Place(rect), New Rectangle(0, 0, w, ClientSize.Height))
                For y As Integer = cr.Top To cr.Bottom - 1
                    For x As Integer = cr.Left To cr.Right - 1
                        Dim ri, ci As Integer
                        If HitTest(New Point(x, y), ri, ci) AndAlso ri = rowIndex AndAlso ci = j Then
                            Dim m As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
                            OnMouseDown(m)
                            OnClick(m)
                            OnMouseClick(m)
                            OnMouseUp(m)
                            Return True
                        End If
                    Next
                Next
            End If
        Next
        Return False
    End Function
#End Region
End Class

''' <summary>The rows of a list (DataRows). An index out of range throws; IndexOf gives -1 for
''' Nothing or a row that is not in the list.</summary>
Public Class RowCollection
    Inherits Collection(Of Row)

    Private ReadOnly _list As AdvancedList

    Friend Sub New(ByVal list As AdvancedList)
        _list = list
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Row)
        MyBase.InsertItem(index, item)
        item.Owner = _list
        If item.Selected Then _list.SelectionChanged(item) Else _list.RowsChanged()
    End Sub

    Protected Overrides Sub RemoveItem(ByVal index As Integer)
        Dim r As Row = Me(index)
        MyBase.RemoveItem(index)
        r.Owner = Nothing
        _list.RowRemoved(r)
    End Sub

    Protected Overrides Sub ClearItems()
        For Each r As Row In Me
            r.Owner = Nothing
        Next
        MyBase.ClearItems()
        _list.RowRemoved(Nothing)
    End Sub
End Class

''' <summary>Binding settings of a list (DbConnector): the templates given to bound rows.</summary>
Public Class DataConnector
    Private ReadOnly _list As AdvancedList

    Friend Sub New(ByVal list As AdvancedList)
        _list = list
    End Sub

    Public Property TemplateIndex As Integer
        Get
            Return _list.TemplateIndex
        End Get
        Set(ByVal value As Integer)
            _list.TemplateIndex = value
        End Set
    End Property

    Public Property SelectedTemplateIndex As Integer
        Get
            Return _list.SelectedTemplateIndex
        End Get
        Set(ByVal value As Integer)
            _list.SelectedTemplateIndex = value
        End Set
    End Property
End Class

''' <summary>Arguments of CellClick: the tapped row, its index in DataRows and the cell.</summary>
Public Class CellEventArgs
    Inherits EventArgs

    Private ReadOnly _row As Row
    Private ReadOnly _cell As Cell
    Private ReadOnly _rowIndex As Integer
    Private ReadOnly _cellIndex As Integer

    Public Sub New(ByVal row As Row, ByVal cell As Cell, ByVal rowIndex As Integer, ByVal cellIndex As Integer)
        _row = row
        _cell = cell
        _rowIndex = rowIndex
        _cellIndex = cellIndex
    End Sub

    Public ReadOnly Property DataRow As Row
        Get
            Return _row
        End Get
    End Property

    Public ReadOnly Property Cell As Cell
        Get
            Return _cell
        End Get
    End Property

    Public ReadOnly Property RowIndex As Integer
        Get
            Return _rowIndex
        End Get
    End Property

    Public ReadOnly Property CellIndex As Integer
        Get
            Return _cellIndex
        End Get
    End Property
End Class

''' <summary>Arguments of RowSelect: the tapped row and its index in DataRows.</summary>
Public Class RowEventArgs
    Inherits EventArgs

    Private ReadOnly _row As Row
    Private ReadOnly _rowIndex As Integer

    Public Sub New(ByVal row As Row, ByVal rowIndex As Integer)
        _row = row
        _rowIndex = rowIndex
    End Sub

    Public ReadOnly Property DataRow As Row
        Get
            Return _row
        End Get
    End Property

    Public ReadOnly Property RowIndex As Integer
        Get
            Return _rowIndex
        End Get
    End Property
End Class
