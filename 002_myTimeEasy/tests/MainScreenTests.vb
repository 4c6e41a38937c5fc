Imports System.Data.SqlServerCe
Imports System.Reflection

''' <summary>Browse months and views, a day's entries, plan/actual, quit; with the
''' footer totals and the plan differences they show.</summary>
Public Class MainScreenTests

    ''' <summary>The 1st of the month the sample data is in.</summary>
    Private Shared Function ThisMonth() As Date
        ' Date.Today's time of day is dropped, so any day of a month gives that month's 1st at
        ' midnight. The tests step from it with AddMonths and AddDays; for example,
        ' AddMonths(-1).AddDays(9) is the previous month's 10th.
        Return New Date(Date.Today.Year, Date.Today.Month, 1)
    End Function

    Private Shared Sub Exec(ByVal sql As String, ByVal ParamArray values() As Object)
        Dim cmd As New SqlCeCommand(sql, DBaseHandling.conDatabase)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        cmd.ExecuteNonQuery()
    End Sub

    Private Shared Sub AddDay(ByVal from As Date, ByVal span As String)
        ' Start and end are stored as sortable "s" text, with end = start + span. fldTimeDiff
        ' keeps the span's own text. For example, 08:00 with "2:15" gives fldTo 10:15 and
        ' fldTimeDiff "2:15".
        Exec("insert into tblDay (fldFrom, fldTo, fldTimeDiff, fldNetto) values (@p0, @p1, @p2, 0)", Format(from, "s"), Format(from.Add(TimeSpan.Parse(span)), "s"), span)
    End Sub

    Private Shared Sub AddEntry(ByVal from As Date, ByVal span As String, ByVal customer As String)
        ' The same layout as AddDay, but for one entry in tblTimeSheet, with fixed work 'Office
        ' work', empty text and the given customer. PlanShowsCountedActualMinusPlanPerDay varies
        ' the customer: My Company time counts as actual, Demo Corp. time does not.
        Exec("insert into tblTimeSheet (fldFrom, fldTo, fldTimeDiff, fldWork, fldText, fldCustomer) values (@p0, @p1, @p2, 'Office work', '', @p3)", Format(from, "s"), Format(from.Add(TimeSpan.Parse(span)), "s"), span, customer)
    End Sub

    ''' <summary>The text a list shows in the named cell of a row.</summary>
    Private Shared Function Shown(ByVal list As Resco.Controls.AdvancedList, ByVal row As Integer, ByVal cellName As String) As String
        ' Rows switch templates when a day is opened or closed, so the cell is looked up in the
        ' row's current template, not a fixed one.
        Dim r = list.DataRows(row)
        Dim t = list.Templates(r.CurrentTemplateIndex)
        For i As Integer = 0 To t.CellTemplates.Count - 1
            ' Calls the text cell's non-public TextFor through reflection with the row and the
            ' cell index. The result is the text as the list formats it (for example "07:00 AM"),
            ' not the raw value in the row.
            If t(i).Name = cellName Then Return CStr(GetType(Resco.Controls.TextCell).GetMethod("TextFor", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(t(i), New Object() {r, i}))
        Next
        ' A name missing from the row's current template throws, so asking a day row for an entry
        ' cell fails here instead of reading another cell.
        Throw New ArgumentException(cellName)
    End Function

    Private Shared Function TimeFooter() As String
        ' The first cell of template 4 holds the month's total as constant text in decimal hours
        ' with two places; for example, 2:15 shows as "2.25".
        Return frmMain.advL_timeSheet.Templates(4)(0).CellSource.ConstantData
    End Function

    ''' <summary>The plan footer: plan, actual and difference totals.</summary>
    Private Shared Function PlanFooter() As String
        Dim t = frmMain.advl_Plan.Templates(2)
        ' The three totals are joined by spaces, for example "8.00 2.25 -5.75" for a plan of 08:00
        ' against 02:15.
        Return t(1).CellSource.ConstantData & " " & t(2).CellSource.ConstantData & " " & t(3).CellSource.ConstantData
    End Function

    ''' <summary>Plan, actual and difference of the plan row of a day; Nothing without one.</summary>
    Private Shared Function PlanRow(ByVal day As Date) As String
        Dim l = frmMain.advl_Plan
        For i As Integer = 0 To l.DataRows.Count - 1
            ' Column 0 holds the day, and .Date drops its time of day, so a day given at midnight
            ' matches. The first matching row wins.
            If CDate(l.DataRows(i)(0)).Date = day Then Return Shown(l, i, "fldPlan") & " " & Shown(l, i, "fldIst") & " " & Shown(l, i, "fldDiff")
        Next
        Return Nothing
    End Function

    ''' <summary>Plan/actual view, header New, the month panel filled, OK.</summary>
    Private Shared Sub CreatePlan(ByVal month As Date, ByVal target As String, ByVal saturday As Boolean, ByVal sunday As Boolean)
        ' Callers have already switched to plan/actual with cmdPlanIst, and the header New button
        ' must then show the month panel.
        Tap(frmMain.cmdNew_Header)
        Assert.True(frmMain.pnlPlanMonat.Visible)
        With frmMain.dtlvPlanEdit
            .Items("fldYear").Text = month.Year.ToString()
            ' The combo lists the months from index 0, so January is index 0 and month M is index
            ' M - 1.
            CType(.Items("fldMonth"), Resco.Controls.ItemComboBox).SelectedIndex = month.Month - 1
            .Items("fldPlanzeit").Text = target
            .Items("fldSamstag").Value = saturday
            .Items("fldSonntag").Value = sunday
        End With
        ' the toolbar with OK lies on top of the panel
        Assert.Same(frmMain.mainToolBar, frmMain.GetChildAtPoint(New Point(10, frmMain.mainToolBar.Top + 2)))
        ' Button 1 is OK. Button 0 cancels the panel, which PlanShowsCountedActualMinusPlanPerDay
        ' uses after a refused month.
        TapToolbar(frmMain.mainToolBar, 1)
    End Sub

    <Fact>
    Public Sub BrowseMonths_PickOneOfTheMonthsWithData_SwitchToPlanAndBack()
        OnUi(Sub()
                 StartFresh()
                 Dim m0 = ThisMonth(), prev = m0.AddMonths(-1)
                 ' The previous month's 10th, from 08:00 to 10:15. Its 2:15 is the only time in
                 ' that month, which gives the "2.25" footer below.
                 AddDay(prev.AddDays(9).AddHours(8), "2:15")
                 ' A plan row for the same day, so the plan view has exactly one row to show for
                 ' that month.
                 Exec("insert into tblDayPlan (fldFrom, fldPlan, fldIst, fldDiff) values (@p0, '08:00', '02:15', '-05:45')", Format(prev.AddDays(9), "s"))
                 Dim list = frmMain.advL_timeSheet
                 Assert.Equal("Time sheet " & Format(m0, "MMM-yyyy"), frmMain.mwLbl_AdvlHeader.Text)
                 ' The sample data's two days in the current month, 9:00 + 12:00.
                 Assert.Equal("21.00", TimeFooter())

                 Tap(frmMain.cmdAdvL_MonthDown)
                 Assert.Equal("Time sheet " & Format(prev, "MMM-yyyy"), frmMain.mwLbl_AdvlHeader.Text)
                 Assert.Equal(1, list.DataRows.Count)
                 Assert.Equal("2.25", TimeFooter())
                 ' Two steps up from the previous month land on next month, which has no days and
                 ' so a 0.00 footer.
                 Tap(frmMain.cmdAdvL_MonthUp)
                 Tap(frmMain.cmdAdvL_MonthUp)
                 Assert.Equal("Time sheet " & Format(m0.AddMonths(1), "MMM-yyyy"), frmMain.mwLbl_AdvlHeader.Text)
                 Assert.Equal(0, list.DataRows.Count)
                 Assert.Equal("0.00", TimeFooter())

                 ' the picker lists the months that hold days, newest first; a tap shows that month
                 Dim months As New List(Of String)
                 ' The months are read before tapping row 1, which is the previous month.
                 WithDialogs(Sub() Tap(frmMain.cmdAdvL_MonthSelect),
                             Sub(f)
                                 Dim years = CType(f, frm_selectYearMonth).advL_Year
                                 For i As Integer = 0 To years.DataRows.Count - 1
                                     months.Add(CStr(years.DataRows(i)(0)))
                                 Next
                                 years.ClickCell(1, "")
                             End Sub)
                 ' Exactly these two months: next month, visited above but holding no days, is not
                 ' offered.
                 Assert.Equal({Format(m0, "yyyy-MMMM"), Format(prev, "yyyy-MMMM")}, months)
                 Assert.Equal("Time sheet " & Format(prev, "MMM-yyyy"), frmMain.mwLbl_AdvlHeader.Text)
                 Assert.Equal(1, list.DataRows.Count)
                 Assert.Equal("2.25", TimeFooter())

                 ' plan/actual shows the same month's plan rows and totals
                 Tap(frmMain.cmdPlanIst)
                 Assert.True(frmMain.advl_Plan.Visible)
                 ' With the same bounds, the plan list takes the time sheet's place.
                 Assert.Equal(frmMain.advL_timeSheet.Bounds, frmMain.advl_Plan.Bounds)
                 Assert.Equal("Plan/Actual " & Format(prev, "MMM-yyyy"), frmMain.mwLbl_AdvlHeader.Text)
                 Assert.Equal("08:00 02:15 -05:45", PlanRow(prev.AddDays(9)))
                 ' The footer turns the row's hh:mm values into decimal hours: 08:00 → 8.00, 02:15
                 ' → 2.25, -05:45 → -5.75.
                 Assert.Equal("8.00 2.25 -5.75", PlanFooter())
                 ' The current month has days but no plan rows, so the plan list is empty while
                 ' the time sheet is not.
                 Tap(frmMain.cmdAdvL_MonthUp)
                 Assert.Equal("Plan/Actual " & Format(m0, "MMM-yyyy"), frmMain.mwLbl_AdvlHeader.Text)
                 Assert.Equal(0, frmMain.advl_Plan.DataRows.Count)
                 Assert.Equal("0.00 0.00 0.00", PlanFooter())

                 ' time recording returns to the current month
                 Tap(frmMain.cmdAdvL_MonthDown)
                 Tap(frmMain.cmdZeit)
                 Assert.False(frmMain.advl_Plan.Visible)
                 Assert.Equal("Time sheet " & Format(m0, "MMM-yyyy"), frmMain.mwLbl_AdvlHeader.Text)
                 ' Both sample days appear again, as two closed rows with no entry rows under
                 ' them.
                 Assert.Equal(2, list.DataRows.Count)
                 Assert.Equal("21.00", TimeFooter())
             End Sub)
    End Sub

    <Fact>
    Public Sub MonthPickersToolbar_HelpShowsItsPanel_BackCloses()
        OnUi(Sub()
                 StartFresh()
                 ' Set inside the dialog callback and asserted only after WithDialogs returns.
                 Dim helpOnTop As Boolean
                 WithDialogs(Sub() Tap(frmMain.cmdAdvL_MonthSelect),
                             Sub(f)
                                 Dim p = CType(f, frm_selectYearMonth)
                                 ' a click on the toggle button pushes it before the toolbar reports the click
                                 p.ToolBarButton3.Pushed = True
                                 TapToolbar(p.toolBar_Control, 1)
                                 ' In WinForms z-order a lower child index is nearer the front, so
                                 ' the help panel must be both visible and in front of the select
                                 ' panel.
                                 helpOnTop = p.pnlHelp_SelectDate.Visible AndAlso p.Controls.GetChildIndex(p.pnlHelp_SelectDate) < p.Controls.GetChildIndex(p.pnlSelect)
                                 p.ToolBarButton3.Pushed = False
                                 ' The toggle is released and button 1 is tapped again; button 0
                                 ' (back) then ends the dialog.
                                 TapToolbar(p.toolBar_Control, 1)
                                 TapToolbar(p.toolBar_Control, 0)
                             End Sub)
                 Assert.True(helpOnTop)
                 ' Back ends without a choice, which leaves Cancel as frmDateSelect's result.
                 Assert.Equal(DialogResult.Cancel, frmDateSelect.DialogResult)
             End Sub)
    End Sub

    <Fact>
    Public Sub TimeFooterAddsTheMonthsDaysAsDecimalHours_OnlyThoseOfTheMonth()
        OnUi(Sub()
                 StartFresh()
                 Dim m0 = ThisMonth()
                 ' The month's last day from 20:00, ending at 23:45, still inside the month.
                 AddDay(m0.AddMonths(1).AddHours(-4), "3:45")
                 ' Next month's 1st at midnight, so this day counts only in next month.
                 AddDay(m0.AddMonths(1), "1:30")
                 ' The previous month's last day from 23:30 to 23:50, so it counts only in that
                 ' month.
                 AddDay(m0.AddMinutes(-30), "0:20")
                 ' Up and back down reloads the current month, so the day inserted above is
                 ' listed.
                 Tap(frmMain.cmdAdvL_MonthUp)
                 Tap(frmMain.cmdAdvL_MonthDown)
                 ' 9:00 + 12:00 + 3:45
                 Assert.Equal(3, frmMain.advL_timeSheet.DataRows.Count)
                 ' 9 + 12 + 3.75 = 24.75.
                 Assert.Equal("24.75", TimeFooter())
                 Tap(frmMain.cmdAdvL_MonthUp)
                 ' 1:30 is 1.50 hours.
                 Assert.Equal("1.50", TimeFooter())
                 Tap(frmMain.cmdAdvL_MonthDown)
                 Tap(frmMain.cmdAdvL_MonthDown)
                 ' 0:20 is 20/60 = 0.333… hours, shown with two places as 0.33.
                 Assert.Equal("0.33", TimeFooter())
             End Sub)
    End Sub

    <Fact>
    Public Sub TappingADayShowsItsEntriesUnderIt_TappingItAgainHidesThem()
        OnUi(Sub()
                 StartFresh()
                 ' Gives the 2nd's single entry (07:00 to 19:00) a text.
                 Exec("update tblTimeSheet set fldText = 'Quarterly report' where fldFrom = @p0", Format(ThisMonth().AddDays(1).AddHours(7), "s"))
                 Dim list = frmMain.advL_timeSheet
                 ' the first start opened the 1st (row 1) on its two entries
                 Assert.Equal(4, list.DataRows.Count)

                 ' opening the 2nd (row 0) shows its entry and closes the 1st
                 Assert.True(list.ClickCell(0, "DateTime"))
                 ' Template 1 is a closed day, 2 an open day and 3 an entry. Days are listed
                 ' newest first, so the 2nd is row 0 and its entry is row 1, above the 1st.
                 Assert.Equal({2, 3, 1}, Enumerable.Range(0, list.DataRows.Count).Select(Function(i) list.DataRows(i).CurrentTemplateIndex).ToArray())
                 Assert.Equal({"07:00 AM", "07:00 PM", "12:00", "My Company", "Office work"},
                              {Shown(list, 1, "TimeFrom"), Shown(list, 1, "TimeTo"), Shown(list, 1, "Differenz"), Shown(list, 1, "Kunde"), Shown(list, 1, "Work")})
                 ' the row holds the text too (the template gives its text cell no room)
                 Assert.Equal("Quarterly report", list.DataRows(1)(6))

                 ' the 1st again: its two entries, earliest first
                 Assert.True(list.ClickCell(2, "LadvImgNavigateDown"))
                 Assert.Equal({1, 2, 3, 3}, Enumerable.Range(0, list.DataRows.Count).Select(Function(i) list.DataRows(i).CurrentTemplateIndex).ToArray())
                 ' Demo Corp.'s 04:00 from 08:00 comes first, then My Company's 05:00 from 12:00.
                 Assert.Equal({"08:00 AM", "04:00", "Demo Corp.", "12:00 PM", "05:00", "My Company"},
                              {Shown(list, 2, "TimeFrom"), Shown(list, 2, "Differenz"), Shown(list, 2, "Kunde"), Shown(list, 3, "TimeFrom"), Shown(list, 3, "Differenz"), Shown(list, 3, "Kunde")})

                 ' closing it leaves the two days
                 Assert.True(list.ClickCell(1, "LadvImgNavigateUp"))
                 Assert.Equal({1, 1}, Enumerable.Range(0, list.DataRows.Count).Select(Function(i) list.DataRows(i).CurrentTemplateIndex).ToArray())
             End Sub)
    End Sub

    <Fact>
    Public Sub PlanMonth_CreateForWeekdays_EditOneDay_DeleteIt()
        OnUi(Sub()
                 StartFresh()
                 Dim nextMonth = ThisMonth().AddMonths(1)
                 ' Every Monday-to-Friday date of next month, in date order.
                 Dim weekdays = Enumerable.Range(0, Date.DaysInMonth(nextMonth.Year, nextMonth.Month)).Select(Function(d) nextMonth.AddDays(d)).Where(Function(d) d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday).ToList()
                 Tap(frmMain.cmdPlanIst)
                 WithDialogs(Sub() CreatePlan(nextMonth, "08:00", False, False))
                 Assert.False(frmMain.pnlPlanMonat.Visible)
                 ' The plan view opened on the current month, so one step up shows the new plan.
                 Tap(frmMain.cmdAdvL_MonthUp)

                 Dim plan = frmMain.advl_Plan
                 ' Only weekdays got rows, because Saturday and Sunday were off. Unlike the time
                 ' sheet, the plan lists days oldest first.
                 Assert.Equal(weekdays, Enumerable.Range(0, plan.DataRows.Count).Select(Function(i) CDate(plan.DataRows(i)(0))).ToList())
                 Assert.Equal("08:00 00:00 -08:00", PlanRow(weekdays(0)))
                 ' With no time booked, each row is 8.00 plan and 0.00 actual; for example, 22
                 ' weekdays give "176.00 0.00 -176.00".
                 Assert.Equal(Format(weekdays.Count * 8, "0.00") & " 0.00 " & Format(-weekdays.Count * 8, "0.00"), PlanFooter())

                 ' one day's planned time
                 Assert.True(plan.ClickCell(0, "LadvImgUpdate"))
                 Assert.True(frmMain.pnlEditData.Visible)
                 Assert.Equal("08:00", frmMain.detViewEditData.Items("fldTime").Text)
                 frmMain.detViewEditData.Items("fldTime").Text = "06:30"
                 Tap(frmMain.cmdSave)
                 Assert.False(frmMain.pnlEditData.Visible)
                 Assert.Equal("06:30 00:00 -06:30", PlanRow(weekdays(0)))
                 ' 6:30 instead of 8:00 takes 1.5 hours off the plan and the difference; 22
                 ' weekdays give "174.50 0.00 -174.50".
                 Assert.Equal(Format(weekdays.Count * 8 - 1.5, "0.00") & " 0.00 " & Format(-weekdays.Count * 8 + 1.5, "0.00"), PlanFooter())

                 ' the header's delete icon removes the month's plan after asking
                 Dim seen As New List(Of String)
                 ' In this view cmdDuplicate_Header is the delete icon. Press answers the question
                 ' with Yes and keeps its text in seen.
                 WithDialogs(Sub() Tap(frmMain.cmdDuplicate_Header), Press(DialogResult.Yes, seen))
                 Assert.Contains("Do you really want to delete the plan data of this month?", seen(0))
                 Assert.Equal(0, plan.DataRows.Count)
                 Assert.Equal("0.00 0.00 0.00", PlanFooter())
                 ' Only next month had plan rows, so deleting it leaves the table empty.
                 Assert.Equal(0, CInt(StartTests.Scalar("select count(*) from tblDayPlan")))
             End Sub)
    End Sub

    <Fact>
    Public Sub PlanMonth_AnEntryWithoutItsTimeIsReported_AndTheMonthIsStillCreated()
        OnUi(Sub()
                 StartFresh()
                 Dim nextMonth = ThisMonth().AddMonths(1)
                 ' The first Monday of next month lies within its first seven days.
                 Dim monday = Enumerable.Range(0, 7).Select(Function(d) nextMonth.AddDays(d)).First(Function(d) d.DayOfWeek = DayOfWeek.Monday)
                 ' The entry has start, end and customer but no fldTimeDiff or work.
                 Exec("insert into tblTimeSheet (fldFrom, fldTo, fldCustomer) values (@p0, @p1, 'My Company')", Format(monday.AddHours(8), "s"), Format(monday.AddHours(9), "s"))
                 Tap(frmMain.cmdPlanIst)
                 Dim seen As New List(Of String)
                 WithDialogs(Sub() CreatePlan(nextMonth, "08:00", False, False), Press(DialogResult.OK, seen))
                 ' Exactly one message, answered OK, and it names the insert into tblDayPlan.
                 Assert.Contains("insert tblDayPlan", seen.Single())
                 Assert.False(frmMain.pnlPlanMonat.Visible)
                 Dim weekdays = Enumerable.Range(0, Date.DaysInMonth(nextMonth.Year, nextMonth.Month)).Count(Function(d) nextMonth.AddDays(d).DayOfWeek <> DayOfWeek.Saturday AndAlso nextMonth.AddDays(d).DayOfWeek <> DayOfWeek.Sunday)
                 ' Despite the message, there is still one plan row per weekday.
                 Assert.Equal(weekdays, CInt(StartTests.Scalar("select count(*) from tblDayPlan")))
             End Sub)
    End Sub

    <Fact>
    Public Sub PlanShowsCountedActualMinusPlanPerDay_AndTheTotals_AMonthOnlyOnce()
        OnUi(Sub()
                 StartFresh()
                 Dim m0 = ThisMonth()
                 ' the 2nd: 12:00 for My Company (counts as work time) + 1:30 more, then 0:30 for
                 ' Demo Corp. (does not count); the 1st: 4:00 Demo Corp. and 5:00 My Company
                 AddEntry(m0.AddDays(1).AddHours(19), "01:30", "My Company")
                 AddEntry(m0.AddDays(1).AddHours(20.5), "00:30", "Demo Corp.")
                 Tap(frmMain.cmdPlanIst)
                 ' Saturday and Sunday are included, so every day of the month is planned at
                 ' 07:30.
                 WithDialogs(Sub() CreatePlan(m0, "07:30", True, True))

                 Dim days = Date.DaysInMonth(m0.Year, m0.Month)
                 Assert.Equal(days, frmMain.advl_Plan.DataRows.Count)
                 ' The 1st: only My Company's 05:00 counts, and 05:00 - 07:30 = -02:30.
                 Assert.Equal("07:30 05:00 -02:30", PlanRow(m0))
                 ' The 2nd: 12:00 + 1:30 = 13:30, and 13:30 - 07:30 = 06:00, shown without a sign.
                 Assert.Equal("07:30 13:30 06:00", PlanRow(m0.AddDays(1)))
                 Assert.Equal("07:30 00:00 -07:30", PlanRow(m0.AddDays(2)))
                 ' Actual is 5 + 13.5 = 18.50; for example, a 30-day month gives "225.00 18.50
                 ' -206.50".
                 Assert.Equal(Format(days * 7.5, "0.00") & " 18.50 " & Format(18.5 - days * 7.5, "0.00"), PlanFooter())

                 ' a new planned time for the 2nd: 13:30 against 14:00
                 Dim row = Enumerable.Range(0, days).First(Function(i) CDate(frmMain.advl_Plan.DataRows(i)(0)).Day = 2)
                 frmMain.advl_Plan.ClickCell(row, "LadvImgUpdate")
                 frmMain.detViewEditData.Items("fldTime").Text = "14:00"
                 Tap(frmMain.cmdSave)
                 ' 14:00 is 6.5 hours more plan than 07:30; the footer below adds that to the plan
                 ' total and subtracts it from the difference.
                 Assert.Equal("14:00 13:30 -00:30", PlanRow(m0.AddDays(1)))
                 Assert.Equal(Format(days * 7.5 + 6.5, "0.00") & " 18.50 " & Format(18.5 - days * 7.5 - 6.5, "0.00"), PlanFooter())

                 ' the same month again is refused; the panel stays until Cancel
                 Dim seen As New List(Of String)
                 WithDialogs(Sub() CreatePlan(m0, "08:00", False, False), Press(DialogResult.OK, seen))
                 ' The refusal says the month is there already, and the panel stays open.
                 Assert.Contains("Monat vorhanden", seen(0))
                 Assert.True(frmMain.pnlPlanMonat.Visible)
                 ' Toolbar button 0 cancels the panel.
                 TapToolbar(frmMain.mainToolBar, 0)
                 Assert.False(frmMain.pnlPlanMonat.Visible)
                 ' Still one row per day: the refused month added nothing, and the edited day kept
                 ' 14:00.
                 Assert.Equal(days, CInt(StartTests.Scalar("select count(*) from tblDayPlan")))
                 Assert.Equal("14:00 13:30 -00:30", PlanRow(m0.AddDays(1)))
             End Sub)
    End Sub

    <Fact>
    Public Sub QuitInTheFileMenuEndsTheProgram_AlsoInPlanActualMode()
        OnUi(Sub()
                 ' Each pass starts the program again, because the quit in the previous pass
                 ' disposed frmMain.
                 For Each planMode As Boolean In {False, True}
                     StartFresh()
                     If planMode Then Tap(frmMain.cmdPlanIst)
                     frmMain.sysMenuFile.PerformClick()
                     ' Row 3, column 1 of the file menu list is the Quit item.
                     Assert.Equal("Quit", CStr(frmMain.advL_MenuSys.DataRows(3)(1)))
                     ' Application.Exit closes the program's forms; Sub Main's Application.Run
                     ' then returns. The tests run no Application.Run, so nothing else ends.
                     Assert.True(frmMain.advL_MenuSys.ClickCell(3, "txtCell"))
                     Assert.True(frmMain.IsDisposed)
                     Assert.Empty(Application.OpenForms)
                 Next
             End Sub)
    End Sub

End Class
