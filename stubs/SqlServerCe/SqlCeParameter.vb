' Stands in for System.Data.SqlServerCe.SqlCeParameter and SqlCeParameterCollection: named values
' (@name) that SqlCeCommand binds to the SQLite statement.
Public Class SqlCeParameter
    Friend ReadOnly Name As String
    Friend ReadOnly Value As Object

    Public Sub New(parameterName As String, value As Object)
        Name = parameterName
        Me.Value = value
    End Sub
End Class

Public Class SqlCeParameterCollection
    Friend ReadOnly Items As New List(Of SqlCeParameter)

    Public Function Add(value As SqlCeParameter) As SqlCeParameter
        Items.Add(value)
        Return value
    End Function

    Public Function AddWithValue(parameterName As String, value As Object) As SqlCeParameter
        Return Add(New SqlCeParameter(parameterName, value))
    End Function

    Public Sub Clear()
        Items.Clear()
    End Sub
End Class
