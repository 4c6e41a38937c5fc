Imports System.Data.SqlServerCe
Imports Resco.Controls

''' <summary>The File menu's export, backup/restore/compact and settings.</summary>
Public Class FileMenuTests

    ''' <summary>
    ''' Starts the program; the File menu's dialogs are created on first use, as after a real
    ''' start (the program keeps them in globals that outlive a test).
    ''' </summary>
    Private Shared Sub Start(ByVal fresh As Boolean)
        frmSettings = Nothing
        frmExport = Nothing
        frmData = Nothing
        frmDateSelect = Nothing
        ' A fresh start resets the data. Otherwise the program starts again on the database as it
        ' was left, which is how saved settings are read back later.
        If fresh Then StartFresh() Else StartProgram(False)
    End Sub

    ''' <summary>Taps a row of the File menu (0 Settings, 1 Export, 2 Backup/Restore, 3 Quit).</summary>
    Private Shared Sub FileMenu(ByVal row As Integer)
        ' ClickCell's result is asserted, so a missing menu row fails here instead of leaving no
        ' dialog to answer.
        frmMain.sysMenuFile.PerformClick()
        Assert.True(frmMain.advL_MenuSys.ClickCell(row, "txtCell"))
    End Sub

    ''' <summary>
    ''' WithDialogs for dialogs opened from inside an answer: the answering dialog is still open
    ''' and modal, so the inner WithDialogs meets it first and leaves it alone.
    ''' </summary>
    Private Shared Sub Inside(ByVal owner As Form, ByVal act As Action, ByVal ParamArray answers() As Action(Of Form))
        ' With nothing to answer, the action runs directly.
        If answers.Length = 0 Then act() : Return
        ' The first answer only asserts that the dialog met first is the owner. It leaves the
        ' owner open for the caller.
        Dim all As New List(Of Action(Of Form)) From {Sub(f) Assert.Same(owner, f)}
        all.AddRange(answers)
        WithDialogs(act, all.ToArray())
    End Sub

    ''' <summary>
    ''' Answers the save dialog (under Mono a modal form of its own) as a user does: checks the
    ''' suggested name, types it with the folder, picks the file type and presses Save, the
    ''' dialog's AcceptButton. The dialog adds the type's extension.
    ''' </summary>
    Private Shared Function SaveAs(ByVal folder As String, ByVal type As String) As Action(Of Form)
        Return Sub(f)
                   Dim boxes = f.Controls.OfType(Of ComboBox)()
                   ' The name box is the only combo box with DropDown style. The type box is found
                   ' by the item it lists.
                   Dim name As ComboBox = boxes.Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                   ' The suggested name is "WRK-" plus the current year and month.
                   Assert.Equal("WRK-" & Format(Date.Today, "yyyy-MM"), name.Text)
                   ' The folder is typed into the name, so the file lands where ExportMonth reads
                   ' it back.
                   name.Text = IO.Path.Combine(folder, name.Text)
                   Dim types As ComboBox = boxes.Single(Function(c) c.Items.Contains(type))
                   types.SelectedIndex = types.Items.IndexOf(type)
                   CType(f.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    ''' <summary>File → Export: picks the shown month, exports it to folder as type.</summary>
    Private Shared Function ExportMonth(ByVal folder As String, ByVal type As String) As String
        ' The folder is emptied and created again, so the file read back is the one this export
        ' wrote.
        If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
        IO.Directory.CreateDirectory(folder)
        Dim seen As New List(Of String)
        WithDialogs(Sub() FileMenu(1),
                    Sub(f)
                        Dim ex = CType(f, frm_Export)
                        ' The export button stays hidden until a month is chosen.
                        Assert.False(ex.cmdExport.Visible)
                        Inside(ex, Sub() Tap(ex.cmdDate),
                               Sub(d) Assert.True(CType(d, frm_selectYearMonth).advL_Year.ClickCell(0, "")))
                        Assert.True(ex.cmdExport.Visible)
                        Assert.Equal(Format(Date.Today, "yyyy-MM"), ex.dtlvExport.Items("fldDatum").Text)
                        ' The save dialog comes first, then the message box, whose text goes into
                        ' seen.
                        Inside(ex, Sub() Tap(ex.cmdExport), SaveAs(folder, type), Press(DialogResult.OK, seen))
                        ' Button 0 closes the export dialog.
                        TapToolbar(ex.mainToolbar, 0)
                    End Sub)
        ' Single fails unless exactly one message was shown.
        Assert.Contains(int_pW_LanguageText.getMessage("msgExportDone"), seen.Single())
        Return IO.File.ReadAllText(IO.Path.Combine(folder, "WRK-" & Format(Date.Today, "yyyy-MM") & "." & type.ToLower()))
    End Function

    Private Shared Function Reader(ByVal sql As String, ByVal ParamArray values() As Object) As SqlCeDataReader
        Dim cmd As New SqlCeCommand(sql, DBaseHandling.conDatabase)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd.ExecuteReader()
    End Function

    Private Shared Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
        ' Used for statements without results. The reader is closed at once, so the connection is
        ' free for the next command.
        Reader(sql, values).Close()
    End Sub

    <Fact>
    Public Sub ExportWritesTheMonthsWorkReportToTheXmlFileChosen()
        OnUi(Sub()
                 Start(True)
                 Dim month As New Date(Date.Today.Year, Date.Today.Month, 1)
                 ' The ampersand and angle brackets only survive XDocument.Parse if the export
                 ' escapes them.
                 Execute("update tblTimeSheet set fldText = @p0", "R&D <review>")
                 Dim xml = XDocument.Parse(ExportMonth(IO.Path.Combine(IO.Path.GetTempPath(), "myTimeEasy-export"), "XML"))
                 Assert.All(xml.Descendants("Description"), Sub(d) Assert.Equal("R&D <review>", d.Value))

                 ' the month's entries by customer and time, and each customer's day totals
                 Dim entries As New List(Of String)
                 Dim days As New List(Of String)
                 Dim sums As New Dictionary(Of String, TimeSpan)
                 ' Covers the 1st up to, but not including, the next month's 1st. Rows are ordered
                 ' by customer and start, to match the report's customer and day nesting.
                 Dim r = Reader("select fldCustomer, fldFrom, fldTo, fldTimeDiff from tblTimeSheet where fldFrom >= @p0 and fldFrom < @p1 order by fldCustomer, fldFrom", Format(month, "s"), Format(month.AddMonths(1), "s"))
                 While r.Read()
                     Dim from As Date = r(1), till As Date = r(2)
                     entries.Add(r(0) & "|" & from.ToShortDateString & " " & from.ToShortTimeString & "|" & till.ToShortDateString & " " & till.ToShortTimeString & "|" & r(3))
                     Dim day As String = r(0) & "|" & from.ToShortDateString
                     ' days keeps each customer-and-day key in the order it first appears, while
                     ' sums adds up its times.
                     If Not sums.ContainsKey(day) Then days.Add(day) : sums(day) = TimeSpan.Zero
                     sums(day) += TimeSpan.Parse(r(3))
                 End While
                 r.Close()
                 ' The month's three entries from the start data.
                 Assert.Equal(3, entries.Count)

                 Dim shownEntries As New List(Of String)
                 Dim shownDays As New List(Of String)
                 ' Flattens the report's customer, day and position elements into strings of the
                 ' same shape.
                 For Each c In xml.Root.Elements("customer")
                     For Each d In c.Elements("day")
                         shownDays.Add(c.Element("CustomerName").Value & "|" & d.Element("Date").Value & "|" & d.Element("TimeSum").Value)
                         For Each p In d.Elements("position")
                             shownEntries.Add(c.Element("CustomerName").Value & "|" & p.Element("From").Value & "|" & p.Element("To").Value & "|" & p.Element("PositionTime").Value)
                         Next
                     Next
                 Next
                 Assert.Equal(entries, shownEntries)
                 ' Each day's total is formatted "hh:mm", for example a single 04:00 entry gives
                 ' "…|04:00".
                 Assert.Equal(days.Select(Function(d) d & "|" & sums(d).ToString("hh\:mm")), shownDays)

                 ' days without entries leave the report empty, and it is still written
                 Execute("delete from tblTimeSheet")
                 ' With no entries the root has no children, but the file is still written and
                 ' parses.
                 Assert.Empty(XDocument.Parse(ExportMonth(IO.Path.Combine(IO.Path.GetTempPath(), "myTimeEasy-export"), "XML")).Root.Elements())
             End Sub)
    End Sub

    <Fact>
    Public Sub CsvExportSumsEachCustomersDayAndLeavesOtherMonthsOut()
        OnUi(Sub()
                 Start(True)
                 Dim month As New Date(Date.Today.Year, Date.Today.Month, 1)
                 Dim day2 As Date = month.AddDays(1)
                 ' The 2nd's entry that starts at 07:00 in the start data supplies the customer
                 ' and work used below.
                 Dim r = Reader("select fldCustomer, fldWork from tblTimeSheet where fldFrom = @p0", Format(day2.AddHours(7), "s"))
                 r.Read()
                 Dim customer As String = r(0)
                 Dim work As String = r(1)
                 r.Close()
                 ' a second entry that day, and one in the month before
                 Dim insert = "insert into tblTimeSheet (fldFrom, fldTo, fldTimeDiff, fldStdSatz, fldNetto, fldProject, fldWork, fldContract, fldText, fldCustomer, fldBreak) values (@p0, @p1, @p2, '40', '60', '', @p3, '', @p4, @p5, '00:15')"
                 ' 19:00-21:00 with a 00:15 break gives 01:45. The quotes in the text test how the
                 ' CSV doubles them.
                 Execute(insert, Format(day2.AddHours(19), "s"), Format(day2.AddHours(21), "s"), "01:45", work, "evening ""late""", customer)
                 ' Three days before the 1st falls in the month before, so it must be left out.
                 Execute(insert, Format(month.AddDays(-3).AddHours(8), "s"), Format(month.AddDays(-3).AddHours(9), "s"), "01:00", work, "last month", customer)

                 Dim lines = ExportMonth(IO.Path.Combine(IO.Path.GetTempPath(), "myTimeEasy-exportcsv"), "CSV").Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                 Assert.Equal("""Customer"";""Date"";""From"";""To"";""Break"";""Time"";""HourlyWage"";""Project"";""Work"";""Contract"";""Description""", lines(0))
                 ' per customer and day a total row, then its entries: 3 days, 4 entries
                 Assert.Equal(8, lines.Length)
                 Dim d2 As String = """" & customer & """;""" & day2.ToShortDateString & """;"
                 ' The 2nd's total row: 12:00 + 01:45 = 13:45, with every other field empty.
                 Dim at As Integer = Array.IndexOf(lines, d2 & """"";"""";"""";""13:45"";"""";"""";"""";"""";""""")
                 ' The message lists all lines when the total row is missing.
                 Assert.True(at > 0, String.Join(vbLf, lines))
                 ' The rate is written with the program's decimal separator, intDecimal.
                 Assert.Equal(d2 & """" & day2.AddHours(7).ToShortTimeString & """;""" & day2.AddHours(19).ToShortTimeString & """;""00:00"";""12:00"";""50" & intDecimal & "00"";"""";""" & work & """;"""";""""", lines(at + 1))
                 ' A quote inside a field is written as two quotes within the quoted field.
                 Assert.Equal(d2 & """" & day2.AddHours(19).ToShortTimeString & """;""" & day2.AddHours(21).ToShortTimeString & """;""00:15"";""01:45"";""40" & intDecimal & "00"";"""";""" & work & """;"""";""evening """"late""""""", lines(at + 2))
                 Assert.DoesNotContain(lines, Function(l) l.Contains("last month") OrElse l.Contains(month.AddDays(-3).ToShortDateString))
             End Sub)
    End Sub

    <Fact>
    Public Sub ExportCancelledInTheSaveDialogAsksForTheMonthAgain()
        OnUi(Sub()
                 Start(True)
                 WithDialogs(Sub() FileMenu(1),
                             Sub(f)
                                 Dim ex = CType(f, frm_Export)
                                 Inside(ex, Sub() Tap(ex.cmdDate),
                                        Sub(d) Assert.True(CType(d, frm_selectYearMonth).advL_Year.ClickCell(0, "")))
                                 ' Cancel in the save dialog.
                                 Inside(ex, Sub() Tap(ex.cmdExport), Sub(s) CType(s.CancelButton, Button).PerformClick())
                                 ' The export button is hidden and the month cleared, so the month
                                 ' has to be chosen again.
                                 Assert.False(ex.cmdExport.Visible)
                                 Assert.Equal("", ex.dtlvExport.Items("fldDatum").Text)
                                 TapToolbar(ex.mainToolbar, 0)
                             End Sub)
             End Sub)
    End Sub

    ''' <summary>File → Backup/Restore: chooses the action and, for backup and restore, the program folder.</summary>
    Private Shared Sub Database(ByVal action As Integer, ByVal body As Action(Of frm_Database))
        WithDialogs(Sub() FileMenu(2),
                    Sub(f)
                        Dim dv = CType(f, frm_Database).detView
                        ' The tests use action 0 for backup, 1 for restore and 2 for compact.
                        CType(dv.Items("cbxAction"), ItemComboBox).SelectedIndex = action
                        ' Location 1 is where the tests expect backups, the folder AppPath()
                        ' returns. Compacting has no location.
                        If action < 2 Then CType(dv.Items("cbxLocation"), ItemComboBox).SelectedIndex = 1
                        body(CType(f, frm_Database))
                    End Sub)
    End Sub

    ''' <summary>Presses OK in the database dialog; returns the message then shown.</summary>
    Private Shared Function PressOk(ByVal f As frm_Database) As String
        Dim seen As New List(Of String)
        ' Button 1 is OK. The single message box that follows is answered and its text kept.
        Inside(f, Sub() TapToolbar(f.mainToolBar, 1), Press(DialogResult.OK, seen))
        Return seen.Single()
    End Function

    <Fact>
    Public Sub MonthsInvoiceDataSumsEachGroupsHoursAndAmount()
        OnUi(Sub()
                 Start(True)
                 Dim month As New Date(Date.Today.Year, Date.Today.Month, 1)
                 ' Demo Corp. 4:00 at 50; My Company 5:00 at no rate, then 12:00 at 50
                 Execute("update tblTimeSheet set fldStdSatz = 0 where fldFrom = @p0", Format(month.AddHours(12), "s"))
                 ' Called directly, so the invoice rows are built without any dialog.
                 Call New int_pW_Data_Zeit().generateInvoiceData(month)
                 Dim rows As New List(Of String)
                 Dim r = Reader("select fldCustomer, fldTimeDiff, fldBetrag from tblInvoice order by fldCustomer")
                 While r.Read()
                     rows.Add(r(0) & "|" & r(1) & "|" & r(2))
                 End While
                 r.Close()
                 ' Hours and amounts are summed per customer: 4 h at 50 = 200, and 5 h at 0 plus
                 ' 12 h at 50 gives 17 h and 600.
                 Assert.Equal({"Demo Corp.|4|200.00", "My Company|17|600.00"}, rows)
             End Sub)
    End Sub

    <Fact>
    Public Sub DatabaseIsBackedUpToAFileAndCompacted()
        OnUi(Sub()
                 Start(True)
                 ' The name typed last, plus the .sdf extension, in the program folder.
                 Dim backup As String = IO.Path.Combine(AppPath(), "myTeasy_backup.sdf")
                 IO.File.Delete(backup)
                 Dim done As String = int_pW_LanguageText.getMessage("msgDBDone")

                 Database(0, Sub(f)
                                 Dim name = f.detView.Items("txtFileName")
                                 ' The suggested name carries today's date as yyyyMMdd.
                                 Assert.Equal("myTeasy_" & Format(Date.Now, "yyyyMMdd"), name.Text)
                                 ' an empty file name is refused and the dialog stays open
                                 name.Text = ""
                                 ' The message names the empty field by its label.
                                 Assert.Contains(name.Label, PressOk(f))
                                 Assert.True(f.Visible)
                                 ' a name the copy fails on is refused, and the program goes on with its data
                                 name.Text = "myTeasy 12/2026"
                                 Assert.Contains(int_pW_LanguageText.getMessage("msgErr_MakeBackup"), PressOk(f))
                                 ' After the failed copy the live database still answers queries.
                                 Assert.Equal(3, CInt(StartTests.Scalar("select count(*) from tblTimeSheet")))
                                 name.Text = "myTeasy_backup"
                                 Assert.Contains(done, PressOk(f))
                             End Sub)
                 Assert.True(IO.File.Exists(backup))
                 Dim con As New SqlCeConnection With {.ConnectionString = "Data Source = " & backup & "; password = emiTym"}
                 con.Open()
                 ' The backup holds all three entries.
                 Assert.Equal(3, CInt(New SqlCeCommand("select count(*) from tblTimeSheet", con).ExecuteScalar()))
                 con.Close()

                 ' compacting keeps the data, and the program goes on with it
                 Database(2, Sub(f) Assert.Contains(done, PressOk(f)))
                 Assert.Equal(3, CInt(StartTests.Scalar("select count(*) from tblTimeSheet")))
                 ' The list is reloaded with the month's two days.
                 Assert.Equal(2, frmMain.advL_timeSheet.DataRows.Count)
                 IO.File.Delete(backup)
             End Sub)
    End Sub

    <Fact>
    Public Sub RestoreReplacesTheDataWithTheBackupAndReloadsSettingsAndList()
        OnUi(Sub()
                 Start(True)
                 Dim backup As String = IO.Path.Combine(AppPath(), "myTeasy_restore.sdf")
                 IO.File.Delete(backup)
                 ' The backup is made before the data changes.
                 Database(0, Sub(f)
                                 f.detView.Items("txtFileName").Text = "myTeasy_restore"
                                 PressOk(f)
                             End Sub)

                 ' after the backup: day 2 deleted, another break set
                 Dim day2 As String = Format(New Date(Date.Today.Year, Date.Today.Month, 2), "s")
                 ' Both tables lose the 2nd, leaving one day row.
                 Execute("delete from tblTimeSheet where fldFrom >= @p0", day2)
                 Execute("delete from tblDay where fldFrom >= @p0", day2)
                 Execute("update tblSettings set fldBreak = '01:00' where fldKey = 1")
                 ' Reloads the settings, so actBreak shows the changed break.
                 loadStandards()
                 Assert.Equal("01:00", actBreak)

                 Database(1, Sub(f)
                                 Assert.Contains("myTeasy_restore.sdf", CType(f.detView.Items("cbxFiles"), ItemComboBox).StringData)
                                 ' a listed backup that is gone by then is refused, and the data stays usable
                                 IO.File.Copy(backup, backup & ".away", True)
                                 IO.File.Delete(backup)
                                 f.detView.Items("cbxFiles").Text = "myTeasy_restore.sdf"
                                 Assert.Contains(int_pW_LanguageText.getMessage("msgErr_RestoreBackup"), PressOk(f))
                                 ' The failed restore left the current data in place and usable.
                                 Assert.Equal(1, CInt(StartTests.Scalar("select count(*) from tblDay")))
                                 IO.File.Move(backup & ".away", backup)
                                 Assert.Contains(int_pW_LanguageText.getMessage("msgDBDone"), PressOk(f))
                             End Sub)
                 ' The restored data has both days again, and the break is back to the backup's
                 ' value.
                 Assert.Equal(3, CInt(StartTests.Scalar("select count(*) from tblTimeSheet")))
                 Assert.Equal(2, CInt(StartTests.Scalar("select count(*) from tblDay")))
                 Assert.Equal("00:00", actBreak)
                 Assert.Equal(2, frmMain.advL_timeSheet.DataRows.Count)
                 ' The reloaded list shows the 2nd on top.
                 Assert.Equal(2, CDate(frmMain.advL_timeSheet.DataRows(0)(0)).Day)
                 IO.File.Delete(backup)
             End Sub)
    End Sub

    <Fact>
    Public Sub ChoosingRestoreListsTheBackupsOfTheFirstLocationWithoutAnError()
        OnUi(Sub()
                 Start(True)
                 Dim listed As String() = Nothing
                 ' chosen inside the dialog's own loop, so a message box it shows is met as unexpected
                 WithDialogs(Sub() FileMenu(2),
                             Sub(f)
                                 Dim dv = CType(f, frm_Database).detView
                                 ' Queued on the dialog's own loop. A message box shown while
                                 ' choosing restore would find no answer and be met as unexpected.
                                 f.BeginInvoke(New Action(Sub()
                                                              CType(dv.Items("cbxAction"), ItemComboBox).SelectedIndex = 1
                                                              listed = CType(dv.Items("cbxFiles"), ItemComboBox).StringData
                                                              ' Button 0 leaves the dialog without restoring.
                                                              TapToolbar(CType(f, frm_Database).mainToolBar, 0)
                                                          End Sub))
                             End Sub)
                 Dim home As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                 ' The list must match the .sdf files of the personal folder, in the order
                 ' GetFiles returns them.
                 Assert.Equal(New IO.DirectoryInfo(home).GetFiles("*.sdf").Select(Function(i) i.Name), listed)
             End Sub)
    End Sub

    <Fact>
    Public Sub RestoreDoesNotOfferTheLiveDatabase()
        OnUi(Sub()
                 Start(True)
                 Database(1, Sub(f)
                                 Assert.True(IO.File.Exists(AppPath() & "\db_myTimeEasy.sdf"))
                                 ' The live database file exists but is not offered for restore.
                                 Assert.DoesNotContain("db_myTimeEasy.sdf", CType(f.detView.Items("cbxFiles"), ItemComboBox).StringData)
                                 TapToolbar(f.mainToolBar, 0)
                             End Sub)
             End Sub)
    End Sub

    ''' <summary>File → Settings: fill sets the fields, then the toolbar button with image 0 (Cancel) or 1 (OK).</summary>
    Private Shared Sub Settings(ByVal fill As Action(Of DetailView), ByVal button As Integer)
        WithDialogs(Sub() FileMenu(0),
                    Sub(f)
                        fill(CType(f, frm_Settings).dtlvSettingsEdit)
                        TapToolbar(CType(f, frm_Settings).mainToolBar, button)
                    End Sub)
    End Sub

    <Fact>
    Public Sub SettingsAreSavedAndUsedByNewEntriesAndPlans()
        OnUi(Sub()
                 Start(True)
                 Settings(Sub(dv)
                              ' The defaults after a fresh start.
                              Assert.Equal({"08:00", "False", "False", "00:00", "True"}, {dv.Items("fldPlanzeit").Text, dv.Items("fldSamstag").Value.ToString, dv.Items("fldSonntag").Value.ToString, dv.Items("fldBreak").Text, dv.Items("fldSound").Value.ToString})
                              dv.Items("fldPlanzeit").Text = "07:30"
                              dv.Items("fldSamstag").Value = True
                              dv.Items("fldBreak").Text = "00:45"
                              dv.Items("fldSound").Value = False
                          End Sub, 1)
                 Dim r = Reader("select flddefTime, fldSaturday, fldSunday, fldBreak, fldSound from tblSettings where fldKey = 1")
                 Assert.True(r.Read())
                 ' The stored times are read back in "HH:mm" format.
                 Assert.Equal({"07:30", "True", "False", "00:45", "False"}, {Format(r(0), "HH:mm"), r(1).ToString, r(2).ToString, Format(r(3), "HH:mm"), r(4).ToString})
                 r.Close()

                 ' a new entry after the last one of day 2 gets the default break
                 WithDialogs(Sub() Assert.True(frmMain.advL_timeSheet.ClickCell(0, "LadvImgInsert")),
                             Sub(f)
                                 Assert.Equal("00:45", CType(f, frm_TimesheetNew).dtlV_newTime.Items("fldBreak").Text)
                                 TapToolbar(CType(f, frm_TimesheetNew).toolBar_Control, 1)
                             End Sub)
                 ' The new entry starts at 19:00, the end of the 2nd's last entry. The proposed
                 ' end is two hours later.
                 r = Reader("select fldTimeDiff, fldBreak from tblTimeSheet where fldFrom = @p0", Format(New Date(Date.Today.Year, Date.Today.Month, 2, 19, 0, 0), "s"))
                 Assert.True(r.Read())
                 ' 2:00 minus the 00:45 default break gives 01:15.
                 Assert.Equal({"01:15", "00:45"}, {r(0).ToString, r(1).ToString})
                 r.Close()

                 ' a new plan month takes the daily target on every day but Sundays
                 Tap(frmMain.cmdPlanIst)
                 Tap(frmMain.cmdNew_Header)
                 Assert.Equal("07:30", frmMain.dtlvPlanEdit.Items("fldPlanzeit").Text)
                 Assert.True(frmMain.dtlvPlanEdit.Items("fldSamstag").Value)
                 Assert.False(frmMain.dtlvPlanEdit.Items("fldSonntag").Value)
                 ' Button 1 saves the plan month.
                 TapToolbar(frmMain.mainToolBar, 1)
                 Dim month As New Date(Date.Today.Year, Date.Today.Month, 1)
                 ' Every day of the month except Sundays, because Saturday is on and Sunday is
                 ' off.
                 Dim planned = Enumerable.Range(0, Date.DaysInMonth(month.Year, month.Month)).Count(Function(i) month.AddDays(i).DayOfWeek <> DayOfWeek.Sunday)
                 Assert.Equal(planned, CInt(StartTests.Scalar("select count(*) from tblDayPlan")))
                 Assert.Equal(planned, CInt(StartTests.Scalar("select count(*) from tblDayPlan where fldPlan = '07:30'")))
             End Sub)
    End Sub

    <Fact>
    Public Sub SavedSettingsAreReadBackOnALaterStart_CancelSavesNothing()
        OnUi(Sub()
                 Start(True)
                 Settings(Sub(dv)
                              dv.Items("fldPlanzeit").Text = "06:15"
                              dv.Items("fldSonntag").Value = True
                              dv.Items("fldBreak").Text = "00:30"
                              dv.Items("fldSound").Value = False
                          End Sub, 1)
                 ' Cleared so the asserts below pass only if the restart reads the values back.
                 actPlanZeit = Nothing : actBreak = Nothing

                 ' Restarts on the saved database without resetting it.
                 Start(False)
                 Assert.Equal({"06:15", "False", "True", "00:30", "False"}, {actPlanZeit, actPlanSamstag.ToString, actPlanSonntag.ToString, actBreak, actSound.ToString})
                 Settings(Sub(dv)
                              Assert.Equal({"06:15", "False", "True", "00:30", "False"}, {dv.Items("fldPlanzeit").Text, dv.Items("fldSamstag").Value.ToString, dv.Items("fldSonntag").Value.ToString, dv.Items("fldBreak").Text, dv.Items("fldSound").Value.ToString})
                              dv.Items("fldBreak").Text = "01:00"
                          End Sub, 0)
                 Assert.Equal("00:30", Format(StartTests.Scalar("select fldBreak from tblSettings where fldKey = 1"), "HH:mm"))
                 Assert.Equal("00:30", actBreak)
             End Sub)
    End Sub

End Class
