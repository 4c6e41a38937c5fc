' Stands in for System.Data.SqlServerCe.SqlCeDataAdapter: fills DataSets and DataTables from its select
' command, with columns typed by the declared column types.
Public Class SqlCeDataAdapter
    Implements IDisposable

    Public Sub New(selectCommandText As String, selectConnection As SqlCeConnection)
        SelectCommand = New SqlCeCommand(selectCommandText, selectConnection)
    End Sub

    Public ReadOnly Property SelectCommand As SqlCeCommand

    ' Creates the named table or appends to it.
    Public Function Fill(dataSet As DataSet, srcTable As String) As Integer
        If Not dataSet.Tables.Contains(srcTable) Then dataSet.Tables.Add(srcTable)
        Return Fill(dataSet.Tables(srcTable))
    End Function

    Public Function Fill(dataTable As DataTable) As Integer
        Dim res = SelectCommand.Run()
        Dim cols(res.Names.Count - 1) As DataColumn
        For i = 0 To cols.Length - 1
            cols(i) = dataTable.Columns(res.Names(i))
            If cols(i) Is Nothing Then cols(i) = dataTable.Columns.Add(res.Names(i), CeDialect.ClrType(res.Types(i)))
        Next
        For Each values In res.Rows
            Dim row = dataTable.NewRow()
            For i = 0 To cols.Length - 1
                row(cols(i)) = values(i)
            Next
            dataTable.Rows.Add(row)
            row.AcceptChanges()
        Next
        Return res.Rows.Count
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
