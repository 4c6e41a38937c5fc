Imports System.Data.SqlServerCe

''' <summary>Record a new entry, edit an entry, and the trial limit on saving.</summary>
Public Class EntryTests

    ''' <summary>
    ''' Holds the first exception thrown by an answer that Soon posted. Such an exception would
    ''' otherwise be lost in the dialog's message loop. Dialog clears it before opening the dialog
    ''' and rethrows it once WithDialogs returns, so the test fails on the real cause.
    ''' </summary>
    Private Shared failed As Exception

    Private Shared Function Scalar(ByVal sql As String) As Object
        Return StartTests.Scalar(sql)
    End Function

    Private Shared Function Entries() As Integer
        ' Counts every timesheet entry. The tests expect 3 right after StartFresh, so each saved
        ' entry adds one to that count.
        Return CInt(Scalar("select count(*) from tblTimeSheet"))
    End Function

    ''' <summary>fldTimeDiff and fldNetto of the tblDay row of the given day of this month.</summary>
    Private Shared Function DayRow(ByVal day As Integer) As String
        ' Style 20 converts fldFrom to "yyyy-mm-dd hh:mi:ss". Cutting that to nvarchar(10) leaves
        ' only the date, which is compared with the parameter formatted the same way, so the time
        ' of day does not matter.
        Dim cmd As New SqlCeCommand("select fldTimeDiff, fldNetto from tblDay where Convert(nvarchar(10), fldFrom, 20) = @d", DBaseHandling.conDatabase)
        cmd.Parameters.Add(New SqlCeParameter("@d", Format(New Date(Date.Today.Year, Date.Today.Month, day), "yyyy-MM-dd")))
        Using r = cmd.ExecuteReader()
            ' The tests use "none" to check that a refused entry created no day row.
            If Not r.Read() Then Return "none"
            ' The net amount is formatted with the invariant culture, so "450.00" does not depend
            ' on the machine's decimal separator. The time is returned as stored, which is why
            ' both "9:00" and "04:00" appear in the asserts.
            Return CStr(r(0)) & " " & CDec(r(1)).ToString("0.00", Globalization.CultureInfo.InvariantCulture)
        End Using
    End Function

    Private Shared Function At(ByVal day As Integer, ByVal hours As Double) As Date
        ' The date is built from the current month, so At(10, 12.5) is the 10th at 12:30.
        Return New Date(Date.Today.Year, Date.Today.Month, day).AddHours(hours)
    End Function

    ''' <summary>
    ''' Runs an answer from the dialog's own message loop, not inside the harness's timer tick:
    ''' Mono does not fire a timer again while its Tick runs, so the dialogs the answer opens (the
    ''' category list, message boxes) would never be answered.
    ''' </summary>
    Private Shared Function Soon(ByVal answer As Action(Of Form)) As Action(Of Form)
        ' BeginInvoke queues the answer on the form's own message loop instead of running it right
        ' away.
        Return Sub(f) f.BeginInvoke(New MethodInvoker(Sub()
                                                          Try
                                                              answer(f)
                                                          Catch ex As Exception
                                                              ' Only the first failure is kept, so a later
                                                              ' exception from the cleanup cannot hide the cause.
                                                              failed = If(failed, ex)
                                                              ' Button 0 cancels the entry dialog. This ends its
                                                              ' modal loop so WithDialogs can return instead of
                                                              ' waiting for an answer that will never come.
                                                              If f.Visible Then TapToolbar(CType(f, frm_TimesheetNew).toolBar_Control, 0)
                                                          End Try
                                                      End Sub))
    End Function

    ''' <summary>Opens the entry dialog with act and fills and saves it with entry (run Soon).</summary>
    Private Shared Sub Dialog(ByVal act As Action, ByVal entry As Action(Of frm_TimesheetNew), ByVal ParamArray more() As Action(Of Form))
        ' Cleared first so that a failure left by an earlier dialog is not rethrown here.
        failed = Nothing
        ' The entry dialog is answered first. The extra answers follow in the order the tests
        ' expect the dialogs it opens, such as the customer list, then the work list, then message
        ' boxes.
        Dim answers As New List(Of Action(Of Form)) From {Soon(Sub(f) entry(CType(f, frm_TimesheetNew)))}
        answers.AddRange(more)
        WithDialogs(act, answers.ToArray())
        ' Rethrowing here turns an assertion that failed inside the posted answer into a failure
        ' of the test itself.
        If failed IsNot Nothing Then Throw failed
    End Sub

    ''' <summary>
    ''' The break is typed as "hh:mm" text. The program subtracts it from the span, so 08:00-12:30
    ''' with "00:30" is stored as 04:00.
    ''' </summary>
    Private Shared Sub Fill(ByVal d As frm_TimesheetNew, ByVal from As Date, ByVal till As Date, ByVal break As String)
        d.dtlV_newTime.Items("DateTimeFrom").Value = from
        d.dtlV_newTime.Items("DateTimeTo").Value = till
        d.dtlV_newTime.Items("fldBreak").Text = break
    End Sub

    ''' <summary>Presses OK; a dialog the program keeps open (its Closing cancelled, which sets
    ''' DialogResult back to None) is left with Cancel. Returns whether OK closed it.</summary>
    Private Shared Function OkThenCancel(ByVal d As frm_TimesheetNew) As Boolean
        ' Button 1 is OK. The program may refuse it after showing a message, for example when a
        ' check fails.
        TapToolbar(d.toolBar_Control, 1)
        If d.DialogResult <> DialogResult.None Then Return True
        ' Cancel closes a dialog that the program kept open. Without it the modal loop would never
        ' end.
        TapToolbar(d.toolBar_Control, 0)
        Return False
    End Function

    ''' <summary>Picks the named row in the category list, as a tap on its name does.</summary>
    Private Shared Function Pick(ByVal name As String) As Action(Of Form)
        Return Sub(f)
                   ' Column 2 of each data row holds the name that is shown.
                   Dim list = CType(f, frm_CategorysNew).advl_Choice
                   For i As Integer = 0 To list.DataRows.Count - 1
                       If CStr(list.DataRows(i)(2)) = name Then
                           ' Clicking the name cell makes the same choice as a tap, and the list
                           ' closes itself.
                           list.ClickCell(i, "choiceName")
                           Return
                       End If
                   Next
                   ' With no matching name the list is closed, so the test goes on and fails on
                   ' its asserts instead of hanging.
                   f.Close()
               End Sub
    End Function

    ''' <summary>Lets the harness see a dialog closed before the program shows it again.</summary>
    Private Shared Sub Settle()
        ' Pumps messages for about 150 ms in 10 ms steps. This runs between the customer list and
        ' the work list, so the harness has seen the first list close before the second opens.
        Dim until As Date = Date.Now.AddMilliseconds(150)
        Do While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Shared Function Footer() As Decimal
        ' Reads the constant of the first cell of template 4. The tests compare it with the
        ' month's hours summed over its days.
        Return CDec(frmMain.advL_timeSheet.Templates(4)(0).CellSource.ConstantData)
    End Function

    <Fact>
    Public Sub NewEntryFromTheHeader_IsStoredWithItsDayAndShown()
        OnUi(Sub()
                 StartFresh()
                 Dialog(Sub() Tap(frmMain.cmdNew_Header),
                        Sub(d)
                            ' 08:00-12:30 minus the 00:30 break gives the 04:00 checked below.
                            Fill(d, At(10, 8), At(10, 12.5), "00:30")
                            ' Opens the customer list, which the first Pick answers. The work list
                            ' that follows is answered by the second Pick.
                            Tap(d.cmdChoice_customer)
                            Settle()
                            Tap(d.cmdChoice_work)
                            d.dtlV_newTime.Items("description").Text = "Meeting"
                            ' OK on the toolbar saves the entry and closes the dialog.
                            TapToolbar(d.toolBar_Control, 1)
                        End Sub,
                        Pick("Sample Ltd."), Pick("Travel"))
                 ' 3 entries from StartFresh plus the new one.
                 Assert.Equal(4, Entries())
                 Assert.Equal("Sample Ltd.|Travel|Meeting|04:00|00:30", Scalar("select fldCustomer || '|' || fldWork || '|' || fldText || '|' || fldTimeDiff || '|' || fldBreak from tblTimeSheet where fldText = 'Meeting'"))
                 ' A new entry carries no rate, so the new day row's amount is 0.00.
                 Assert.Equal("04:00 0.00", DayRow(10))
                 ' the new day heads the month's list, and the footer adds its hours: 9 + 12 + 4
                 Dim top = frmMain.advL_timeSheet.DataRows(0)
                 Assert.Equal(At(10, 8), CDate(top(0)))
                 Assert.Equal("04:00", CStr(top(2)))
                 Assert.Equal(25D, Footer())
             End Sub)
    End Sub

    <Fact>
    Public Sub InsertOnADay_StartsWhereItsLastEntryEnds_AndAddsToTheDayTotals()
        OnUi(Sub()
                 StartFresh()
                 ' the start leaves the 1st (row 1) open on its two entries, 08-12 and 12-17
                 Dim shownFrom, shownTo As Date
                 Dim header As String = Nothing
                 ' The insert image on row 1 adds an entry to the 1st, the day that is open.
                 Dialog(Sub() frmMain.advL_timeSheet.ClickCell(1, "LadvImgInsert"),
                        Sub(d)
                            ' Read inside the answer, because the dialog's fields are gone once it
                            ' closes.
                            header = d.mwLbl_TimesheetNewHeader.Text
                            shownFrom = CDate(d.dtlV_newTime.Items("DateTimeFrom").Value)
                            shownTo = CDate(d.dtlV_newTime.Items("DateTimeTo").Value)
                            d.dtlV_newTime.Items("fldBreak").Text = "00:15"
                            TapToolbar(d.toolBar_Control, 1)
                        End Sub)
                 Assert.Equal(int_pW_LanguageText.getMessage("mwLbl_TimesheetNewHeaderIns"), header)
                 ' The proposed start is 17:00, the end of the day's last entry. The proposed end
                 ' is two hours later.
                 Assert.Equal(At(1, 17), shownFrom)
                 Assert.Equal(At(1, 19), shownTo)
                 ' 3 start entries plus the inserted one.
                 Assert.Equal(4, Entries())
                 ' 4:00 + 5:00 + 1:45; the amounts 200 + 250 + 0 (a new entry has no rate)
                 Assert.Equal("10:45 450.00", DayRow(1))
                 Dim list = frmMain.advL_timeSheet
                 Assert.Equal("10:45", CStr(list.DataRows(1)(2)))
                 ' Template 3 rows are the entry rows of the open day, which now number three.
                 Assert.Equal(3, Enumerable.Range(0, list.DataRows.Count).Count(Function(i) list.DataRows(i).CurrentTemplateIndex = 3))
                 ' The month's 21 hours plus the new 1:45 (19:00 - 17:00 - 0:15) gives 22.75.
                 Assert.Equal(22.75D, Footer())
             End Sub)
    End Sub

    <Fact>
    Public Sub InsertOnADay_ReloadsTheListEvenWhenTheOldSelectionIsGone()
        OnUi(Sub()
                 StartFresh()
                 Dim list = frmMain.advL_timeSheet
                 ' the 2nd opened above the 1st: the 1st is row 2, but the reloaded month has 2 rows
                 list.ClickCell(0, "DateTime")
                 ' The insert keeps the proposed two hours.
                 Dialog(Sub() list.ClickCell(2, "LadvImgInsert"), Sub(d) TapToolbar(d.toolBar_Control, 1))
                 ' 9:00 + 2:00, with the amount unchanged because a new entry has no rate.
                 Assert.Equal("11:00 450.00", DayRow(1))
                 ' The reload shows just the month's two day rows, even though the row that was
                 ' selected no longer exists.
                 Assert.Equal(2, list.DataRows.Count)
                 ' the opened 1st (row 1) gets an entry in the next month, whose list has one row
                 Dim nextMonth = New Date(Date.Today.Year, Date.Today.Month, 1).AddMonths(1)
                 list.ClickCell(1, "DateTime")
                 Dialog(Sub() list.ClickCell(1, "LadvImgInsert"), Sub(d)
                                                                       ' 08:00-09:00 on the 1st of the next month, so the
                                                                       ' saved entry lies outside the month shown.
                                                                       Fill(d, nextMonth.AddHours(8), nextMonth.AddHours(9), "00:00")
                                                                       TapToolbar(d.toolBar_Control, 1)
                                                                   End Sub)
                 ' The list moves to the new entry's month, which holds only that day.
                 Assert.Equal(1, list.DataRows.Count)
                 Assert.Equal(nextMonth.AddHours(8), CDate(list.DataRows(0)(0)))
             End Sub)
    End Sub

    <Fact>
    Public Sub NewEntryChecks_ShowTheirMessageAndSaveNothing()
        OnUi(Sub()
                 StartFresh()
                 Dim seen As New List(Of String)
                 ' to before from; a break longer than the span; overlapping 08-12 of the 1st from
                 ' inside, and covering both entries of the 1st
                 For Each c In {({At(10, 12), At(10, 9), "00:00"}),
                                ({At(10, 9), At(10, 10), "01:15"}),
                                ({At(1, 11), At(1, 13), "00:00"}),
                                ({At(1, 7), At(1, 18), "00:00"})}
                     ' Each case opens a fresh dialog. Press answers the single message box and
                     ' adds its text to seen.
                     Dialog(Sub() Tap(frmMain.cmdNew_Header),
                            Sub(d)
                                Fill(d, CDate(c(0)), CDate(c(1)), CStr(c(2)))
                                ' Each check keeps the dialog open, so OkThenCancel leaves it with
                                ' Cancel.
                                OkThenCancel(d)
                            End Sub,
                            Press(DialogResult.OK, seen))
                 Next
                 ' One message per case, in the order of the cases.
                 Assert.Equal(4, seen.Count)
                 Assert.Contains(int_pW_LanguageText.getMessage("msgInsertDayLower"), seen(0))
                 Assert.Contains(int_pW_LanguageText.getMessage("msgInsertZero"), seen(1))
                 Assert.Contains(int_pW_LanguageText.getMessage("msgInsertDayTime"), seen(2))
                 Assert.Contains(int_pW_LanguageText.getMessage("msgInsertDayTime"), seen(3))
                 ' Every case was refused, so the start entries are unchanged.
                 Assert.Equal(3, Entries())
                 Assert.Equal("none", DayRow(10))
                 ' The 1st keeps its start totals.
                 Assert.Equal("9:00 450.00", DayRow(1))
                 ' and the list, after Cancel, still shows the month's two days
                 Assert.Equal(2, frmMain.advL_timeSheet.DataRows.Count)
                 ' The 21 hours are the two days' 9 and 12.
                 Assert.Equal(21D, Footer())
             End Sub)
    End Sub

    <Fact>
    Public Sub OkOnTheToolbarStoresTheTimesShown_LeavingFromForAnotherItemResetsTo()
        OnUi(Sub()
                 StartFresh()
                 Dim afterLeaving As Date
                 Dialog(Sub() Tap(frmMain.cmdNew_Header),
                        Sub(d)
                            Fill(d, At(10, 8), At(10, 12), "00:00")
                            ' Focus moves onto From and then leaves it for another item, which
                            ' sets To to one hour after From.
                            d.dtlV_newTime.Items("DateTimeFrom").SetFocus()
                            d.dtlV_newTime.Items("fldBreak").SetFocus()
                            afterLeaving = CDate(d.dtlV_newTime.Items("DateTimeTo").Value)
                            ' To is set after the reset, so the value saved below comes from this
                            ' line.
                            d.dtlV_newTime.Items("DateTimeTo").Value = At(10, 10.5)
                            ' on the desktop a click on the toolbar takes the focus from the From item
                            d.dtlV_newTime.Items("DateTimeFrom").SetFocus()
                            d.toolBar_Control.Select()
                            TapToolbar(d.toolBar_Control, 1)
                        End Sub)
                 Assert.Equal(At(10, 9), afterLeaving)
                 ' fldFrom is matched as the sortable "s" text of the start time.
                 Assert.Equal("02:30", Scalar("select fldTimeDiff from tblTimeSheet where fldFrom = '" & Format(At(10, 8), "s") & "'"))
             End Sub)
    End Sub

    <Fact>
    Public Sub EditEntry_RewritesItAndTheDayTotals()
        OnUi(Sub()
                 StartFresh()
                 ' row 2 is the 1st's entry 08:00-12:00 (My Company's is 12-17)
                 Dim shown As String = Nothing
                 Dim closedByOk As Boolean
                 Dialog(Sub() frmMain.advL_timeSheet.ClickCell(2, "LadvImgUpdate"),
                        Sub(d)
                            ' The times and the customer that the dialog shows for the entry, read
                            ' before they are overwritten.
                            shown = CDate(d.dtlV_newTime.Items("DateTimeFrom").Value).ToString("HH:mm") & "-" & CDate(d.dtlV_newTime.Items("DateTimeTo").Value).ToString("HH:mm") & " " & d.dtlV_newTime.Items("Customer").Text
                            ' 07:30-11:00 minus a 00:30 break gives the 03:00 checked below.
                            Fill(d, At(1, 7.5), At(1, 11), "00:30")
                            d.dtlV_newTime.Items("description").Text = "Review"
                            ' OK is expected to close the dialog. If it did not, Cancel closes it
                            ' and the assert on closedByOk fails.
                            closedByOk = OkThenCancel(d)
                        End Sub)
                 Assert.Equal("08:00-12:00 " & int_pW_LanguageText.getMessage("Kunde4Company"), shown)
                 Assert.True(closedByOk)
                 ' An edit rewrites the row instead of adding one.
                 Assert.Equal(3, Entries())
                 Assert.Equal("03:00|Review", Scalar("select fldTimeDiff || '|' || fldText from tblTimeSheet where fldFrom = '" & Format(At(1, 7.5), "s") & "'"))
                 ' 3:00 + 5:00; the edit rewrites the entry's amount as 0, so 250 is left
                 Assert.Equal("08:00 250.00", DayRow(1))
                 Dim list = frmMain.advL_timeSheet
                 Assert.Equal("08:00", CStr(list.DataRows(1)(2)))
                 ' Row 2 now begins at the entry's new start.
                 Assert.Equal(At(1, 7.5), CDate(list.DataRows(2)(0)))
                 Assert.Equal("Review", CStr(list.DataRows(2)(6)))
             End Sub)
    End Sub

    <Fact>
    Public Sub EditChecks_RefuseAnotherDayAndABreakLongerThanTheSpan()
        OnUi(Sub()
                 StartFresh()
                 Dim seen As New List(Of String)
                 Dim afterRefusal As Date
                 Dialog(Sub() frmMain.advL_timeSheet.ClickCell(2, "LadvImgUpdate"),
                        Sub(d)
                            ' Moving the entry to the 2nd is refused with the first message, and
                            ' the dialog stays open.
                            Fill(d, At(2, 8), At(2, 12), "00:00")
                            TapToolbar(d.toolBar_Control, 1)
                            ' Read right after the refusal, which puts the entry's own start back.
                            afterRefusal = CDate(d.dtlV_newTime.Items("DateTimeFrom").Value)
                            ' A 04:15 break is longer than the 4-hour span that was restored, so
                            ' the second message follows.
                            d.dtlV_newTime.Items("fldBreak").Text = "04:15"
                            OkThenCancel(d)
                        End Sub,
                        Press(DialogResult.OK, seen), Press(DialogResult.OK, seen))
                 Assert.Equal(2, seen.Count)
                 Assert.Contains(int_pW_LanguageText.getMessage("msgUpdatePos"), seen(0))
                 Assert.Contains(int_pW_LanguageText.getMessage("msgInsertZero"), seen(1))
                 ' the refused move puts the entry's own times back
                 Assert.Equal(At(1, 8), afterRefusal)
                 ' Neither attempt changed the stored entry.
                 Assert.Equal("04:00|00:00", Scalar("select fldTimeDiff || '|' || fldBreak from tblTimeSheet where fldFrom = '" & Format(At(1, 8), "s") & "'"))
                 Assert.Equal("9:00 450.00", DayRow(1))
                 ' The 2nd's totals are unchanged too.
                 Assert.Equal("12:00 600.00", DayRow(2))
             End Sub)
    End Sub

    <Fact>
    Public Sub Unregistered_TheSixthEntryIsSaved_TheSeventhIsRefusedWithTheRegistrationMessage()
        OnUi(Sub()
                 StartFresh()
                 ' The trial limit applies only while the program is not registered.
                 Assert.False(License.REGISTERED)
                 Dim seen As New List(Of String)
                 ' Days 10 to 12 raise the count from 3 to 6. The entry on day 13 would be the
                 ' seventh.
                 For Each day In {10, 11, 12, 13}
                     Dialog(Sub() Tap(frmMain.cmdNew_Header),
                            Sub(d)
                                Fill(d, At(day, 8), At(day, 9), "00:00")
                                TapToolbar(d.toolBar_Control, 1)
                            End Sub,
                            If(day = 13, New Action(Of Form)() {Press(DialogResult.OK, seen)}, New Action(Of Form)() {}))
                 Next
                 Assert.Equal(1, seen.Count)
                 ' Only the first line of the registration message has to appear in the text
                 ' shown.
                 Assert.Contains(int_pW_LanguageText.getMessage("msgRegistry").Split(ControlChars.Lf)(0), seen(0))
                 ' 3 start entries plus the three that were saved.
                 Assert.Equal(6, Entries())
                 ' A saved trial entry makes its day row like any other: 1 hour, no amount.
                 Assert.Equal("01:00 0.00", DayRow(12))
                 Assert.Equal("none", DayRow(13))
             End Sub)
    End Sub

End Class
