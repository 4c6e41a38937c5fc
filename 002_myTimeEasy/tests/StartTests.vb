Imports System.Data.SqlServerCe

''' <summary>The start creates or opens the database and shows the month.</summary>
Public Class StartTests

    ''' <summary>
    ''' Runs on the program's own connection and returns the first column of the first row as an
    ''' Object, for example a count(*) for CInt.
    ''' </summary>
    Friend Shared Function Scalar(ByVal sql As String) As Object
        Return New SqlCeCommand(sql, DBaseHandling.conDatabase).ExecuteScalar()
    End Function

    <Fact>
    Public Sub FirstStartCreatesTheSampleDataAndShowsItsDays_LaterStartOpensIt()
        OnUi(Sub()
                 Dim helps As New List(Of String)
                 ' Both help messages of a first start are answered OK and their texts collected.
                 StartProgram(True, Press(DialogResult.OK, helps), Press(DialogResult.OK, helps))
                 Assert.True(IO.File.Exists(AppPath() & "\db_myTimeEasy.sdf"))
                 Assert.Equal(2, helps.Count)
                 Assert.Equal(2, CInt(Scalar("select count(*) from tblDay")))
                 Assert.Equal(3, CInt(Scalar("select count(*) from tblTimeSheet")))
                 ' the two days of this month, the first of them opened on its entries
                 Dim shown = frmMain.advL_timeSheet.DataRows
                 ' At least the two days plus the entries of the opened day.
                 Assert.True(shown.Count >= 4)
                 Assert.Equal(Date.Today.Month, CDate(shown(0)(0)).Month)

                 ' The oldest entry by fldAutoID is removed, so reseeded sample data would show 3
                 ' again.
                 Dim cmd As New SqlCeCommand("delete from tblTimeSheet where fldAutoID = (select min(fldAutoID) from tblTimeSheet)", DBaseHandling.conDatabase)
                 cmd.ExecuteNonQuery()
                 StartProgram(False)
                 ' Still 2, so the existing file was opened rather than refilled with sample data.
                 Assert.Equal(2, CInt(Scalar("select count(*) from tblTimeSheet")))
                 Assert.Equal(2, frmMain.advL_timeSheet.DataRows.Count)
             End Sub)
    End Sub

End Class
