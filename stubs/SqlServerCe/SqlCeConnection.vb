' Stands in for System.Data.SqlServerCe.SqlCeConnection: opens the database file named in the connection
' string as an SQLite database through Mono.Data.Sqlite; Close releases the file.
Imports System.IO
Imports Mono.Data.Sqlite

Public Class SqlCeConnection
    Private _native As SqliteConnection
    Private ReadOnly _tables As New Dictionary(Of String, List(Of String()))(StringComparer.OrdinalIgnoreCase)

    Public Property ConnectionString As String

    Public Sub Open()
        Try
            _native = OpenFile(FileOf(ConnectionString), False)
        Catch ex As Exception
            Throw New SqlCeException(ex.Message, ex, ConnectionString, "")
        End Try
    End Sub

    Public Sub Close()
        If _native IsNot Nothing Then _native.Dispose()
        _native = Nothing
        _tables.Clear()
    End Sub

    Public ReadOnly Property State As ConnectionState
        Get
            Return If(_native Is Nothing, ConnectionState.Closed, ConnectionState.Open)
        End Get
    End Property

    Friend ReadOnly Property Native As SqliteConnection
        Get
            Return _native
        End Get
    End Property

    ' Name and declared type of each column of a table, in the order of its CREATE TABLE.
    Friend Function Columns(table As String) As List(Of String())
        Dim cols As List(Of String()) = Nothing
        If table Is Nothing Then Return New List(Of String())
        If Not _tables.TryGetValue(table, cols) Then
            cols = New List(Of String())
            Using cmd As New SqliteCommand("SELECT name, type FROM pragma_table_info(@t)", _native)
                cmd.Parameters.Add(New SqliteParameter("@t", table))
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        cols.Add({CStr(r(0)), CStr(r(1))})
                    End While
                End Using
            End Using
            _tables(table) = cols
        End If
        Return cols
    End Function

    Friend Sub SchemaChanged()
        _tables.Clear()
    End Sub

    ' The file in "Data Source = <path>\file.sdf; password = ..." with the machine's separator; the
    ' password is not handed on.
    Friend Shared Function FileOf(connectionString As String) As String
        For Each part In connectionString.Split(";"c)
            Dim eq = part.IndexOf("="c)
            If eq > 0 AndAlso String.Equals(part.Substring(0, eq).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) Then
                Return part.Substring(eq + 1).Trim().Replace("\"c, Path.DirectorySeparatorChar)
            End If
        Next
        Return ""
    End Function

    Friend Shared Function OpenFile(file As String, create As Boolean) As SqliteConnection
        Dim b As New SqliteConnectionStringBuilder()
        b.DataSource = file
        b.FailIfMissing = Not create
        Dim c As New SqliteConnection(b.ToString())
        c.Open()
        Return c
    End Function
End Class
