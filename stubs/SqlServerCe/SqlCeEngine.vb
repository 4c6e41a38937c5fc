' Stands in for System.Data.SqlServerCe.SqlCeEngine: creates the database file (an SQLite database) and
' writes compacted copies of it.
Imports Mono.Data.Sqlite

Public Class SqlCeEngine
    Implements IDisposable

    Private ReadOnly _connectionString As String

    Public Sub New(connectionString As String)
        _connectionString = connectionString
    End Sub

    ' Fails if the file already exists.
    Public Sub CreateDatabase()
        Dim file = SqlCeConnection.FileOf(_connectionString)
        Try
            If IO.File.Exists(file) Then Throw New IO.IOException("The database file already exists: " & file)
            SqlCeConnection.OpenFile(file, True).Dispose()
        Catch ex As Exception
            Throw New SqlCeException(ex.Message, ex, _connectionString, "")
        End Try
    End Sub

    ' Writes a compacted copy of the database to the destination; the source stays as it is.
    Public Sub Compact(destConnectionString As String)
        Try
            Using c = SqlCeConnection.OpenFile(SqlCeConnection.FileOf(_connectionString), False),
                  cmd As New SqliteCommand("VACUUM INTO @file", c)
                cmd.Parameters.Add(New SqliteParameter("@file", SqlCeConnection.FileOf(destConnectionString)))
                cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Throw New SqlCeException(ex.Message, ex, destConnectionString, "")
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
