' Keeps one tblDayPlan row per planned calendar day, holding the target time (fldPlan), the booked
' actual time (fldIst) and their difference (fldDiff). insertPlanDaten builds a whole month from
' the weekend switches and target time in frmMain.dtlvPlanEdit. updatePlanDaten and
' updatePlanDatenDiff recompute a single day from tblTimesheet, then subtract the target that
' checkPlandatenTag reads back. Days are matched as text: the first 10 characters of Format "s"
' ("yyyy-MM-dd") are compared with Convert(nvarchar(10), fldFrom, 20), and months use 7
' characters. All methods share the class-level command and reader fields and
' DBaseHandling.conDatabase, so their calls must not interleave. Database errors go through the
' module-level wkException variables and the frmError dialog.
Option Strict Off
Imports System.Data.SqlServerCe

Public Class int_pW_Data_Plan

    ''' <summary>
    ''' Every method overwrites sSQL and cmdSQL, and the nested lookups replace cmdSQL while the
    ''' outer reader dtr stays open.
    ''' </summary>
    Dim sSQL As String
    Dim cmdSQL As SqlCeCommand
    ''' <summary>
    ''' dtr serves the timesheet loops, checkPlandatenExist and checkPlandatenTag. The update
    ''' methods close it before calling checkPlandatenTag, so the open timesheet reader is not
    ''' replaced while it is in use.
    ''' </summary>
    Dim dtr As SqlCeDataReader
    ''' <summary>
    ''' dtrCust holds the customer lookup for one timesheet row and is opened and closed inside each
    ''' pass of the outer loop.
    ''' </summary>
    Dim dtrCust As SqlCeDataReader

    ''' <summary>
    ''' One dialog instance is reused for every database error; it is shown modally after
    ''' wkSQLException has been set.
    ''' </summary>
    Dim frmError As New frm_errorDisplay

    '''''''''''''''''''''''
    '' Datanbank Section '
    '''''''''''''''''''''''

    Public Function insertPlanDaten(ByVal wkDate As DateTime) As Boolean

        ' Returns False if the month already has plan rows or an insert fails, and True after
        ' every day of the month has been handled. The month comes from wkDate; its day and time
        ' are ignored.
        Dim intI As Integer
        Dim daysInMonth As Integer = System.DateTime.DaysInMonth(wkDate.Year, wkDate.Month)
        ' A single existing row anywhere in the month blocks the whole insert, so a month is never
        ' filled twice.
        If checkPlandatenExist(wkDate) Then
            MessageBox.Show("Monat vorhanden")
            Return False
        End If

        Dim wkTimeSpan As TimeSpan
        Dim wkTimeSpanIst As TimeSpan
        Dim wkIsDayOn As Boolean
        Dim tmpDatePlan As DateTime
        Dim tmpDateItem As DateTime

        Dim SamstagPlan As Boolean
        Dim SonntagPlan As Boolean

        ' The weekend switches are read once before the loop and apply to every Saturday and
        ' Sunday of the month.
        SamstagPlan = CType(frmMain.dtlvPlanEdit.Items("fldSamstag").Value, Boolean)
        SonntagPlan = CType(frmMain.dtlvPlanEdit.Items("fldSonntag").Value, Boolean)

        wkIsDayOn = False
        Cursor.Current = Cursors.WaitCursor
        For intI = 1 To daysInMonth
            ' Resetting per day keeps one day's booked sum from carrying into the next.
            wkTimeSpanIst = TimeSpan.Zero
            wkTimeSpan = New TimeSpan()

            ''
            '' prüfen ob Werktag
            tmpDatePlan = New DateTime(wkDate.Year, wkDate.Month, intI)
            ' Every day sets wkIsDayOn. Monday to Friday are always planned.
            Select Case tmpDatePlan.DayOfWeek
                Case DayOfWeek.Monday
                    wkIsDayOn = True
                Case DayOfWeek.Tuesday
                    wkIsDayOn = True
                Case DayOfWeek.Wednesday
                    wkIsDayOn = True
                Case DayOfWeek.Thursday
                    wkIsDayOn = True
                Case DayOfWeek.Friday
                    wkIsDayOn = True
                Case DayOfWeek.Saturday
                    '' Samstag
                    If SamstagPlan = True Then
                        wkIsDayOn = True
                    Else
                        wkIsDayOn = False
                    End If
                Case DayOfWeek.Sunday
                    '' Sonntag
                    If SonntagPlan = True Then
                        wkIsDayOn = True
                    Else
                        wkIsDayOn = False
                    End If
            End Select
            If wkIsDayOn Then
                Try
                    ' Format "s" gives "yyyy-MM-ddTHH:mm:ss", so the 10-character prefix is the
                    ' date alone. Style 20 turns fldFrom into the same "yyyy-MM-dd" form, which
                    ' means bookings at any time of that day match.
                    sSQL = "Select fldTimeDiff, fldCustomer from tblTimesheet where Convert(nvarchar(10), fldFrom, 20) = @Tag"
                    cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                    cmdSQL.Parameters.Add(New SqlCeParameter("@Tag", Format(tmpDatePlan, "s").Substring(0, 10)))
                    dtr = cmdSQL.ExecuteReader

                    Do While dtr.Read
                        sSQL = "Select fldCompanyName, fldKundenNr from tblKunden where fldCompanyName =  @Kunde"
                        cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                        ' The booking's customer name is looked up in tblKunden. A booking counts
                        ' only when a customer row has fldKundenNr equal to "True", and it is
                        ' added once for each such row; a name with no customer row adds nothing.
                        cmdSQL.Parameters.Add(New SqlCeParameter("@Kunde", dtr("fldCustomer")))
                        dtrCust = cmdSQL.ExecuteReader
                        Do While dtrCust.Read
                            If dtrCust("fldKundenNr") = "True" Then
                                ' fldTimeDiff is text in TimeSpan form, e.g. "3:00" parses to
                                ' 03:00:00.
                                wkTimeSpanIst = wkTimeSpanIst.Add(TimeSpan.Parse(dtr("fldTimeDiff")))
                            End If
                        Loop
                        dtrCust.Close()
                    Loop
                    dtr.Close()

                Catch exc As Exception
                    ' After a failed sum the day is still inserted below, using whatever was added
                    ' before the failure.
                    wkExceptionModule = Me.GetType.FullName
                    wkExceptionAction = "insert tblDayPlan"
                    ' A failure that is no database error, such as a time value that does not
                    ' convert, has no database details for the error display, so its message shows.
                    wkSQLException = TryCast(exc, SqlCeException)
                    If wkSQLException Is Nothing Then MessageBox.Show(exc.Message, wkExceptionAction) Else frmError.ShowDialog()
                End Try

                ' The target is the control's text converted to a DateTime, and only its time of
                ' day is used, e.g. "8:00" gives 08:00:00.
                tmpDateItem = CType(frmMain.dtlvPlanEdit.Items("fldPlanzeit").Text, DateTime)
                ' The difference is the counted sum minus the target, as updatePlanDaten stores it.
                ' Example: bookings 6:00 + 3:00 against target "8:00" give 01:00.
                wkTimeSpan = wkTimeSpanIst.Subtract(tmpDateItem.TimeOfDay)

                Try
                    sSQL = "INSERT INTO tblDayPlan ("
                    sSQL += "fldFrom, fldPlan, fldIst, fldDiff"
                    sSQL += ") VALUES ("
                    sSQL += "@Von, @Plan, @Ist, @Diff)"
                    cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                    ' fldFrom is stored as the day at midnight, "yyyy-MM-ddT00:00:00".
                    cmdSQL.Parameters.Add(New SqlCeParameter("@Von", Format(tmpDatePlan, "s")))
                    ' fldPlan keeps the target exactly as the text was entered; the update methods
                    ' later parse it back with TimeSpan.Parse.
                    cmdSQL.Parameters.Add(New SqlCeParameter("@Plan", frmMain.dtlvPlanEdit.Items("fldPlanzeit").Text))
                    ' Dropping the last three characters removes the seconds: 09:00:00 becomes
                    ' "09:00", -01:00:00 becomes "-01:00", and a sum over a day such as 1.02:00:00
                    ' becomes "1.02:00".
                    cmdSQL.Parameters.Add(New SqlCeParameter("@Ist", wkTimeSpanIst.ToString.Substring(0, wkTimeSpanIst.ToString.Length - 3)))
                    cmdSQL.Parameters.Add(New SqlCeParameter("@Diff", wkTimeSpan.ToString.Substring(0, wkTimeSpan.ToString.Length - 3)))
                    cmdSQL.ExecuteNonQuery()

                Catch exc As SqlCeException
                    wkExceptionModule = Me.GetType.FullName
                    wkExceptionAction = "insert tblDayPlan"
                    wkSQLException = exc
                    frmError.ShowDialog()
                    Return False
                End Try
            End If
        Next
        Return True
    End Function


    ''' <summary>
    ''' Recomputes fldIst and fldDiff for one day after bookings have changed. A failed sum shows
    ''' its message and returns early; a failed update of the row shows the error dialog. The
    ''' function sets no return value.
    ''' </summary>
    Public Function updatePlanDaten(ByVal wkDate As DateTime)
        ''
        '' Erste Ist berechnung
        ''
        Dim Plan As TimeSpan
        Dim wkDiff As TimeSpan
        Dim wkIst As TimeSpan
        Try
            sSQL = "Select fldTimeDiff, fldCustomer from tblTimesheet where Convert(nvarchar(10), fldFrom, 20) = @Tag"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.Parameters.Add(New SqlCeParameter("@Tag", Format(wkDate, "s").Substring(0, 10)))
            dtr = cmdSQL.ExecuteReader

            Do While dtr.Read
                sSQL = "Select fldCompanyName, fldKundenNr from tblKunden where fldCompanyName =  @Kunde"
                cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                cmdSQL.Parameters.Add(New SqlCeParameter("@Kunde", dtr("fldCustomer")))
                dtrCust = cmdSQL.ExecuteReader
                Do While dtrCust.Read
                    If dtrCust("fldKundenNr") = "True" Then
                        ' The value is converted to text before parsing, e.g. "2:30" becomes
                        ' 02:30:00.
                        wkDiff = TimeSpan.Parse(dtr("fldTimeDiff").ToString)
                        wkIst = wkIst.Add(wkDiff)
                    End If
                Loop
                dtrCust.Close()
            Loop
            dtr.Close()

        Catch exc As Exception
            ' A failed sum shows its message, closes the readers and leaves the day's plan row as it was.
            MessageBox.Show(exc.Message, "update tblPlan")
            If dtrCust IsNot Nothing Then dtrCust.Close()
            If dtr IsNot Nothing Then dtr.Close()
            Exit Function
        End Try

        Try
            ' If the day has no plan row, checkPlandatenTag returns Nothing and the parse throws.
            ' The outer empty catch then skips the update without a message, so the row stays as
            ' it was.
            Plan = TimeSpan.Parse(checkPlandatenTag(wkDate))
            ' wkIst holds the booked sum and wkDiff is reused as booked minus target. Example:
            ' 6:00 + 3:00 booked against 8:00 stores fldIst "09:00" and fldDiff "01:00".
            wkDiff = wkIst.Subtract(Plan)
            Try
                sSQL = "Update tblDayPlan set "
                sSQL += " fldIst = @Ist"
                sSQL += " ,fldDiff = @Diff"
                ' The condition matches by date text, so every row of that day gets the same
                ' values.
                sSQL += " where Convert(nvarchar(10), fldFrom, 20) = @Tag"
                cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                cmdSQL.Parameters.Add(New SqlCeParameter("@Ist", wkIst.ToString.Substring(0, wkIst.ToString.Length - 3)))
                cmdSQL.Parameters.Add(New SqlCeParameter("@Diff", wkDiff.ToString.Substring(0, wkDiff.ToString.Length - 3)))
                cmdSQL.Parameters.Add(New SqlCeParameter("@Tag", Format(wkDate, "s").Substring(0, 10)))
                cmdSQL.ExecuteNonQuery()

            Catch exc As SqlCeException
                wkExceptionModule = Me.GetType.FullName
                wkExceptionAction = "update tblPlan"
                wkSQLException = exc
                frmError.ShowDialog()
            End Try
        Catch exc As Exception
        End Try
    End Function

    ''' <summary>
    ''' Runs the same day recomputation as updatePlanDaten, summing billable timesheet hours and
    ''' storing them with their difference to the day's target. It differs in how a failed sum is
    ''' reported: a database error goes to the error dialog, and any other failure shows its
    ''' message.
    ''' </summary>
    Public Function updatePlanDatenDiff(ByVal wkDate As DateTime, ByVal wkIstDiff As TimeSpan)
        Dim Plan As TimeSpan
        Dim wkDiff As TimeSpan
        Dim wkIst As TimeSpan

        Try
            sSQL = "Select fldTimeDiff, fldCustomer from tblTimesheet where Convert(nvarchar(10), fldFrom, 20) = @Tag"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.Parameters.Add(New SqlCeParameter("@Tag", Format(wkDate, "s").Substring(0, 10)))
            dtr = cmdSQL.ExecuteReader

            Do While dtr.Read
                sSQL = "Select fldCompanyName, fldKundenNr from tblKunden where fldCompanyName =  @Kunde"
                cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                cmdSQL.Parameters.Add(New SqlCeParameter("@Kunde", dtr("fldCustomer")))
                dtrCust = cmdSQL.ExecuteReader
                Do While dtrCust.Read
                    If dtrCust("fldKundenNr") = "True" Then
                        wkDiff = wkDiff.Add(TimeSpan.Parse(dtr("fldTimeDiff")))
                        wkIst = wkIst.Add(TimeSpan.Parse(dtr("fldTimeDiff")))
                    End If
                Loop
                dtrCust.Close()
            Loop
            dtr.Close()

        Catch exc As Exception
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "insert tblDayPlan"
            ' As in insertPlanDaten, a failure that is no database error shows its message.
            wkSQLException = TryCast(exc, SqlCeException)
            If wkSQLException Is Nothing Then MessageBox.Show(exc.Message, wkExceptionAction) Else frmError.ShowDialog()
            ' As in updatePlanDaten, a failed sum leaves the day's plan row as it was.
            If dtrCust IsNot Nothing Then dtrCust.Close()
            If dtr IsNot Nothing Then dtr.Close()
            Exit Function
        End Try

        Try
            ' As in updatePlanDaten, a day without a plan row makes this parse throw, and the
            ' outer catch skips the update silently.
            Plan = TimeSpan.Parse(checkPlandatenTag(wkDate))
            ' wkDiff and wkIst add up the same billable hours. wkDiff then becomes the
            ' difference to the target, while wkIst stays the booked total.
            wkDiff = wkDiff.Subtract(Plan)
            Try
                sSQL = "Update tblDayPlan set "
                sSQL += " fldIst = @Ist"
                sSQL += " ,fldDiff = @Diff"
                sSQL += " where Convert(nvarchar(10), fldFrom, 20) = @Tag"
                cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                cmdSQL.Parameters.Add(New SqlCeParameter("@Ist", wkIst.ToString.Substring(0, wkIst.ToString.Length - 3)))
                cmdSQL.Parameters.Add(New SqlCeParameter("@Diff", wkDiff.ToString.Substring(0, wkDiff.ToString.Length - 3)))
                cmdSQL.Parameters.Add(New SqlCeParameter("@Tag", Format(wkDate, "s").Substring(0, 10)))
                cmdSQL.ExecuteNonQuery()

            Catch exc As SqlCeException
                wkExceptionModule = Me.GetType.FullName
                wkExceptionAction = "update tblPlan"
                wkSQLException = exc
                frmError.ShowDialog()
            End Try
        Catch exc As Exception
        End Try
    End Function

    Public Function updatePlanDatenScreen(ByVal wkDate As DateTime, ByVal wkDiff As TimeSpan)
    End Function

    ''' <summary>
    ''' Asks the user for confirmation first. Yes deletes every plan row of wkDate's month and
    ''' returns True, or False on a database error. No deletes nothing and returns the Boolean
    ''' default False.
    ''' </summary>
    Public Function deletePlanDaten(ByVal wkDate As DateTime) As Boolean
        ''
        '' Sicherheitsabfrage starten.
        ''
        Dim result As DialogResult

        result = MessageBox.Show(msgDelMessagePlan, _
                                       msgDelHeader, _
                                        MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Question, _
                                        MessageBoxDefaultButton.Button1)
        If result = DialogResult.Yes Then
            Try
                ' The 7-character prefix "yyyy-MM" matches every day of the month, whatever day
                ' wkDate itself names.
                sSQL = "Delete from tblDayPlan where Convert(nvarchar(7), fldFrom, 20) = @Monat"
                cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                cmdSQL.Parameters.Add(New SqlCeParameter("@Monat", Format(wkDate, "s").Substring(0, 7)))
                cmdSQL.ExecuteNonQuery()

            Catch exc As SqlCeException
                wkExceptionModule = Me.GetType.FullName
                wkExceptionAction = "delete tblDayPlan"
                wkSQLException = exc
                frmError.ShowDialog()
                Return False
            End Try
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sets the booked time and difference of the selected day to "0:00" and leaves fldPlan
    ''' untouched. A day without a row is simply not changed.
    ''' </summary>
    Public Function resetPlanDaten(ByVal wkDate As DateTime)
        ''
        '' Update Bewegungsdaten lediglich ausgewählten Tag.
        ''
        Try
            sSQL = "Update tblDayPlan set "
            ' "0:00" is shorter than the "hh:mm" text the update methods write, but TimeSpan.Parse
            ' reads both forms.
            sSQL += " fldIst = '0:00'"
            sSQL += " ,fldDiff = '0:00'"
            sSQL += " where Convert(nvarchar(10), fldFrom, 20) = @Tag"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.Parameters.Add(New SqlCeParameter("@Tag", Format(wkDate, "s").Substring(0, 10)))
            cmdSQL.ExecuteNonQuery()

        Catch exc As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "update tblPlan"
            wkSQLException = exc
            frmError.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Returns True when any tblDayPlan row exists in wkDate's month. A database error shows the
    ''' dialog and the method returns False.
    ''' </summary>
    Public Function checkPlandatenExist(ByVal wkDate As DateTime) As Boolean
        ''
        '' Prüft ob Daten bereits im Plan vorhanden sind.
        ''

        Dim blnExist As Boolean = False
        Try
            sSQL = "Select * from tblDayPlan where Convert(nvarchar(7), fldFrom, 20) = @Monat"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.Parameters.Add(New SqlCeParameter("@Monat", Format(wkDate, "s").Substring(0, 7)))
            dtr = cmdSQL.ExecuteReader

            ' Every matching row is read, but one row is enough to set the result.
            Do While dtr.Read
                blnExist = True
            Loop
            dtr.Close()
        Catch exc As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "select tblDayPlan for precheck"
            wkSQLException = exc
            frmError.ShowDialog()
        End Try
        Return blnExist
    End Function

    ''' <summary>
    ''' Despite its comment, returns the stored target text (fldPlan) for wkDate's day rather than a
    ''' yes/no answer. The update methods parse this value as their target.
    ''' </summary>
    Public Function checkPlandatenTag(ByVal wkDate As DateTime) As String
        ''
        '' Prüft ob Daten bereits im Plan vorhanden sind.
        ''
        Try
            sSQL = "Select * from tblDayPlan where Convert(nvarchar(10), fldFrom, 20) = @Tag"
            cmdSQL = New SqlCeCommand(sSQL, DBaseHandling.conDatabase)
            cmdSQL.Parameters.Add(New SqlCeParameter("@Tag", Format(wkDate, "s").Substring(0, 10)))
            dtr = cmdSQL.ExecuteReader

            ' Returns fldPlan of the first matching row, closing the reader first.
            Do While dtr.Read
                ' When several rows share the day, only the first one read is used.
                checkPlandatenTag = CType(dtr("fldPlan"), String)
                dtr.Close()
                Return checkPlandatenTag
            Loop
            dtr.Close()
        Catch exc As SqlCeException
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "select tblDayPlan spec. day"
            wkSQLException = exc
            frmError.ShowDialog()
        End Try
        ' Nothing is returned both when the day has no row and after a database error. Callers
        ' that parse this value then throw.
        Return Nothing
    End Function

End Class
