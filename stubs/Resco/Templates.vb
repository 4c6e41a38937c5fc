' Stand-in for the row templates and cells of Resco.Controls.AdvancedList (RowTemplate, TextCell,
' ImageCell, SeparatorCell and their CellSource). Written from how myTimeEasy uses them: templates
' and cells are shared by all rows and may be changed at run time, so the list reads them when it
' paints and never copies them into the rows.
Imports System.Collections.ObjectModel

''' <summary>Layout of one kind of row: height, background and the cells drawn on it.</summary>
Public Class RowTemplate
    Private ReadOnly _cells As New Collection(Of Cell)

    ''' <summary>Row height in pixels; 0 hides rows that use this template.</summary>
    Public Property Height As Integer = 16
    Public Property Name As String = ""
    ''' <summary>Row background; Color.Empty uses the list's BackColor.</summary>
    Public Property BackColor As Color = Color.Empty

    Public ReadOnly Property CellTemplates As Collection(Of Cell)
        Get
            Return _cells
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Cell
        Get
            Return _cells(index)
        End Get
    End Property
End Class

''' <summary>Where a cell takes its value from. The last property set decides.</summary>
Public Class CellSource
    Friend Enum Kind
        Own
        Constant
        Index
        Name
    End Enum

    Private _kind As Kind = Kind.Own
    Private _constant As String
    Private _index As Integer = -1
    Private _name As String

    Public Property ConstantData As String
        Get
            Return _constant
        End Get
        Set(ByVal value As String)
            _constant = value
            _kind = Kind.Constant
        End Set
    End Property

    Public Property ColumnIndex As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
            _kind = If(value < 0, Kind.Own, Kind.Index)
        End Set
    End Property

    Public Property ColumnName As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
            _kind = If(String.IsNullOrEmpty(value), Kind.Own, Kind.Name)
        End Set
    End Property

    ''' <summary>The value for this cell on the given row. Without a source a cell reads the column
    ''' with its own index in the template.</summary>
    Friend Function GetValue(ByVal row As Row, ByVal cellIndex As Integer) As Object
        Select Case _kind
            Case Kind.Constant
                Return _constant
            Case Kind.Index
                Return row(_index)
            Case Kind.Name
                Dim i As Integer = row.ColumnOf(_name)
                If i < 0 Then Return Nothing
                Return row(i)
            Case Else
                Return row(cellIndex)
        End Select
    End Function
End Class

''' <summary>Common part of all cells: name, place in the row and value source.</summary>
Public MustInherit Class Cell
    Private ReadOnly _source As New CellSource

    Public Property Name As String = ""
    ''' <summary>Place in the row. Width -1 reaches to the right edge; an empty rectangle hides the cell.</summary>
    Public Property Bounds As Rectangle
    ''' <summary>The cell (and its row) grows downwards to fit its content.</summary>
    Public Property AutoHeight As Boolean

    Public ReadOnly Property CellSource As CellSource
        Get
            Return _source
        End Get
    End Property

    ''' <summary>The cell's rectangle within a row drawn at rowRect.</summary>
    Friend Function Place(ByVal rowRect As Rectangle) As Rectangle
        Dim b As Rectangle = Bounds
        Dim w As Integer = If(b.Width = -1, rowRect.Width - b.X, b.Width)
        Dim h As Integer = If(AutoHeight, rowRect.Height - b.Y, b.Height)
        Return New Rectangle(rowRect.X + b.X, rowRect.Y + b.Y, w, h)
    End Function

    ''' <summary>Height the row needs for this cell's content (AutoHeight cells only).</summary>
    Friend Overridable Function NeededHeight(ByVal row As Row, ByVal index As Integer, ByVal rowWidth As Integer, ByVal list As AdvancedList) As Integer
        Return 0
    End Function

    Friend MustOverride Sub Draw(ByVal g As Graphics, ByVal r As Rectangle, ByVal row As Row, ByVal index As Integer, ByVal list As AdvancedList)
End Class

''' <summary>A cell showing a value as text, formatted with FormatString ("{0:HH:mm}" and so on).</summary>
Public Class TextCell
    Inherits Cell

    Public Property FormatString As String = ""
    Public Property Alignment As Alignment = Alignment.TopLeft
    ''' <summary>Nothing uses the list's Font.</summary>
    Public Property TextFont As Font
    Public Property ForeColor As Color = Color.Empty
    Public Property BackColor As Color = Color.Empty

    Friend Function TextFor(ByVal row As Row, ByVal index As Integer) As String
        Dim v As Object = CellSource.GetValue(row, index)
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
        If String.IsNullOrEmpty(FormatString) Then Return v.ToString()
        Try
            Return String.Format(FormatString, v)
        Catch ex As FormatException
            Return v.ToString()
        End Try
    End Function

    Private Function Flags() As TextFormatFlags
        Dim f As TextFormatFlags = TextFormatFlags.NoPrefix
        If AutoHeight Then Return f Or TextFormatFlags.WordBreak
        f = f Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis
        Select Case Alignment
            Case Alignment.MiddleLeft
                f = f Or TextFormatFlags.VerticalCenter
            Case Alignment.BottomLeft
                f = f Or TextFormatFlags.Bottom
            Case Alignment.BottomRight
                f = f Or TextFormatFlags.Bottom Or TextFormatFlags.Right
        End Select
        Return f
    End Function

    Friend Overrides Function NeededHeight(ByVal row As Row, ByVal index As Integer, ByVal rowWidth As Integer, ByVal list As AdvancedList) As Integer
        If Not AutoHeight Then Return 0
        Dim w As Integer = If(Bounds.Width = -1, rowWidth - Bounds.X, Bounds.Width)
        If w <= 0 Then Return 0
        Dim sz As Size = TextRenderer.MeasureText(TextFor(row, index), If(TextFont, list.Font), New Size(w, Integer.MaxValue), Flags())
        Return Bounds.Y + sz.Height
    End Function

    Friend Overrides Sub Draw(ByVal g As Graphics, ByVal r As Rectangle, ByVal row As Row, ByVal index As Integer, ByVal list As AdvancedList)
        If Not BackColor.IsEmpty Then
            Using b As New SolidBrush(BackColor)
                g.FillRectangle(b, r)
            End Using
        End If
        TextRenderer.DrawText(g, TextFor(row, index), If(TextFont, list.Font), r, If(ForeColor.IsEmpty, list.ForeColor, ForeColor), Flags())
    End Sub
End Class

''' <summary>A cell showing one picture of an ImageList at its top left corner (cut to the cell).
''' A numeric value picks the picture; otherwise ImageIndex does; -1 shows none.</summary>
Public Class ImageCell
    Inherits Cell

    Public Property ImageList As ImageList
    Public Property ImageIndex As Integer = -1
    Public Property AutoTransparent As Boolean
    Public Property Border As BorderType = BorderType.None

    Friend Function IndexFor(ByVal row As Row, ByVal index As Integer) As Integer
        Dim v As Object = CellSource.GetValue(row, index)
        If v IsNot Nothing AndAlso Not TypeOf v Is DBNull AndAlso IsNumeric(v) Then Return CInt(v)
        Return ImageIndex
    End Function

    Friend Overrides Sub Draw(ByVal g As Graphics, ByVal r As Rectangle, ByVal row As Row, ByVal index As Integer, ByVal list As AdvancedList)
        Dim i As Integer = IndexFor(row, index)
        If ImageList IsNot Nothing AndAlso i >= 0 AndAlso i < ImageList.Images.Count Then
            Dim img As Image = ImageList.Images(i)
            g.DrawImage(img, r.X, r.Y, img.Width, img.Height)
        End If
        If Border = BorderType.Solid Then
            Using p As New Pen(list.ForeColor)
                g.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1)
            End Using
        End If
    End Sub
End Class

''' <summary>A vertical divider line at the left edge of its bounds.</summary>
Public Class SeparatorCell
    Inherits Cell

    Friend Overrides Sub Draw(ByVal g As Graphics, ByVal r As Rectangle, ByVal row As Row, ByVal index As Integer, ByVal list As AdvancedList)
        Using p As New Pen(list.GridColor)
            g.DrawLine(p, r.X, r.Y, r.X, r.Bottom - 1)
        End Using
    End Sub
End Class
