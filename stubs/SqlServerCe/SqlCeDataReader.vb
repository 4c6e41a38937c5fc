' Stands in for System.Data.SqlServerCe.SqlCeDataReader: walks a result that SqlCeCommand has already
' read in full, with values typed as SQL Server Compact returns them.
Imports System.Data.SqlTypes

Public Class SqlCeDataReader
    Implements IDisposable

    Private ReadOnly _result As CeResult
    Private _row As Integer = -1

    Friend Sub New(result As CeResult)
        _result = result
    End Sub

    Public Function Read() As Boolean
        _row += 1
        Return _row < _result.Rows.Count
    End Function

    Default Public ReadOnly Property Item(ordinal As Integer) As Object
        Get
            Return _result.Rows(_row)(ordinal)
        End Get
    End Property

    Default Public ReadOnly Property Item(name As String) As Object
        Get
            Dim i = _result.Names.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then Throw New IndexOutOfRangeException(name)
            Return Item(i)
        End Get
    End Property

    Public Function GetInt32(ordinal As Integer) As Integer
        Return CInt(Item(ordinal))
    End Function

    Public Function GetSqlString(ordinal As Integer) As SqlString
        If TypeOf Item(ordinal) Is DBNull Then Return SqlString.Null
        Return New SqlString(CStr(Item(ordinal)))
    End Function

    Public Function GetSqlDateTime(ordinal As Integer) As SqlDateTime
        If TypeOf Item(ordinal) Is DBNull Then Return SqlDateTime.Null
        Return New SqlDateTime(CDate(Item(ordinal)))
    End Function

    Public Function GetSqlDecimal(ordinal As Integer) As SqlDecimal
        If TypeOf Item(ordinal) Is DBNull Then Return SqlDecimal.Null
        Return New SqlDecimal(CDec(Item(ordinal)))
    End Function

    ' The result is already read in full, so there is nothing to release.
    Public Sub Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

' The columns (names, declared types) and typed rows of one statement.
Friend Class CeResult
    Public ReadOnly Names As New List(Of String)
    Public ReadOnly Types As New List(Of String)
    Public ReadOnly Rows As New List(Of Object())
    Public RecordsAffected As Integer
End Class
