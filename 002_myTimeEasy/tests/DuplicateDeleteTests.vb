Imports System.Data.SqlServerCe

''' <summary>
''' Duplicate an entry, delete an entry or a day, duplicate a day and the standard day.
''' After StartFresh the list shows day 2 (row 0), day 1 opened (row 1) and its entries 08:00-12:00
''' (row 2) and 12:00-17:00 (row 3); day 2 has one entry 07:00-19:00.
''' </summary>
Public Class DuplicateDeleteTests

    Private Shared Function Scalar(ByVal sql As String) As Object
        Return StartTests.Scalar(sql)
    End Function

    Private Shared Function Day(ByVal d As Integer) As Date
        ' Days 1 to 11 exist in every month, so these dates are valid whenever the run takes
        ' place.
        Return New Date(Date.Today.Year, Date.Today.Month, d)
    End Function

    ''' <summary>A value read with @p in the SQL set to p.</summary>
    Private Shared Function Scalar(ByVal sql As String, ByVal p As Object) As Object
        Dim cmd As New SqlCeCommand(sql, DBaseHandling.conDatabase)
        ' @p takes its type from the .NET value. A String from DayText compares with the nvarchar
        ' conversion in DayWhere.
        cmd.Parameters.AddWithValue("@p", p)
        Return cmd.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Convert style 20 gives "yyyy-mm-dd hh:mi:ss", and nvarchar(10) cuts this to the date. A row
    ''' therefore matches its whole day whatever its time.
    ''' </summary>
    Private Shared ReadOnly DayWhere As String = " where Convert(nvarchar(10), fldFrom, 20) = @p"

    Private Shared Function DayText(ByVal d As Integer) As String
        Return Format(Day(d), "yyyy-MM-dd")
    End Function

    Private Shared Function Footer() As String
        ' The main list's total hours, for example "23.00", are the text of template 4's first
        ' cell.
        Return CStr(frmMain.advL_timeSheet.Templates(4)(0).CellSource.ConstantData)
    End Function

    Private Shared Function Msg(ByVal key As String) As String
        ' Expected texts come from the same language file the program reads, so the asserts follow
        ' its wording.
        Return int_pW_LanguageText.getMessage(key)
    End Function

    ''' <summary>The texts of the named DetailView items, joined with "|", for asserts after the dialog.</summary>
    Private Shared Function Fields(ByVal dv As Resco.Controls.DetailView, ByVal ParamArray names() As String) As String
        Return String.Join("|", names.Select(Function(n) dv.Items(n).Text))
    End Function

    ''' <summary>
    ''' Presses OK on the open dialog d and answers the message box that refuses the save. The
    ''' box opens inside the answer for d; Mono fires no timer inside its own Tick, so it is
    ''' answered by a WithDialogs of its own, to which d (still open) is handed first and left be.
    ''' </summary>
    Private Shared Sub OkRefused(ByVal d As frm_TimesheetNew, ByVal seen As List(Of String))
        ' Answers go to the dialogs in the order they are found. d, already open, gets the empty
        ' answer; the refusal box gets OK, and its text is added to seen.
        WithDialogs(Sub() TapToolbar(d.toolBar_Control, 1), Sub(f) Return, Press(DialogResult.OK, seen))
    End Sub

    <Fact>
    Public Sub DuplicateEntry_StartsWhereTheSourceEndsAndSavesACopy()
        OnUi(Sub()
                 StartFresh()
                 Dim list = frmMain.advL_timeSheet
                 ' Row 3 is day 1's 12:00-17:00 entry. Its columns 7 and 4 are compared below as
                 ' customer and work.
                 Dim source = list.DataRows(3)
                 Dim shown As String = Nothing
                 WithDialogs(Sub() list.ClickCell(3, "LadvImgDuplicate"),
                             Sub(f)
                                 Dim d = CType(f, frm_TimesheetNew)
                                 ' The values are read inside the answer, before OK closes the
                                 ' dialog.
                                 shown = Fields(d.dtlV_newTime, "DateTimeFrom", "DateTimeTo", "Customer", "Work", "fldBreak")
                                 d.dtlV_newTime.Items("description").Text = "Copy"
                                 TapToolbar(d.toolBar_Control, 1)
                             End Sub)
                 ' The copy is proposed from 17:00, where the source ends, to 19:00, with the
                 ' source's customer and work and a break of 00:00.
                 Assert.Equal(String.Join("|", Day(1).AddHours(17), Day(1).AddHours(19), source(7), source(4), "00:00"), shown)
                 Assert.Equal(4, CInt(Scalar("select count(*) from tblTimeSheet")))
                 Assert.Equal(CStr(source(7)), CStr(Scalar("select fldCustomer from tblTimeSheet where fldText = @p", "Copy")))
                 Assert.Equal("02:00", CStr(Scalar("select fldTimeDiff from tblTimeSheet where fldText = @p", "Copy")))
                 ' the day is summed anew and shown opened with its three entries
                 Assert.Equal("11:00", CStr(Scalar("select fldTimeDiff from tblDay" & DayWhere, DayText(1))))
                 Assert.Equal("11:00", CStr(list.DataRows(1)(2)))
                 ' The list has five rows: day 2, day 1 and its three entries. The copy at 17:00
                 ' sorts last, as row 4.
                 Assert.Equal(5, list.DataRows.Count)
                 Assert.Equal(Day(1).AddHours(17), CDate(list.DataRows(4)(0)))
                 ' The footer is 11 hours for day 1 plus 12 for day 2 (07:00-19:00), giving 23.00.
                 Assert.Equal("23.00", Footer())
             End Sub)
    End Sub

    <Fact>
    Public Sub DeleteEntry_AsksFirst_RecomputesTheDay_AndTheLastEntryTakesTheDayWithIt()
        OnUi(Sub()
                 StartFresh()
                 Dim list = frmMain.advL_timeSheet
                 Dim seen As New List(Of String)
                 ' No keeps all three entries and all four rows, and the question's text is the
                 ' msgDelMessage text.
                 WithDialogs(Sub() list.ClickCell(3, "LadvImgDelete"), Press(DialogResult.No, seen))
                 Assert.Equal(3, CInt(Scalar("select count(*) from tblTimeSheet")))
                 Assert.Contains(Msg("msgDelMessage"), seen(0))
                 Assert.Equal(4, list.DataRows.Count)

                 ' one of two entries: the day keeps the other one's time and amount
                 WithDialogs(Sub() list.ClickCell(3, "LadvImgDelete"), Press(DialogResult.Yes))
                 Assert.Equal(2, CInt(Scalar("select count(*) from tblTimeSheet")))
                 ' Deleting the 12:00-17:00 entry leaves 08:00-12:00: the day becomes 04:00 with a
                 ' netto of 200, and the footer 4 + 12 = 16.00.
                 Assert.Equal("04:00", CStr(Scalar("select fldTimeDiff from tblDay" & DayWhere, DayText(1))))
                 Assert.Equal(200D, CDec(Scalar("select fldNetto from tblDay" & DayWhere, DayText(1))))
                 Assert.Equal(3, list.DataRows.Count)
                 Assert.Equal("04:00", CStr(list.DataRows(1)(2)))
                 Assert.Equal("16.00", Footer())

                 ' the last entry: its day row goes too
                 WithDialogs(Sub() list.ClickCell(2, "LadvImgDelete"), Press(DialogResult.Yes))
                 Assert.Equal(0, CInt(Scalar("select count(*) from tblDay" & DayWhere, DayText(1))))
                 Assert.Equal(1, CInt(Scalar("select count(*) from tblTimeSheet")))
                 Assert.Equal(1, list.DataRows.Count)
                 Assert.Equal(Day(2), CDate(list.DataRows(0)(0)).Date)
                 Assert.Equal("12.00", Footer())
             End Sub)
    End Sub

    <Fact>
    Public Sub DeleteDay_RemovesItsEntriesAndResetsItsPlan()
        OnUi(Sub()
                 StartFresh()
                 ' This plan row for day 1 says 9 hours worked against 8 planned. Deleting the day
                 ' must reset fldIst and fldDiff and keep fldPlan.
                 Dim cmd As New SqlCeCommand("insert into tblDayPlan (fldFrom, fldPlan, fldIst, fldDiff) values (@from, '08:00', '09:00', '01:00')", DBaseHandling.conDatabase)
                 cmd.Parameters.AddWithValue("@from", Format(Day(1), "s"))
                 cmd.ExecuteNonQuery()
                 ' Row 1 is the day row, so its delete icon removes the whole day with its
                 ' entries.
                 WithDialogs(Sub() frmMain.advL_timeSheet.ClickCell(1, "LadvImgDelete"), Press(DialogResult.Yes))
                 Assert.Equal(1, CInt(Scalar("select count(*) from tblDay")))
                 Assert.Equal(0, CInt(Scalar("select count(*) from tblTimeSheet" & DayWhere, DayText(1))))
                 Assert.Equal(1, CInt(Scalar("select count(*) from tblTimeSheet")))
                 ' The reset value is written as 0:00, without the leading zero of the stored
                 ' 08:00.
                 Assert.Equal("0:00", CStr(Scalar("select fldIst from tblDayPlan")))
                 Assert.Equal("0:00", CStr(Scalar("select fldDiff from tblDayPlan")))
                 Assert.Equal("08:00", CStr(Scalar("select fldPlan from tblDayPlan")))
                 Assert.Equal(1, frmMain.advL_timeSheet.DataRows.Count)
                 Assert.Equal("12.00", Footer())
             End Sub)
    End Sub

    <Fact>
    Public Sub DuplicateDay_CopiesItsEntriesOntoTheNextFreeDay()
        OnUi(Sub()
                 StartFresh()
                 Dim shown As String = Nothing
                 ' The duplicate icon on the day row opens pnlDuplicateDay, where the source and
                 ' target dates are captured before OK.
                 WithDialogs(Sub() frmMain.advL_timeSheet.ClickCell(1, "LadvImgDuplicate"),
                             Sub(f)
                                 Dim d = CType(f, frm_TimesheetNew)
                                 shown = d.pnlDuplicateDay.Visible & "|" & Fields(d.dtlV_Duplicate, "DateTimeFrom", "DateTimeTo")
                                 TapToolbar(d.toolBar_Control, 1)
                             End Sub)
                 ' from the day's end to the day after the month's last day, at that day's start
                 Assert.Equal(String.Join("|", True, Day(1).AddHours(17), Day(3).AddHours(7)), shown)
                 Dim onDay3 As String = " from tblTimeSheet" & DayWhere
                 ' Both entries land on day 3 at their own times, 08:00 to 17:00. Netto is 200 +
                 ' 250 = 450, and the day sums to 4 + 5 = 09:00.
                 Assert.Equal(2, CInt(Scalar("select count(*)" & onDay3, DayText(3))))
                 Assert.Equal(Day(3).AddHours(8), CDate(Scalar("select min(fldFrom)" & onDay3, DayText(3))))
                 Assert.Equal(Day(3).AddHours(17), CDate(Scalar("select max(fldTo)" & onDay3, DayText(3))))
                 Assert.Equal(450D, CDec(Scalar("select sum(fldNetto)" & onDay3, DayText(3))))
                 Assert.Equal("09:00", CStr(Scalar("select fldTimeDiff from tblDay" & DayWhere, DayText(3))))
                 Dim list = frmMain.advL_timeSheet
                 Assert.Equal(3, list.DataRows.Count)
                 Assert.Equal(Day(3), CDate(list.DataRows(0)(0)).Date)
                 ' The footer is day 1's 9, day 2's 12 and day 3's 9 hours, giving 30.00.
                 Assert.Equal("30.00", Footer())
             End Sub)
    End Sub

    <Fact>
    Public Sub DuplicateDay_UnderADecimalComma_KeepsAmountsAndMissingRates_AlsoADayWithoutEntries()
        ' The culture is saved outside OnUi and set back in Finally, so the thread running the
        ' lambda does not keep de-DE for later runs.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        OnUi(Sub()
                 ' de-DE uses a decimal comma. The copied amounts below must still come out exact.
                 Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                 Try
                     StartFresh()
                     ' Scalar runs these updates as well. 212.5 gives a fractional amount, and the
                     ' 250 entry loses its rate so a null fldStdSatz is copied too.
                     Scalar("update tblTimeSheet set fldNetto = 212.5 where fldNetto = 200")
                     Scalar("update tblTimeSheet set fldStdSatz = null where fldNetto = 250")
                     WithDialogs(Sub() frmMain.advL_timeSheet.ClickCell(1, "LadvImgDuplicate"),
                                 Sub(f) TapToolbar(CType(f, frm_TimesheetNew).toolBar_Control, 1))
                     Dim onDay3 As String = " from tblTimeSheet" & DayWhere
                     ' 212.5 + 250 = 462.5 on day 3, and the one null rate stays null in the copy.
                     Assert.Equal(462.5D, CDec(Scalar("select sum(fldNetto)" & onDay3, DayText(3))))
                     Assert.Equal(1, CInt(Scalar("select count(*)" & onDay3 & " and fldStdSatz is null", DayText(3))))
                     Assert.Equal(462.5D, CDec(Scalar("select fldNetto from tblDay" & DayWhere, DayText(3))))

                     ' a day row without entries is copied as an empty day on the target day
                     Dim cmd As New SqlCeCommand("insert into tblDay (fldFrom, fldTo, fldNetto, fldTimeDiff) values (@from, @from, 0, '00:00')", DBaseHandling.conDatabase)
                     cmd.Parameters.AddWithValue("@from", Format(Day(10).AddHours(8), "s"))
                     cmd.ExecuteNonQuery()
                     frmMain.advL_timeSheet.ClickCell(0, "DateTime")
                     WithDialogs(Sub() frmMain.advL_timeSheet.ClickCell(0, "LadvImgDuplicate"),
                                 Sub(f)
                                     Dim d = CType(f, frm_TimesheetNew)
                                     ' The source is set to day 10 and the target to day 11 at
                                     ' 08:00 by hand. The empty day is written with the target's
                                     ' time as fldFrom and a netto of 0.
                                     d.dtlV_Duplicate.Items("DateTimeFrom").Value = Day(10)
                                     d.dtlV_Duplicate.Items("DateTimeTo").Value = Day(11).AddHours(8)
                                     TapToolbar(d.toolBar_Control, 1)
                                 End Sub)
                     Assert.Equal(Day(11).AddHours(8), CDate(Scalar("select fldFrom from tblDay" & DayWhere, DayText(11))))
                     Assert.Equal(0D, CDec(Scalar("select fldNetto from tblDay" & DayWhere, DayText(11))))
                     ' The earliest day row is still on day 1, so no day row was written before
                     ' it.
                     Assert.Equal(Day(1), CDate(Scalar("select min(fldFrom) from tblDay")).Date)
                 Finally
                     Threading.Thread.CurrentThread.CurrentCulture = culture
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub DuplicateDay_RefusesASourceWithoutDayAndATakenTarget()
        OnUi(Sub()
                 StartFresh()
                 Dim seen As New List(Of String)
                 Dim stayedOpen As Boolean
                 WithDialogs(Sub() frmMain.advL_timeSheet.ClickCell(1, "LadvImgDuplicate"),
                             Sub(f)
                                 Dim d = CType(f, frm_TimesheetNew)
                                 ' Day 2 already has a day row, so this target is refused with
                                 ' msgDuplicateTo and the dialog stays open.
                                 d.dtlV_Duplicate.Items("DateTimeTo").Value = Day(2).AddHours(9)
                                 OkRefused(d, seen)
                                 ' Day 5 has no day row, so this source is refused with
                                 ' msgDuplicateFrom.
                                 d.dtlV_Duplicate.Items("DateTimeFrom").Value = Day(5)
                                 d.dtlV_Duplicate.Items("DateTimeTo").Value = Day(6)
                                 OkRefused(d, seen)
                                 stayedOpen = f.Visible
                                 ' Button 0 then leaves without copying: the counts stay at 3
                                 ' entries and 2 days.
                                 TapToolbar(d.toolBar_Control, 0)
                             End Sub)
                 Assert.True(stayedOpen)
                 Assert.Contains(Msg("msgDuplicateTo"), seen(0))
                 Assert.Contains(Msg("msgDuplicateFrom"), seen(1))
                 Assert.Equal(3, CInt(Scalar("select count(*) from tblTimeSheet")))
                 Assert.Equal(2, CInt(Scalar("select count(*) from tblDay")))
             End Sub)
    End Sub

    <Fact>
    Public Sub StandardDay_IsCreatedOnRequestAndThenCopiedOntoTheNextFreeDay()
        OnUi(Sub()
                 StartFresh()
                 Dim seen As New List(Of String)
                 ' The first tap asks with the msgStandardDay text, and No leaves the three
                 ' entries as they were.
                 WithDialogs(Sub() Tap(frmMain.cmdDuplicate_Header), Press(DialogResult.No, seen))
                 Assert.Contains(Msg("msgStandardDay"), seen(0))
                 Assert.Equal(3, CInt(Scalar("select count(*) from tblTimeSheet")))

                 Dim shown As String = Nothing
                 ' Yes opens the new-entry form for the standard day. The answer sets a fixed date
                 ' from 09:00 to 12:30 and saves it.
                 WithDialogs(Sub() Tap(frmMain.cmdDuplicate_Header), Press(DialogResult.Yes),
                             Sub(f)
                                 Dim d = CType(f, frm_TimesheetNew)
                                 shown = Fields(d.dtlV_newTime, "DateTimeFrom")
                                 d.dtlV_newTime.Items("DateTimeFrom").Value = New Date(2000, 1, 1, 9, 0, 0)
                                 d.dtlV_newTime.Items("DateTimeTo").Value = New Date(2000, 1, 1, 12, 30, 0)
                                 TapToolbar(d.toolBar_Control, 1)
                             End Sub)
                 ' The form proposed that fixed date, saving wrote one day row on it, and the list
                 ' moved to that month.
                 Assert.Equal(New Date(2000, 1, 1), CDate(shown).Date)
                 Assert.Equal(1, CInt(Scalar("select count(*) from tblDay" & DayWhere, "2000-01-01")))
                 ' the list follows the new entry to its month
                 Assert.Equal(New Date(2000, 1, 1), CDate(frmMain.advL_timeSheet.DataRows(0)(0)).Date)

                 Tap(frmMain.cmdZeit)
                 WithDialogs(Sub() Tap(frmMain.cmdDuplicate_Header),
                             Sub(f)
                                 Dim d = CType(f, frm_TimesheetNew)
                                 shown = Fields(d.dtlV_Duplicate, "DateTimeFrom", "DateTimeTo")
                                 TapToolbar(d.toolBar_Control, 1)
                             End Sub)
                 ' This time the header goes straight to the day copy. The source is the standard
                 ' day and the target is day 3 at 07:00, the same target as for a copied day.
                 Assert.Equal(String.Join("|", New Date(2000, 1, 1), Day(3).AddHours(7)), shown)
                 Assert.Equal(Day(3).AddHours(9), CDate(Scalar("select fldFrom from tblTimeSheet" & DayWhere, DayText(3))))
                 ' The copied entry keeps its 09:00 start on day 3 and 3.5 hours, stored as 03:30.
                 Assert.Equal("03:30", CStr(Scalar("select fldTimeDiff from tblDay" & DayWhere, DayText(3))))
                 ' There are five entries: the three samples, the standard day's entry and its
                 ' copy.
                 Assert.Equal(5, CInt(Scalar("select count(*) from tblTimeSheet")))
                 Assert.Equal(3, frmMain.advL_timeSheet.DataRows.Count)
                 Assert.Equal(Day(3), CDate(frmMain.advL_timeSheet.DataRows(0)(0)).Date)
             End Sub)
    End Sub

    <Fact>
    Public Sub Duplicating_IsRefusedUnregisteredAboveFiveEntries()
        OnUi(Sub()
                 StartFresh()
                 For i As Integer = 1 To 3
                     Dim cmd As New SqlCeCommand("insert into tblTimeSheet (fldFrom, fldTo, fldTimeDiff) values (@from, @to, '01:00')", DBaseHandling.conDatabase)
                     ' Three more entries on day 10 bring tblTimeSheet to six, above the five
                     ' entries named in the method's name.
                     cmd.Parameters.AddWithValue("@from", Format(Day(10).AddHours(i), "s"))
                     cmd.Parameters.AddWithValue("@to", Format(Day(10).AddHours(i + 1), "s"))
                     cmd.ExecuteNonQuery()
                 Next
                 Dim seen As New List(Of String)
                 ' Entry, day and standard-day duplication are all tried in one act. Each shows a
                 ' message answered with OK, and every text must contain msgRegistry.
                 WithDialogs(Sub()
                                 frmMain.advL_timeSheet.ClickCell(3, "LadvImgDuplicate")
                                 frmMain.advL_timeSheet.ClickCell(1, "LadvImgDuplicate")
                                 Tap(frmMain.cmdDuplicate_Header)
                             End Sub, Press(DialogResult.OK, seen), Press(DialogResult.OK, seen), Press(DialogResult.OK, seen))
                 For Each s As String In seen
                     Assert.Contains(Msg("msgRegistry"), s)
                 Next
                 Assert.Equal(6, CInt(Scalar("select count(*) from tblTimeSheet")))
                 ' Nothing was copied, and the inserts above wrote no day row for day 10, so
                 ' tblDay keeps two rows.
                 Assert.Equal(2, CInt(Scalar("select count(*) from tblDay")))
             End Sub)
    End Sub

End Class
