''' <summary>
''' Shows details of the last recorded error as a list of name and value rows. On load, setError
''' clears the list and fills eleven rows from the shared values wkExceptionModule,
''' wkExceptionAction and wkSQLException, so these must be set before the form is shown. Rows two to
''' ten all read wkSQLException, and the last four read the first entry of its Errors collection.
''' </summary>
Public Class frm_errorDisplay

#Region "Form Management"

    Private Sub frm_errorDisplay_Load(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load
        setError()

    End Sub

#End Region

#Region "Functions"

    Private Sub setError()
        advL_Error.DataRows.Clear()

        Dim wkRow As Resco.Controls.Row
        Dim intcount As Integer

        ' Indexes 0 to 10 give eleven rows, and each index picks one field. Each row is inserted
        ' at the position equal to its index, so the list keeps this order.
        For intcount = 0 To 10
            wkRow = New Resco.Controls.Row(0, 0, 2)
            Select Case intcount
                Case 0
                    wkRow(0) = "ModuleName"
                    wkRow(1) = wkExceptionModule

                Case 1
                    wkRow(0) = "Action"
                    wkRow(1) = wkExceptionAction

                Case 2
                    wkRow(0) = "Source"
                    wkRow(1) = wkSQLException.Source.ToString

                Case 3
                    wkRow(0) = "Message"
                    wkRow(1) = wkSQLException.Message

                Case 4
                    wkRow(0) = "natError"
                    wkRow(1) = wkSQLException.NativeError.ToString

                Case 5
                    wkRow(0) = "HResult"
                    wkRow(1) = wkSQLException.HResult.ToString

                Case 6
                    wkRow(0) = "Error Count"
                    wkRow(1) = wkSQLException.Errors.Count.ToString

                Case 7
                    wkRow(0) = "errItem"
                    ' Rows 7 to 10 read only Errors(0): its text and then its first three
                    ' ErrorParameters.
                    wkRow(1) = wkSQLException.Errors(0).ToString

                Case 8
                    wkRow(0) = "errItem 1"
                    wkRow(1) = wkSQLException.Errors(0).ErrorParameters(0)

                Case 9
                    wkRow(0) = "errItem 2"
                    wkRow(1) = wkSQLException.Errors(0).ErrorParameters(1)

                Case 10
                    wkRow(0) = "errItem 3"
                    wkRow(1) = wkSQLException.Errors(0).ErrorParameters(2)

            End Select
            advL_Error.DataRows.Insert(intcount, wkRow)
        Next


    End Sub

#End Region

End Class
