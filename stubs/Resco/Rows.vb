' Stand-in for Resco.Controls.Row and Resco.Controls.HeaderRow, the rows of an AdvancedList.
' Written from myTimeEasy's use: a row holds values by column, knows its two templates and
' switches between them with Selected; only one row of a list is selected at a time.

''' <summary>One list row: values by column and the templates for the unselected and selected state.</summary>
Public Class Row
    Private _values As Object()
    Private ReadOnly _template As Integer
    Private ReadOnly _selectedTemplate As Integer
    Private _selected As Boolean
    ''' <summary>The list holding the row, set by DataRows.</summary>
    Friend Owner As AdvancedList
    ''' <summary>Columns of the bound table, so that cells can read values by column name.</summary>
    Friend Columns As System.Data.DataColumnCollection

    Public Sub New(ByVal templateIndex As Integer, ByVal selectedTemplateIndex As Integer, ByVal columnCount As Integer)
        _template = templateIndex
        _selectedTemplate = selectedTemplateIndex
        _values = New Object(Math.Max(columnCount, 0) - 1) {}
    End Sub

    ''' <summary>Value of a column; a column that was never set reads as Nothing.</summary>
    Default Public Property Item(ByVal index As Integer) As Object
        Get
            If index < 0 OrElse index >= _values.Length Then Return Nothing
            Return _values(index)
        End Get
        Set(ByVal value As Object)
            If index >= _values.Length Then ReDim Preserve _values(index)
            _values(index) = value
            If Owner IsNot Nothing Then Owner.RowsChanged()
        End Set
    End Property

    ''' <summary>Selecting a row deselects the list's previously selected row.</summary>
    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(ByVal value As Boolean)
            _selected = value
            If Owner IsNot Nothing Then Owner.SelectionChanged(Me)
        End Set
    End Property

    Friend Sub Deselect()
        _selected = False
    End Sub

    Public ReadOnly Property CurrentTemplateIndex As Integer
        Get
            Return If(_selected, _selectedTemplate, _template)
        End Get
    End Property

    Friend Function ColumnOf(ByVal name As String) As Integer
        If Columns Is Nothing Then Return -1
        Return Columns.IndexOf(name)
    End Function
End Class

''' <summary>The header or footer row of a list, drawn with one template.</summary>
Public Class HeaderRow
    Inherits Row

    Public Sub New(ByVal templateIndex As Integer, ByVal data As String())
        MyBase.New(templateIndex, templateIndex, data.Length)
        For i As Integer = 0 To data.Length - 1
            Me(i) = data(i)
        Next
    End Sub
End Class
