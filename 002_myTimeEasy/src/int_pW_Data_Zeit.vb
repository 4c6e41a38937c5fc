' Keeps the day table, the timesheet and three monthly summary tables of a time-tracking database
' in step, using SQL text run on the shared DBaseHandling.conDatabase connection. The day methods
' check and copy a day's timesheet entries. They also create or refresh the tblDay row with the
' day's summed time and amount, and pass that total on to int_pW_Data_Plan. The generate methods
' first delete a month's rows in tblInvoice, tblWorkHeader or tblCostHeader, then walk that
' month's source rows in group order, either adding each row onto an existing summary row or
' inserting a new one. Caught SQL errors are recorded in wkExceptionModule, wkExceptionAction and
' wkSQLException and shown through frm_errorDisplay rather than rethrown, and the SQL text,
' command, reader and DataSet are instance fields that each call overwrites.
#Region "Imports"

Imports System.Data.SqlServerCe
Imports System.Windows.Forms
Imports cylaRia.int.ColorSelector
Imports InTheHand.PocketOutlook

#End Region

Public Class int_pW_Data_Zeit

#Region "Declarations"

    ''' <summary>
    ''' SQL text, command and reader are shared by every method and overwritten by each query, so
    ''' they only ever reflect the most recent statement.
    ''' </summary>
    Dim sSQL As String
    Dim cmdSQL As SqlCeCommand
    ''' <summary>
    ''' duplicateTag keeps this reader open while it runs inserts inside its loop, so nothing in
    ''' that loop may reassign dtr.
    ''' </summary>
    Dim dtr As SqlCeDataReader
    ''' <summary>
    ''' Every catch block sets wkExceptionModule, wkExceptionAction and wkSQLException before
    ''' showing this dialog modally.
    ''' </summary>
    Dim frmError As New frm_errorDisplay
    ''' <summary>
    ''' Receives each day's recalculated time total from insertTag and updateTag.
    ''' </summary>
    Dim int_pW_Plan As New int_pW_Data_Plan
    ''' <summary>
    ''' Last day total from computeDiffTime, written to tblDay as text without seconds.
    ''' </summary>
    Dim wkTotal As TimeSpan
    Dim wkDiff As TimeSpan
    Dim wkNetto As String
    ''' <summary>
    ''' Running amount that computeDiffTime adds each timesheet row's fldNetto to; computeDiffTime
    ''' never resets it, so updateTag zeroes it first to get a single day's sum.
    ''' </summary>
    Dim wkNettoGes As Decimal
    ''' <summary>
    ''' wkNettoGes in the database money format, written unquoted into the tblDay update.
    ''' </summary>
    Dim wkNettoGesX As String

    ''' <summary>
    ''' WHERE fragment for tblInvoice: setSQL builds it with a leading where and the date,
    ''' updateInvoiceData rebuilds it as bare key conditions, and checkInvoiceData appends whatever
    ''' setSQL left.
    ''' </summary>
    Dim sSQL_Mode As String

    ''' <summary>
    ''' The three generate methods replace it with a new DataSet; checkInvoiceDate and
    ''' checkInvoicePayed fill its tblCheckData table.
    ''' </summary>
    Dim dset As New DataSet
    Dim daSelect As SqlCeDataAdapter

#End Region

    ''' <summary>
    ''' Turns a value into text for a quoted SQL literal: Nothing and DBNull give an empty string
    ''' and each single quote is doubled, so it's becomes it''s.
    ''' </summary>
    Private Function sqlText(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return Replace(CStr(value), "'", "''")
    End Function

    ''' <summary>
    ''' Reports through the global coreChoice whether wkVon's day has its tblDay row. Exactly one
    ''' row sets vorhanden. Otherwise, only on the fixed standard date, the user's Yes or No sets ja
    ''' or nein, and on any other date coreChoice keeps its earlier value. No return value is set.
    ''' </summary>
    Public Function duplicateTagCheck(ByVal wkVon As Date)

        msgDuplicateFrom = int_pW_LanguageText.getMessage("msgDuplicateFrom")
        msgDuplicateTo = int_pW_LanguageText.getMessage("msgDuplicateTo")
        msgDuplicateHeader = int_pW_LanguageText.getMessage("msgDuplicateHeader")
        msgStandardDay = int_pW_LanguageText.getMessage("msgStandardDay")

        'erster Test: wkVon darf nur 1 x vorhanden sein
        sSQL = "Select Count(*) From tblDay where Convert(nvarchar(10), fldFrom, 20) = '" & _
                Format(wkVon, "s").Substring(0, 10) & "'"
        ' Convert with style 20 cut to ten characters gives yyyy-mm-dd, and the first ten
        ' characters of the sortable s format give the same text, so rows are counted by calendar
        ' day whatever their time of day.
        cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
        Dim cntSatz As Integer = cmdSQL.ExecuteScalar()
        ' Zero rows and two or more rows both land here.
        If cntSatz <> 1 Then
            If Format(wkVon, "yyyy-MM-dd") = "2000-01-01" Then
                Dim result As DialogResult

                result = MessageBox.Show(msgStandardDay, "", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                If result = Windows.Forms.DialogResult.Yes Then
                    coreChoice = coreChoiceEnum.ja
                ElseIf result = Windows.Forms.DialogResult.No Then
                    coreChoice = coreChoiceEnum.nein
                End If
            End If
        Else
            coreChoice = coreChoiceEnum.vorhanden
        End If
    End Function

    ''' <summary>
    ''' Copies every timesheet entry of wkVon's day onto wkNach's day, keeping each entry's time of
    ''' day and all other fields, then creates wkNach's tblDay row. It returns False with a message
    ''' when wkVon's day does not have exactly one tblDay row or wkNach's day already has exactly
    ''' one. It returns True after the copy.
    ''' </summary>
    Public Function duplicateTag(ByVal wkVon As Date, ByVal wkNach As Date) As Boolean

        msgDuplicateFrom = int_pW_LanguageText.getMessage("msgDuplicateFrom")
        msgDuplicateTo = int_pW_LanguageText.getMessage("msgDuplicateTo")
        msgDuplicateHeader = int_pW_LanguageText.getMessage("msgDuplicateHeader")

        'erster Test: wkVon darf nur 1 x vorhanden sein
        sSQL = "Select Count(*) From tblDay where Convert(nvarchar(10), fldFrom, 20) = '" & _
                Format(wkVon, "s").Substring(0, 10) & "'"
        cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
        Dim cntSatz As Integer = cmdSQL.ExecuteScalar()
        If cntSatz <> 1 Then
            If Format(wkVon, "yyyy-MM-dd") = "2000-01-01" Then
                MessageBox.Show(msgStandardDay, "", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show(msgDuplicateFrom, msgDuplicateHeader, _
                    MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
            Return False
        Else
            'zweiter Test: wkNach darf noch nicht vorhanden sein
            sSQL = "Select Count(*) From tblDay where Convert(nvarchar(10), fldFrom, 20) = '" & _
                    Format(wkNach, "s").Substring(0, 10) & "'"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cntSatz = cmdSQL.ExecuteScalar()
            ' Only a count of exactly one blocks the copy; a target day with zero, or two or more,
            ' tblDay rows lets it go ahead.
            If cntSatz = 1 Then
                MessageBox.Show(msgDuplicateTo, msgDuplicateHeader, _
                    MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Return False
            Else
                Dim wkDatumVon As Date = wkNach, wkDatumNach As Date
                Try
                    sSQL = "Select * from tblTimesheet where Convert(nvarchar(10), fldFrom, 20) = '" & _
                            Format(wkVon, "s").Substring(0, 10) & "'"
                    cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                    dtr = cmdSQL.ExecuteReader()

                    Do While dtr.Read

                        ' Date part from wkNach, time part from the stored entry: an entry from
                        ' 08:30:00 to 12:00:00 is copied as 08:30:00 to 12:00:00 on the target
                        ' day.
                        wkDatumVon = New Date(wkNach.Year, wkNach.Month, wkNach.Day, _
                                                 Date.Parse(dtr("fldFrom")).Hour, _
                                                Date.Parse(dtr("fldFrom")).Minute, _
                                                Date.Parse(dtr("fldFrom")).Second)
                        wkDatumNach = New Date(wkNach.Year, wkNach.Month, wkNach.Day, _
                                                Date.Parse(dtr("fldTo")).Hour, _
                                                Date.Parse(dtr("fldTo")).Minute, _
                                                Date.Parse(dtr("fldTo")).Second)
                        ' Text fields go through sqlText so a quote in a description cannot end
                        ' its literal early.
                        sSQL = "INSERT INTO tblTimeSheet ("
                        sSQL += "fldFrom, fldTo, fldTimeDiff, fldProject, fldWork, fldContract, fldText, fldCustomer, fldStdSatz, fldNetto, fldBreak"
                        sSQL += ") VALUES ('"
                        sSQL &= Format(wkDatumVon, "s") & "', '"
                        sSQL &= Format(wkDatumNach, "s") & "', '"
                        sSQL &= sqlText(dtr("fldTimeDiff")) & "', '"
                        sSQL &= sqlText(dtr("fldProject")) & "', '"
                        sSQL &= sqlText(dtr("fldWork")) & "', '"
                        sSQL &= sqlText(dtr("fldContract")) & "', '"
                        sSQL &= sqlText(dtr("fldText")) & "', '"
                        sSQL &= sqlText(dtr("fldCustomer")) & "', "
                        sSQL &= "@StdSatz, "
                        sSQL &= "@Netto, '" & _
                            sqlText(dtr("fldBreak")) & "')"
                        cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                        ' Rate and amount go over as they are stored, so a decimal comma or an
                        ' empty rate cannot break the VALUES list.
                        cmdSQL.Parameters.Add(New SqlCeParameter("@StdSatz", dtr("fldStdSatz")))
                        cmdSQL.Parameters.Add(New SqlCeParameter("@Netto", dtr("fldNetto")))
                        ' No transaction wraps the loop, so rows inserted before a failing insert
                        ' stay in tblTimeSheet when the catch returns False.
                        cmdSQL.ExecuteNonQuery()
                    Loop
                    dtr.Close()
                Catch ex As SqlCeException
                    If dtr IsNot Nothing Then dtr.Close()
                    wkExceptionModule = Me.GetType.FullName
                    wkExceptionAction = "duplicate tblTimesheet"
                    wkSQLException = ex
                    frmError.ShowDialog()
                    Return False
                End Try
                ' wkDatumVon starts as wkNach and inside the loop holds the From time of the last
                ' copied entry. insertTag stores it as is, so the new tblDay row carries that time
                ' of day, or wkNach's when the day has no entries.
                Call insertTag(wkDatumVon)
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the day after the latest tblDay row in wkDate's month, or wkDate itself when that
    ''' month has no rows or the query fails. If the latest row is on the 14th, the result is the
    ''' 15th; if it is the month's last day, AddDays rolls into the next month.
    ''' </summary>
    Public Function checkLastDay(ByVal wkDate As Date) As Date
        Dim newDate As Date
        Try
            ' The first seven characters, yyyy-MM, select the whole month, and descending order
            ' puts the latest day first.
            sSQL = "Select * from tblDay where Convert(nvarchar(7), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 7) & "'"
            sSQL &= " order by fldFrom desc"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            dtr = cmdSQL.ExecuteReader
            Try
                ' With no rows Read returns False and reading fldFrom throws, which the inner
                ' catch turns into wkDate.
                dtr.Read()
                newDate = dtr("fldFrom")
                newDate = newDate.AddDays(1)
            Catch ex As Exception
                newDate = wkDate
            End Try
            dtr.Close()
        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "get last day entry"
            wkSQLException = ex
            frmError.ShowDialog()
            newDate = wkDate
        End Try
        checkLastDay = newDate
    End Function

    ''' <summary>
    ''' Creates the tblDay row for wkDate's day with the summed fldNetto and summed working time of
    ''' that day's tblTimesheet entries, then passes the time total to the plan data. fldFrom and
    ''' fldTo both receive wkDate unchanged, time of day included. A failing sum query returns False
    ''' before anything is written; otherwise no return value is set.
    ''' </summary>
    Public Function insertTag(ByVal wkDate As Date)

        ' This local string hides the Decimal field of the same name; computeDiffTime adds to the
        ' field, not to this value.
        Dim wkNettoGes As String
        Try
            sSQL = "Select sum(fldNetto) from tblTimesheet"
            sSQL &= " where Convert(nvarchar(10), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 10) & "'"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            wkNettoGes = cmdSQL.ExecuteScalar.ToString
        Catch ex As Exception
            Return False
        End Try

        wkTotal = computeDiffTime(wkDate)
        Try
            sSQL = "INSERT INTO tblDay ("
            sSQL &= "fldFrom, fldTo, fldNetto, fldTimeDiff"
            sSQL &= ") VALUES (@Von, @Bis, @Netto, @Diff)"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.Parameters.Add(New SqlCeParameter("@Von", Format(wkDate, "s")))
            cmdSQL.Parameters.Add(New SqlCeParameter("@Bis", Format(wkDate, "s")))
            ' The sum is empty for a day without entries, which stores 0.
            cmdSQL.Parameters.Add(New SqlCeParameter("@Netto", CDec(IIf(wkNettoGes = "", "0", wkNettoGes))))
            ' TimeSpan text minus its last three characters drops the seconds: 07:45:00 is stored
            ' as 07:45, and a span over a day, 1.02:30:00, as 1.02:30.
            cmdSQL.Parameters.Add(New SqlCeParameter("@Diff", wkTotal.ToString.Substring(0, wkTotal.ToString.Length - 3)))
            cmdSQL.ExecuteNonQuery()

            ' Reached only after the insert succeeded, since an exception jumps straight to the
            ' catch.
            Call int_pW_Plan.updatePlanDatenDiff(wkDate, wkTotal)

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "duplicate tblTimesheet"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Recomputes an existing tblDay row's time and amount from that day's timesheet entries, then
    ''' passes the time total to the plan data even when the update failed.
    ''' </summary>
    Public Function updateTag(ByVal wkDate As Date)

        Try
            ' Must be zeroed before computeDiffTime, which adds each entry's fldNetto onto this
            ' field; without it the amount would also hold sums from earlier calls.
            wkNettoGes = 0

            wkTotal = computeDiffTime(wkDate)

            wkNettoGesX = frmMain.MakeDBMoney(wkNettoGes.ToString)

            Try
                sSQL = "Update tblDay set "
                sSQL &= " fldTimeDiff = '" & _
                            wkTotal.ToString.Substring(0, wkTotal.ToString.Length - 3) & "'"
                ' The amount is written without quotes, as a numeric literal.
                sSQL &= " ,fldNetto = " & wkNettoGesX
                ' Updates every tblDay row on that calendar day, whatever its time of day.
                sSQL &= " where Convert(nvarchar(10), fldFrom, 20) = '" & _
                        Format(wkDate, "s").Substring(0, 10) & "'"
                cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                cmdSQL.ExecuteNonQuery()
            Catch ex As SqlCeException
                wkExceptionModule = Me.GetType.FullName
                wkExceptionAction = "update tblDay timediff"
                wkSQLException = ex
                frmError.ShowDialog()
            End Try

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "get tblTimesheet total Time"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try
        Call int_pW_Plan.updatePlanDatenDiff(wkDate, wkTotal)

    End Function

    ''' <summary>
    ''' Sums fldTimeDiff of all timesheet entries on wkDate's day and returns the total; entries of
    ''' 02:15 and 01:30 give 03:45, and no entries give a zero span. It also adds each entry's
    ''' fldNetto, converted by GetLocalMoney, onto the wkNettoGes field. On a SqlCeException it
    ''' returns the sum so far.
    ''' </summary>
    Public Function computeDiffTime(ByVal wkDate As Date) As TimeSpan
        Dim wkSpan As New TimeSpan
        Try
            sSQL = "Select * from tblTimesheet where Convert(nvarchar(10), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 10) & "'"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            dtr = cmdSQL.ExecuteReader()

            Do While dtr.Read
                wkDiff = TimeSpan.Parse(dtr("fldTimeDiff").ToString)
                wkSpan = wkSpan.Add(wkDiff)

                wkNetto = frm_Main.GetLocalMoney(dtr("fldNetto").ToString, False)
                wkNettoGes += Decimal.Parse(wkNetto)
            Loop
            dtr.Close()
        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "gcompute diff time"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try
        Return wkSpan
    End Function

    ''' <summary>
    ''' Moves the global newDateTimeFrom to the end time of the latest-starting timesheet entry on
    ''' that value's own day, so a next entry can start where that one ended. With no entries on
    ''' that day the value stays unchanged. anzRec only singles out the first row of the descending
    ''' order.
    ''' </summary>
    Public Function getLastPosEntry()
        Dim anzRec As Integer = 0
        Try
            sSQL = "Select * from tblTimesheet where Convert(nvarchar(10), fldFrom, 20) = '" & _
                    Format(newDateTimeFrom, "s").Substring(0, 10) & "'"
            sSQL &= " order by fldFrom desc"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            dtr = cmdSQL.ExecuteReader
            Do While dtr.Read()
                anzRec = anzRec + 1
                If anzRec = 1 Then newDateTimeFrom = dtr("fldTo")

            Loop
            dtr.Close()
        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "get last entry position"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try

    End Function

#Region "Daten für InvoiceData generieren"

    ''' <summary>
    ''' Rebuilds the invoice rows for wkDate's month from tblTimesheet. Each group of customer, plus
    ''' project and contract as actInvoiceMode demands, gets one tblInvoice row holding its summed
    ''' hours and its summed rate-times-hours amount, with fldTax always zero.
    ''' </summary>
    Public Function generateInvoiceData(ByVal wkDate As Date)

        ' Rebuilding from year, month and day drops the time of day, so every invoice row of this
        ' run is stored and matched under that date at midnight.
        wkDate = Date.Parse(wkDate.Year & "-" & wkDate.Month & "-" & wkDate.Day)

        Dim wkTimeDiff As TimeSpan
        Dim wkHours As Decimal
        Dim wkBrutto As String = "0"
        Dim wkMwSt As String = "0"
        Dim wkBetrag As String
        Dim wkInvNetto As String
        Dim wkZeitDiff As String
        Dim daten As DataRow

        ' A fresh DataSet also leaves no old tblCheckData rows for checkInvoicePayed to see.
        dset = New DataSet

        ' When any invoice row of the month already has a number, a date or the paid flag, the
        ' user must confirm; No, the default button, leaves the month untouched.
        If checkInvoicePayed(wkDate) = True Then
            msgText = int_pW_LanguageText.getMessage("msgInvoicePayed")
            msgHeader = int_pW_LanguageText.getMessage("msgInvoiceCheck")

            Dim result As DialogResult

            result = MessageBox.Show(msgText, msgHeader, _
                MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
            If result = Windows.Forms.DialogResult.No Then
                Exit Function
            End If

        End If

        ' The month is emptied before the rebuild, so the check and update below only find rows
        ' created earlier in this same run.
        Call deleteInvoiceData(wkDate)

        Try

            ' Sorting by customer, project and contract keeps each group's rows together; columns
            ' are then read by position: 0 customer, 1 project, 2 contract, 3 time, 4 rate.
            sSQL = "Select fldCustomer, fldProject,  fldContract, fldTimeDiff, fldStdSatz from tblTimesheet"
            sSQL &= " where Convert(nvarchar(7), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 7) & "'"
            sSQL &= " order by fldCustomer, fldProject, fldContract, fldFrom"
            daSelect = New SqlCeDataAdapter(sSQL, DBaseHandling.conDatabase)
            daSelect.Fill(dset, "tblInvoiceData")

            For Each daten In dset.Tables("tblInvoiceData").Rows
                wkTimeDiff = TimeSpan.Parse(daten("fldTimeDiff").ToString)

                ' Entries with no hours are skipped entirely.
                If CDbl(frm_Main.GetLocalMoney(wkTimeDiff.TotalHours.ToString, False)) > 0 Then

                    ' Column 4 changes from rate to amount and column 3 from time text to decimal
                    ' hours: 2:15 at a rate of 80 becomes 2.25 hours and 180.
                    If CDbl(frm_Main.GetLocalMoney(daten(4), False)) > 0 Then
                        wkBetrag = CDbl(frm_Main.GetLocalMoney(daten(4), False)) * _
                            CDbl(frm_Main.GetLocalMoney(wkTimeDiff.TotalHours.ToString, False))

                        daten(4) = CDbl(frm_Main.GetLocalMoney(daten(4), False)) * _
                            CDbl(frm_Main.GetLocalMoney(wkTimeDiff.TotalHours.ToString, False))
                        daten(3) = (frm_Main.GetLocalMoney(wkTimeDiff.TotalHours.ToString, False))

                        daten(4) = frmMain.MakeDBMoney(daten(4))
                        daten(3) = frmMain.MakeDBMoney(daten(3))
                    Else
                        ' Without a positive rate the entry still contributes its hours, with an
                        ' amount of zero.
                        daten(3) = (frm_Main.GetLocalMoney(wkTimeDiff.TotalHours.ToString, False))
                        daten(4) = frmMain.MakeDBMoney("0")
                        wkBetrag = "0"
                        daten(3) = frmMain.MakeDBMoney(daten(3))
                    End If

                    ' checkInvoiceData writes fldBetrag into wkInvNetto, fldBrutto into wkBrutto
                    ' and fldTimeDiff into wkZeitDiff. True means this group already has a row.
                    If checkInvoiceData(wkDate, daten, wkInvNetto, wkBrutto, wkZeitDiff) = True Then
                        ' Adds this entry's hours to the group's stored hours, so column 3 now
                        ' holds the running group total that updateInvoiceData writes.
                        wkHours = Decimal.Parse(frm_Main.GetLocalMoney(wkZeitDiff, False)) + wkTimeDiff.TotalHours
                        daten(3) = frmMain.MakeDBMoney(wkHours)
                        wkMwSt = 0
                        wkBrutto = 0
                        ' The group's stored amount (wkInvNetto) plus this entry's rate times
                        ' hours. A stored 600.00 plus 2:15 at 80 gives 780.
                        wkBetrag = frmMain.MakeDBMoney(CDec(frm_Main.GetLocalMoney(wkInvNetto, False)) + CDec(wkBetrag))
                        Call updateInvoiceData(wkDate, daten, wkMwSt, wkBrutto, wkBetrag)
                    Else
                        wkMwSt = frmMain.MakeDBMoney(wkMwSt)
                        wkBrutto = frmMain.MakeDBMoney(wkBrutto)
                        If wkBetrag = Nothing Then wkBetrag = "0"
                        wkBetrag = frmMain.MakeDBMoney(wkBetrag)
                        Call insertInvoiceData(wkDate, daten, wkMwSt, wkBrutto, wkBetrag)
                    End If
                End If
            Next

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "generate invoiceData"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Looks up the tblInvoice row of dRow's group and returns its fldBetrag, fldBrutto and
    ''' fldTimeDiff through the ByRef arguments. With no matching row ExecuteScalar yields Nothing
    ''' and ToString throws, so the catch returns False with the amount 0. A stored amount that
    ''' reads back as the text 0 also returns False.
    ''' </summary>
    Public Function checkInvoiceData(ByVal wkDate As Date, ByVal dRow As DataRow, _
                        ByRef wkNetto As String, ByRef wkBrutto As String, _
                        ByRef wkZeitDiff As String) As Boolean

        ' setSQL must run first, because all three queries append the sSQL_Mode it leaves.
        setSQL(wkDate, dRow)

        Try
            wkNetto = "0"
            sSQL = "Select fldBetrag from tblInvoice "
            sSQL &= sSQL_Mode
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            wkNetto = cmdSQL.ExecuteScalar.ToString
        Catch ex As Exception
            wkNetto = "0"
            Return False
        End Try

        Try
            wkBrutto = "0"
            sSQL = "Select fldBrutto from tblInvoice "
            sSQL &= sSQL_Mode
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            wkBrutto = cmdSQL.ExecuteScalar.ToString
        Catch ex As Exception
            wkBrutto = "0"
            Return False
        End Try

        Try
            sSQL = "Select fldTimeDiff from tblInvoice "
            sSQL &= sSQL_Mode
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            wkZeitDiff = cmdSQL.ExecuteScalar.ToString
        Catch ex As Exception
            wkZeitDiff = ""
            Return False
        End Try

        If wkNetto = "0" Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Builds the WHERE for one invoice group: the exact midnight fldFrom plus customer; customer
    ''' and project; or customer, project and contract, chosen by actInvoiceMode. For any other mode
    ''' sSQL_Mode keeps its previous text.
    ''' </summary>
    Private Sub setSQL(ByVal wkDate As Date, ByVal dRow As DataRow)

        Select Case actInvoiceMode
            Case actInvModeEnum.KundeProjektAuftrag
                sSQL_Mode = " where fldFrom = '" & Format(wkDate, "s") & "' and "
                sSQL_Mode &= " fldCustomer = '" & sqlText(dRow(0)) & "' and "
                sSQL_Mode &= " fldProject = '" & sqlText(dRow(1)) & "' and "
                sSQL_Mode &= " fldContract = '" & sqlText(dRow(2)) & "'"
            Case actInvModeEnum.KundeProjekt
                sSQL_Mode = " where fldFrom = '" & Format(wkDate, "s") & "' and "
                sSQL_Mode &= " fldCustomer = '" & sqlText(dRow(0)) & "' and "
                sSQL_Mode &= " fldProject = '" & sqlText(dRow(1)) & "'"
            Case actInvModeEnum.Kunde
                sSQL_Mode = " where fldFrom = '" & Format(wkDate, "s") & "' and "
                sSQL_Mode &= " fldCustomer = '" & sqlText(dRow(0)) & "'"
        End Select

    End Sub

    ''' <summary>
    ''' Overwrites the group's tblInvoice row with the new amount, fldMwSt, fldBrutto and hours, and
    ''' resets fldTax to zero. Its key fragment has no leading where, because the date condition is
    ''' written into the statement itself. It also replaces sSQL_Mode, which setSQL rebuilds before
    ''' the next check.
    ''' </summary>
    Public Function updateInvoiceData(ByVal wkDate As Date, ByVal dRow As DataRow, _
                        ByVal wkMwSt As String, ByVal wkBrutto As String, ByVal wkBetrag As String)

        Select Case actInvoiceMode
            Case actInvModeEnum.KundeProjektAuftrag
                sSQL_Mode = " fldCustomer = '" & sqlText(dRow(0)) & "' and "
                sSQL_Mode &= " fldProject = '" & sqlText(dRow(1)) & "' and "
                sSQL_Mode &= " fldContract = '" & sqlText(dRow(2)) & "'"
            Case actInvModeEnum.KundeProjekt
                sSQL_Mode = " fldCustomer = '" & sqlText(dRow(0)) & "' and "
                sSQL_Mode &= " fldProject = '" & sqlText(dRow(1)) & "'"
            Case actInvModeEnum.Kunde
                sSQL_Mode = " fldCustomer = '" & sqlText(dRow(0)) & "'"
        End Select

        Try
            sSQL = "UPDATE tblInvoice "
            sSQL &= "set fldBetrag = '" & wkBetrag & "'"
            sSQL &= ", fldTax = '" & frmMain.MakeDBMoney("0,00") & "'"
            sSQL &= ", fldMwSt = '" & wkMwSt & "'"
            sSQL &= ", fldBrutto = '" & wkBrutto & "'"
            ' dRow(3) holds the summed hours that generateInvoiceData put there.
            sSQL &= ", fldTimeDiff = '" & dRow(3) & "'"
            sSQL &= " where fldFrom = '" & Format(wkDate, "s") & "' and "
            sSQL &= sSQL_Mode
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.ExecuteNonQuery()

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "update invoiceData"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Inserts a new tblInvoice row for the group after blanking, in dRow itself, the project and
    ''' contract that the current mode does not group by, so the stored row carries only the
    ''' grouping keys.
    ''' </summary>
    Public Function insertInvoiceData(ByVal wkDate As Date, ByVal dRow As DataRow, _
            ByVal wkMwSt As String, ByVal wkBrutto As String, ByVal wkBetrag As String)

        Select Case actInvoiceMode
            Case actInvModeEnum.KundeProjektAuftrag
            Case actInvModeEnum.KundeProjekt
                dRow(2) = ""
            Case actInvModeEnum.Kunde
                dRow(1) = ""
                dRow(2) = ""
        End Select

        ' The customer number comes from tblKunden by company name; with no match ExecuteScalar
        ' yields Nothing, ToString throws, and an empty number is stored.
        Dim kundenNr As String
        Try
            sSQL = "Select fldKundenNr from tblKunden "
            sSQL &= " where fldCompanyName = '" & sqlText(dRow(0)) & "'"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            kundenNr = cmdSQL.ExecuteScalar.ToString
        Catch ex As Exception
            kundenNr = ""
        End Try

        Try
            sSQL = "INSERT INTO tblInvoice ("
            sSQL &= "fldFrom, fldTimeDiff, fldCustomer, fldKundenNr, fldProject, fldContract, fldBetrag, fldTax, fldBrutto, fldMwSt"
            sSQL &= ") VALUES ('"
            sSQL &= Format(wkDate, "s") & "', '"
            sSQL &= dRow(3) & "', '"
            sSQL &= sqlText(dRow(0)) & "', '"
            sSQL &= sqlText(kundenNr) & "', '"
            sSQL &= sqlText(dRow(1)) & "', '"
            sSQL &= sqlText(dRow(2)) & "', '"
            sSQL &= wkBetrag & "', '"
            sSQL &= frmMain.MakeDBMoney("0,00") & "', '"
            sSQL &= wkBrutto & "', '"
            sSQL &= wkMwSt & "')"

            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.ExecuteNonQuery()

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "insert invoiceData"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Deletes every tblInvoice row whose fldFrom falls in wkDate's year and month.
    ''' </summary>
    Public Function deleteInvoiceData(ByVal wkDate)
        Try
            sSQL = "DELETE from tblInvoice"
            sSQL &= " where Convert(nvarchar(7), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 7) & "'"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.ExecuteNonQuery()

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "delete tblInvoice"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Returns False as soon as one invoice row of wkDate's month has an empty fldIDate, and True
    ''' otherwise, including when the month has no invoice rows. tblCheckData is emptied first
    ''' because Fill adds to an existing table; the catch covers the case where that table does not
    ''' exist yet.
    ''' </summary>
    Public Function checkInvoiceDate(ByVal wkDate As Date) As Boolean


        Try
            dset.Tables("tblCheckData").Clear()
        Catch EX As Exception
        End Try


        Try
            sSQL = "Select fldIDate from tblInvoice"
            sSQL &= " where Convert(nvarchar(7), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 7) & "'"
            sSQL &= " order by fldCustomer, fldProject, fldContract, fldFrom"
            daSelect = New SqlCeDataAdapter(sSQL, DBaseHandling.conDatabase)
            daSelect.Fill(dset, "tblCheckData")
        Catch EX As Exception
        End Try

        Dim dRow As DataRow
        For Each dRow In dset.Tables("tblCheckData").Rows
            ' DBNull and an empty string both give empty text here.
            If dRow("fldIDate").ToString = "" Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns True when any invoice row of wkDate's month has an invoice number, an invoice date
    ''' or a true paid flag. It does not clear tblCheckData, so it depends on the caller having
    ''' started with a fresh DataSet, as generateInvoiceData does.
    ''' </summary>
    Public Function checkInvoicePayed(ByVal wkDate As Date) As Boolean

        Try
            sSQL = "Select fldINumber, fldIDate, fldIPayed from tblInvoice"
            sSQL &= " where Convert(nvarchar(7), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 7) & "'"
            sSQL &= " order by fldCustomer, fldProject, fldContract, fldFrom"
            daSelect = New SqlCeDataAdapter(sSQL, DBaseHandling.conDatabase)
            daSelect.Fill(dset, "tblCheckData")

        Catch EX As Exception
        End Try

        For Each dRow As DataRow In dset.Tables("tblCheckData").Rows
            Try
                If TypeOf dRow("fldINumber") Is DBNull = False Then Return True
                If TypeOf dRow("fldIDate") Is DBNull = False Then Return True
                ' A null paid flag cannot be compared with True; the exception is caught and the
                ' row counts as not paid.
                If dRow("fldIPayed") = True Then Return True
            Catch ex As Exception

            End Try

        Next

        Return False

    End Function

#End Region

#Region "Daten für WorkHeader generieren"

    ''' <summary>
    ''' Rebuilds tblWorkHeader for wkDate's month as one row per customer and day, holding the
    ''' summed time of that customer's timesheet entries on that day.
    ''' </summary>
    Public Function generateWorkHeader(ByVal wkDate As Date)

        dset = New DataSet
        Call deleteWorkHeader(wkDate)
        Dim daten As DataRow
        Dim wkDiff As TimeSpan
        Dim wkDiffGesamt As String
        Dim wkDiffGesamtNew As TimeSpan

        Try
            sSQL = "Select fldCustomer, fldFrom, fldTimeDiff from tblTimesheet"
            sSQL = sSQL & " where Convert(nvarchar(7), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 7) & "'"
            sSQL &= " order by fldCustomer, fldFrom asc"
            daSelect = New SqlCeDataAdapter(sSQL, DBaseHandling.conDatabase)
            daSelect.Fill(dset, "tblWorkHeader")

            ' dset is fresh, so Tables(0) is the table just filled.
            For Each daten In dset.Tables(0).Rows
                wkDiff = TimeSpan.Parse(daten("fldTimeDiff").ToString)
                ' The entry's full fldFrom is passed, but lookups compare only its date part. All
                ' entries of one day therefore meet in the same row, and the inserted row keeps
                ' the time of that day's first entry.
                If checkWorkHeader(daten("fldFrom"), daten, wkDiffGesamt) = True Then
                    wkDiffGesamtNew = TimeSpan.Parse(wkDiffGesamt)
                    wkDiffGesamtNew = wkDiffGesamtNew.Add(wkDiff)
                    ' Stored as full TimeSpan text: a stored 02:15:00 plus an entry of 01:30
                    ' becomes 03:45:00.
                    wkDiffGesamt = wkDiffGesamtNew.ToString
                    Call updateWorkHeader(daten("fldFrom"), daten, wkDiffGesamt)
                Else
                    wkDiffGesamt = wkDiff.ToString
                    Call insertWorkHeader(daten("fldFrom"), daten, wkDiffGesamt)
                End If
            Next

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "generate workheader"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Returns True with the stored time of the customer's row for that day; with no row
    ''' ExecuteScalar yields Nothing, ToString throws, and the catch returns False with 0.
    ''' </summary>
    Public Function checkWorkHeader(ByVal wkDate As Date, ByVal dRow As DataRow, _
                        ByRef wkDiffGesamt As String) As Boolean

        Try

            sSQL = "Select fldTimeDiff from tblWorkHeader "
            sSQL &= " where Convert(nvarchar(10), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 10) & "'"
            sSQL &= " and fldCustomer = '" & sqlText(dRow(0)) & "'"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            wkDiffGesamt = cmdSQL.ExecuteScalar.ToString
            Return True
        Catch ex As Exception
            wkDiffGesamt = "0"
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the new total into every row of that customer on that calendar day.
    ''' </summary>
    Public Function updateWorkHeader(ByVal wkDate As Date, ByVal dRow As DataRow, _
            ByVal wkDiffGesamt As String)

        Try
            sSQL = "UPDATE tblWorkHeader "
            sSQL &= "set fldTimeDiff = '" & wkDiffGesamt & "'"
            sSQL &= " where Convert(nvarchar(10), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 10) & "'"
            sSQL &= " and fldCustomer = '" & sqlText(dRow(0)) & "'"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.ExecuteNonQuery()

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "update workHeader"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Stores wkDate in the full s format, so the row keeps the time of day it was created from.
    ''' </summary>
    Public Function insertWorkHeader(ByVal wkDate As Date, ByVal dRow As DataRow, _
            ByVal wkDiffGesamt As String)

        Try
            sSQL = "INSERT INTO tblWorkHEader ("
            sSQL &= "fldCustomer, fldFrom, fldTimeDiff"
            sSQL &= ") VALUES ('"
            sSQL &= sqlText(dRow(0)) & "', '"
            sSQL &= Format(wkDate, "s") & "', '"
            sSQL &= wkDiffGesamt & "')"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.ExecuteNonQuery()

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "insert workHeader"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Clears the month so generateWorkHeader starts from an empty month.
    ''' </summary>
    Public Function deleteWorkHeader(ByVal wkDate As Date)

        Try
            sSQL = "DELETE from tblWorkHeader"
            sSQL &= " where Convert(nvarchar(7), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 7) & "'"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.ExecuteNonQuery()

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "delete tblWorkHeader"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try
    End Function

#End Region

#Region "Daten für CostHeader generieren"

    ''' <summary>
    ''' Rebuilds tblCostHeader for wkDate's month from tblSpesen as one row per customer and day
    ''' with the summed fldBetrag. Amounts are read with GetLocalMoney, added as decimals and
    ''' written back with MakeDBMoney, so a stored 12.50 plus an expense of 7.50 gives 20.00.
    ''' </summary>
    Public Function generateCostHeader(ByVal wkDate As Date)

        dset = New DataSet
        Call deleteCostHeader(wkDate)
        Dim daten As DataRow
        Dim wkBetrag As String
        Dim wkBetragGesamt As String
        Dim wkBetragGesamtNew As String

        Try
            sSQL = "Select fldCustomer, fldDate, fldBetrag from tblSpesen"
            sSQL = sSQL & " where Convert(nvarchar(7), fldDate, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 7) & "'"
            sSQL &= " order by fldCustomer, fldDate asc"
            daSelect = New SqlCeDataAdapter(sSQL, DBaseHandling.conDatabase)
            daSelect.Fill(dset, "tblCostHeader")

            For Each daten In dset.Tables(0).Rows
                wkBetrag = frm_Main.GetLocalMoney(daten("fldBetrag"), False)
                ' Only the yyyy-MM-dd part of fldDate is passed; it converts to that date at
                ' midnight for the Date parameter.
                If checkCostHeader(Format(daten("fldDate"), "s").Substring(0, 10), daten, wkBetragGesamt) = True Then
                    wkBetragGesamt = frm_Main.GetLocalMoney(wkBetragGesamt, False)
                    wkBetragGesamtNew = (CDec(wkBetragGesamt) + CDec(wkBetrag))
                    wkBetragGesamtNew = frmMain.MakeDBMoney(wkBetragGesamtNew)
                    Call updateCostHeader(Format(daten("fldDate"), "s").Substring(0, 10), daten, _
                            wkBetragGesamtNew)
                Else
                    wkBetragGesamtNew = frmMain.MakeDBMoney(wkBetrag)
                    Call insertCostHeader(Format(daten("fldDate"), "s").Substring(0, 10), daten, wkBetragGesamtNew)
                End If
            Next

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "generate workheader"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try

    End Function

    ''' <summary>
    ''' Same lookup as checkWorkHeader, on tblCostHeader: no row throws and returns False with 0.
    ''' </summary>
    Public Function checkCostHeader(ByVal wkDate As Date, ByVal dRow As DataRow, _
                        ByRef wkBetragGesamt As String) As Boolean

        Try

            sSQL = "Select fldBetrag from tblCostHeader "
            sSQL &= " where Convert(nvarchar(10), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 10) & "'"
            sSQL &= " and fldCustomer = '" & sqlText(dRow(0)) & "'"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            wkBetragGesamt = cmdSQL.ExecuteScalar.ToString
            Return True
        Catch ex As Exception
            wkBetragGesamt = "0"
            Return False
        End Try
    End Function

    Public Function updateCostHeader(ByVal wkDate As Date, ByVal dRow As DataRow, _
            ByVal wkBetragGesamt As String)

        Try
            sSQL = "UPDATE tblCostHeader "
            sSQL &= "set fldBetrag = '" & wkBetragGesamt & "'"
            sSQL &= " where Convert(nvarchar(10), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 10) & "'"
            sSQL &= " and fldCustomer = '" & sqlText(dRow(0)) & "'"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.ExecuteNonQuery()

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "update costHeader"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Unlike insertWorkHeader, only the date part is stored in fldFrom.
    ''' </summary>
    Public Function insertCostHeader(ByVal wkDate As Date, ByVal dRow As DataRow, _
            ByVal wkBetragGesamt As String)

        Try
            sSQL = "INSERT INTO tblCostHeader ("
            sSQL &= "fldCustomer, fldFrom, fldBetrag"
            sSQL &= ") VALUES ('"
            sSQL &= sqlText(dRow(0)) & "', '"
            sSQL &= Format(wkDate, "s").Substring(0, 10) & "', '"
            sSQL &= wkBetragGesamt & "')"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.ExecuteNonQuery()

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "insert costHeader"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Clears the month so generateCostHeader starts from an empty month.
    ''' </summary>
    Public Function deleteCostHeader(ByVal wkDate As Date)

        Try
            sSQL = "DELETE from tblCostHeader"
            sSQL &= " where Convert(nvarchar(7), fldFrom, 20) = '" & _
                    Format(wkDate, "s").Substring(0, 7) & "'"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.ExecuteNonQuery()

        Catch ex As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "delete tblWorkHeader"
            wkSQLException = ex
            frmError.ShowDialog()
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Returns True when tblTimesheet holds more than five entries; the count text is converted to
    ''' a number for the comparison, so 6 gives True and 5 gives False. Any error returns False.
    ''' </summary>
    Public Function registryCheck() As Boolean
        Try
            sSQL = "Select count(*) from tblTimesheet"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            Dim wkDatenDatei As String = cmdSQL.ExecuteScalar.ToString
            If wkDatenDatei > 5 Then Return True
        Catch ex As Exception
        End Try
        Return False
    End Function

End Class
