' Stands in for System.Data.SqlServerCe.SqlCeTransaction: the program only declares a variable of it.
Public NotInheritable Class SqlCeTransaction
    Private Sub New()
    End Sub
End Class
