' Stands in for System.Data.SqlServerCe.SqlCeException, SqlCeErrorCollection and SqlCeError: every failure
' of the engine behind the stand-in (SQLite, the file, a value that is no date) comes out as this type.
Imports System.Collections.ObjectModel
Imports System.Data.Common
Imports Mono.Data.Sqlite

Public Class SqlCeException
    Inherits DbException

    ' statement: the statement as the program wrote it (or the connection string); translated: as SQLite got it.
    Friend Sub New(message As String, inner As Exception, statement As String, translated As String)
        MyBase.New(message, inner)
        Source = If(inner IsNot Nothing AndAlso inner.Source IsNot Nothing, inner.Source, "System.Data.SqlServerCe")
        If TypeOf inner Is SqliteException Then NativeError = CInt(DirectCast(inner, SqliteException).ErrorCode)
        Errors = New SqlCeErrorCollection({New SqlCeError(message, {If(statement, ""), If(translated, ""), If(inner Is Nothing, "", inner.GetType().Name)})})
    End Sub

    Public ReadOnly Property NativeError As Integer
    Public ReadOnly Property Errors As SqlCeErrorCollection
End Class

Public NotInheritable Class SqlCeErrorCollection
    Inherits ReadOnlyCollection(Of SqlCeError)

    Friend Sub New(errors As SqlCeError())
        MyBase.New(errors)
    End Sub
End Class

Public NotInheritable Class SqlCeError
    Private ReadOnly _message As String

    Friend Sub New(message As String, parameters As String())
        _message = message
        ErrorParameters = parameters
    End Sub

    ' The statement as written, the statement as SQLite got it, and the kind of the underlying error.
    Public ReadOnly Property ErrorParameters As String()

    Public Overrides Function ToString() As String
        Return "SqlCeError: " & _message
    End Function
End Class
