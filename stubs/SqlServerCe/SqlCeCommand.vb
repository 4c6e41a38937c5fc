' Stands in for System.Data.SqlServerCe.SqlCeCommand: translates the statement (CeDialect), runs it on
' SQLite and reads the whole result at once, so that several readers can be open on one connection and
' writes can run while one is.
Imports Mono.Data.Sqlite

Public Class SqlCeCommand
    Implements IDisposable

    Public Sub New()
    End Sub

    Public Sub New(commandText As String, connection As SqlCeConnection)
        Me.CommandText = commandText
        Me.Connection = connection
    End Sub

    Public Property CommandText As String
    ''' <summary>
    ''' Run never reads CommandType, so TableDirect is handled as statement text, unlike
    ''' SqlCeCommand.
    ''' </summary>
    Public Property CommandType As CommandType = CommandType.Text
    Public Property Connection As SqlCeConnection
    Public ReadOnly Property Parameters As New SqlCeParameterCollection

    Public Function ExecuteNonQuery() As Integer
        Return Run().RecordsAffected
    End Function

    Public Function ExecuteReader() As SqlCeDataReader
        Return New SqlCeDataReader(Run())
    End Function

    ''' <summary>
    ''' The behavior is ignored in this stub, so CommandBehavior.CloseConnection leaves the
    ''' connection open when the reader closes, unlike SqlCeCommand.
    ''' </summary>
    Public Function ExecuteReader(behavior As CommandBehavior) As SqlCeDataReader
        Return ExecuteReader()
    End Function

    ' Nothing when there is no row.
    Public Function ExecuteScalar() As Object
        Dim res = Run()
        If res.Rows.Count = 0 Then Return Nothing
        Return res.Rows(0)(0)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    Friend Function Run() As CeResult
        Dim st As CeStatement = Nothing
        Try
            st = CeDialect.Translate(CommandText, Connection)
            Dim res As New CeResult
            Using cmd As New SqliteCommand(st.Text, Connection.Native)
                For Each p In Parameters.Items
                    Dim v = p.Value
                    If st.DateParams.Contains(p.Name) OrElse TypeOf v Is DateTime Then v = CeDialect.DateText(v)
                    cmd.Parameters.Add(New SqliteParameter(p.Name, If(v, DBNull.Value)))
                Next
                Using r = cmd.ExecuteReader()
                    For i = 0 To r.FieldCount - 1
                        Dim decl = r.GetDataTypeName(i)
                        If decl = "" AndAlso st.Types IsNot Nothing AndAlso i < st.Types.Count Then decl = st.Types(i)
                        res.Names.Add(r.GetName(i))
                        res.Types.Add(decl)
                    Next
                    While r.Read()
                        Dim row(r.FieldCount - 1) As Object
                        For i = 0 To row.Length - 1
                            row(i) = CeDialect.Typed(r.GetValue(i), res.Types(i))
                        Next
                        res.Rows.Add(row)
                    End While
                    res.RecordsAffected = r.RecordsAffected
                End Using
            End Using
            If st.ChangesSchema Then Connection.SchemaChanged()
            Return res
        Catch ex As SqlCeException
            Throw
        Catch ex As Exception
            Throw New SqlCeException(ex.Message, ex, CommandText, If(st Is Nothing, "", st.Text))
        End Try
    End Function
End Class
