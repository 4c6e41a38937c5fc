''' <summary>
''' Main form of a time recorder with two modes chosen by swtCoreSystem. The first is a time list of
''' days from tblDay that expand into their tblTimeSheet positions; the second is a plan list of
''' tblDayPlan rows with plan, actual and difference times. The shown period lives in the shared
''' wkFrom and wkTo: the month buttons, month picker, mode buttons and entry dialog set them, then
''' loadTimesheet refills dset through LoadDataBase and rebinds the active list. List clicks are
''' routed by row template and cell name to open, insert, duplicate, update and delete actions, most
''' of which pass swtAction and dates to the shared entry dialog and reload afterwards. A popup list
''' stands in for the top menus, and the plan-month editor borrows the toolbar and the Closing
''' event: its OK and Cancel close the form, and Closing in plan mode saves on OK and cancels the
''' close.
''' </summary>
Public Class frm_Main

    ''' <summary>
    ''' Image list behind mainToolBar's buttons. setToolbar builds a new one on each call in help or
    ''' plan mode, so button ImageIndex values refer to the order icons are added there.
    ''' </summary>
    Friend imgLst_Icons As System.Windows.Forms.ImageList
    ''' <summary>
    ''' One dialog instance reused for new, insert, update and duplicate actions. Callers set
    ''' swtAction and the date variables before ShowDialog and mostly reload the list from wkFrom
    ''' and wkTo after it.
    ''' </summary>
    Private frmTimeNew As New frm_TimesheetNew
    ''' <summary>
    ''' Shown by the one-day position query when SQL fails, after wkExceptionModule,
    ''' wkExceptionAction and wkSQLException have been filled for it.
    ''' </summary>
    Private frmError As New frm_errorDisplay
    ''' <summary>
    ''' Which top menu the popup list shows: 0 means closed, 1 to 4 stand for File, Data, Extras and
    ''' Info. A click on the menu already open hides the popup instead of rebuilding it, and the
    ''' close paths set it back to 0.
    ''' </summary>
    Dim wkMenuIndex As Integer
    ''' <summary>
    ''' Plan helper: insertPlanDaten when a plan month is saved, resetPlanDaten after a day is
    ''' deleted, and deletePlanDaten from the header button in plan mode.
    ''' </summary>
    Private int_pW_Plan As New int_pW_Data_Plan
    ''' <summary>
    ''' Time helper: updateTag after a position is deleted, registryCheck for the duplicate licence
    ''' gate, and duplicateTagCheck before a duplicate from the header.
    ''' </summary>
    Private int_pW_Zeit As New int_pW_Data_Zeit
    ''' <summary>
    ''' Holds tblDay, tblDaySpesen and tblDayPlan as LoadDataBase fills them; the two lists take
    ''' their DataSource from these tables.
    ''' </summary>
    Dim dset As New DataSet
    Private tmpTSDate As Date
    Private tmpTsTime As Date
    Private monthlyTotal As Date
    ''' <summary>
    ''' Reassigned by each query method before use, so their values only matter inside the call that
    ''' set them.
    ''' </summary>
    Private cmd As SqlServerCe.SqlCeCommand
    Private dtr As SqlServerCe.SqlCeDataReader
    Private daSelect As SqlServerCe.SqlCeDataAdapter
    ''' <summary>
    ''' Set just before each command or adapter that runs it.
    ''' </summary>
    Private strSql As String
    ''' <summary>
    ''' When set, Closing in first-run or time mode re-enables the four top menus, releases the help
    ''' toolbar button and cancels the close instead of letting the form shut.
    ''' </summary>
    Private swHelp As Boolean
    ''' <summary>
    ''' Where verwaltungPlan places the plan-month panel.
    ''' </summary>
    Private pnlLocation As Point
    ''' <summary>
    ''' Copy of the time list's position, taken by cmdPlanIst_Click so the plan list covers the same
    ''' area.
    ''' </summary>
    Private advlLocation As Point
    ''' <summary>
    ''' Read by setToolbar in plan mode: when True the toolbar is hidden once and the flag drops
    ''' back to False. cmdNew_Click clears it before opening the plan panel so the plan buttons are
    ''' built.
    ''' </summary>
    Private swtDisposeControl As Boolean
    Private swCheckOk As Boolean
    ''' <summary>
    ''' Row of advl_Plan whose plan time is being edited in pnlEditData; set on the update click and
    ''' read by cmdSave_Click for the actual time and the day.
    ''' </summary>
    Private wkDataRowIdx As Integer
    Private wkAutoID As Integer
    Private wkSelected As Integer
    Private swtSpesenPosition As Boolean
    Public swtInvoiceData As Boolean

    Private Sub init2()
    End Sub
    ''' <summary>
    ''' The licence object and the language texts are created before InitializeComponent, which here
    ''' returns a Boolean; only on True does the rest of the setup run and the logo and loading
    ''' label get hidden.
    ''' </summary>
    Private Sub frm_Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lets pending window messages run so the form can paint before the slow setup below.
        Application.DoEvents()
        License = New pocketWorks.dev.License("pocketWorks", "myTimeEasy", barrRPN)
        int_pW_LanguageText = New int_pW_LanguageText("myTimeEasy", int_pW_LanguageText.FileType.TEXT)
        If InitializeComponent() Then
            frm_Main_Load_New()
            ' frm_Main_Load_New reads swFirstRun to expand the first day, so the flag is cleared
            ' only after it has run.
            swFirstRun = False
            Me.pbxLogo.Visible = False
            Me.lblLoad.Visible = False

        End If
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Colors, texts and images are applied to the controls, then the toolbar. The time cell
    ''' formats are chosen before the first load so the position rows show with them, and then the
    ''' range is set from actDate and the list filled. Returns no value.
    ''' </summary>
    Public Function frm_Main_Load_New() As Object
        setColor()
        setText()
        setButtons()
        regionalSettings()
        pW_settings()
        pW_DatabaseHandling()
        setToolbar()

        ' Template 3 is the position row that openPosition inserts; its cells 1 and 3 hold times
        ' and show as 24-hour HH:mm by default.
        CType(Me.advL_timeSheet.Templates(3)(1), Resco.Controls.TextCell).FormatString = "{0:HH:mm}"
        CType(Me.advL_timeSheet.Templates(3)(3), Resco.Controls.TextCell).FormatString = "{0:HH:mm}"
        ' A non-empty AM designator marks a culture with a 12-hour clock, so both cells switch to
        ' hh:mm with the designator, e.g. 14:05 then shows as 02:05 PM.
        If System.Globalization.DateTimeFormatInfo.CurrentInfo.AMDesignator <> "" Then
            CType(Me.advL_timeSheet.Templates(3)(1), Resco.Controls.TextCell).FormatString = "{0:hh:mm tt}"
            CType(Me.advL_timeSheet.Templates(3)(3), Resco.Controls.TextCell).FormatString = "{0:hh:mm tt}"
        End If
        ' LoadDataBase selects fldFrom >= wkFrom and < wkTo, so this half-open range covers one
        ' month starting at actDate.
        wkTo = actDate.AddMonths(1)
        wkFrom = actDate
        loadTimesheet()
        Cursor.Current = Cursors.Default
        ' On first run the second data row is selected and expanded; openPosition reads the day
        ' from column 0 of the selected row and inserts its positions after it.
        If swFirstRun Then
            Me.advL_timeSheet.DataRows(1).Selected = True
            Me.openPosition(1, Me.advL_timeSheet.SelectedRow.Item(0))
        End If

        ' First-run help is shown in two passes, first with the mode set to firstRun, then with
        ' time mode and the main help topic, which leaves the form in time mode.
        If swtFirstRun Then
            swtCoreSystem = coreSystemType.firstRun
            swGlobalHelp = swGlobalHelpEnum.FirstRun
            frmHelp.ShowDialog()
            swtCoreSystem = coreSystemType.zeiterfassung
            swGlobalHelp = swGlobalHelpEnum.Main
            frmHelp.ShowDialog()
        End If

    End Function
    ''' <summary>
    ''' Refreshes whichever list the current mode shows. In time mode the index of the selected day
    ''' is kept so the same position in the refreshed list is selected again. The expanded position
    ''' rows are not rebuilt here, so callers that want them call openPosition afterwards.
    ''' </summary>
    Public Sub loadTimesheet()
        Dim intSelected As Integer
        Select Case swtCoreSystem
            Case coreSystemType.zeiterfassung
                Try
                    ' If reading the selection throws, the Try leaves intSelected at 0.
                    intSelected = Me.advL_timeSheet.DataRows.IndexOf(Me.advL_timeSheet.SelectedRow)
                Catch ex As Exception
                End Try
                ' The list is cleared and bound to tblDay both before and after the fill, so the
                ' rows shown at the end come from the table LoadDataBase has just filled.
                Me.advL_timeSheet.DataRows.Clear()
                Me.advL_timeSheet.DataSource = Me.dset.Tables("tblDay")
                Me.LoadDataBase(Me.dset, wkFrom, wkTo)
                Me.advL_timeSheet.DataRows.Clear()
                Me.advL_timeSheet.DataSource = Me.dset.Tables("tblDay")
                ' Footer template 4 gets its label in cell 1; cell 0 holds the hour total
                ' LoadDataBase wrote.
                Me.advL_timeSheet.Templates(4)(1).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlTimeStd")
                If Me.advL_timeSheet.DataRows.Count > 0 Then
                    ' Row 0 is deselected first, then the remembered index is selected; an index
                    ' past the end of a shorter list is swallowed by the Try.
                    Me.advL_timeSheet.DataRows(0).Selected = False
                    Try
                        Me.advL_timeSheet.DataRows(intSelected).Selected = True
                    Catch ex As Exception
                    End Try
                End If
            Case coreSystemType.planist
                ' Plan mode fills first and binds afterwards; the footer label goes in template 2
                ' cell 0, next to the totals LoadDataBase placed in cells 1 to 3.
                Me.LoadDataBase(Me.dset, wkFrom, wkTo)
                Me.advl_Plan.Templates(2)(0).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlTotalPlan")
                Me.advl_Plan.DataRows.Clear()
                Me.advl_Plan.DataSource = Me.dset.Tables("tblDayPlan")
                If Me.advl_Plan.DataRows.Count > 0 Then
                    Me.advl_Plan.DataRows(0).Selected = False
                End If
        End Select
        ' The header text follows the mode and actDate, which the month buttons and the entry
        ' dialog may have changed.
        setAdvlHeader()
    End Sub
    ''' <summary>
    ''' Fills the tables of the dataset passed in for the current mode with rows whose fldFrom lies
    ''' in [wkFrom1, wkTo1). It then writes the period's totals into the list footers. No value is
    ''' assigned, so the Boolean result stays False.
    ''' </summary>
    Function LoadDataBase(ByRef dset As DataSet, ByVal wkFrom1 As Date, ByVal wkTo1 As Date) As Boolean
        Dim strFrom, strTo As String

        ' Each table is cleared in its own Try, so a table that has not been filled yet does not
        ' stop the others or the load.
        Try
            dset.Tables("tblDay").Clear()
        Catch ex1 As Exception
        End Try
        Try
            dset.Tables("tblDaySpesen").Clear()
        Catch ex1 As Exception
        End Try
        Try
            dset.Tables("tblDayPlan").Clear()
        Catch ex1 As Exception
        End Try
        ' The "s" format gives the sortable form yyyy-MM-ddTHH:mm:ss, passed as parameters for the
        ' range comparison.
        strFrom = Format(wkFrom1, "s")
        strTo = Format(wkTo1, "s")
        Select Case swtCoreSystem
            Case coreSystemType.zeiterfassung
                Try
                    ' Time mode reads days newest first.
                    strSql = "Select * from tblDay where fldFrom >= @from " & " and fldFrom < @to order by fldFrom desc"
                    Me.daSelect = New SqlServerCe.SqlCeDataAdapter(strSql, DBaseHandling.conDatabase)
                    daSelect.SelectCommand.Parameters.AddWithValue("@from", strFrom)
                    daSelect.SelectCommand.Parameters.AddWithValue("@to", strTo)
                    daSelect.Fill(dset, "tblDay")
                Catch ex As SqlServerCe.SqlCeException
                    ' A SQL error is shown in a message box and the method goes on with whatever
                    ' the table holds.
                    MessageBox.Show(ex.Message)
                End Try
                Try
                    Dim dr As DataRow
                    Dim wkTimeSpan, wkTotalTime As TimeSpan
                    Dim wkDecimal As Decimal
                    Dim wkCurrencyDecimal As Decimal
                    ' Sums fldTimeDiff as TimeSpans. Rows of 8:30 and 7:45 give 16:15, whose
                    ' TotalHours, 16.25, goes into footer cell 0 in the Standard numeric style.
                    ' Only SqlCeException is caught here, so a fldTimeDiff text that
                    ' TimeSpan.Parse rejects leaves the method with that exception.
                    For Each dr In dset.Tables(0).Rows
                        wkTimeSpan = TimeSpan.Parse(dr("fldTimeDiff").ToString)
                        wkTotalTime = wkTotalTime.Add(wkTimeSpan)
                        wkDecimal = GetLocalMoney(dr("fldNetto"), False)
                        wkCurrencyDecimal = Decimal.Add(wkCurrencyDecimal, wkDecimal)
                    Next
                    Me.advL_timeSheet.Templates(4)(0).CellSource.ConstantData = GetLocalMoney(wkTotalTime.TotalHours, False)

                Catch ex As SqlServerCe.SqlCeException
                    MessageBox.Show(ex.Message)
                End Try
            Case coreSystemType.planist
                Try
                    ' Plan mode reads days oldest first, in calendar order.
                    strSql = "Select * from tblDayPlan where fldFrom >= @from " & " and fldFrom < @to order by fldFrom asc"
                    Me.daSelect = New SqlServerCe.SqlCeDataAdapter(strSql, DBaseHandling.conDatabase)
                    daSelect.SelectCommand.Parameters.AddWithValue("@from", strFrom)
                    daSelect.SelectCommand.Parameters.AddWithValue("@to", strTo)
                    daSelect.Fill(dset, "tblDayPlan")
                Catch ex As SqlServerCe.SqlCeException
                    MessageBox.Show(ex.Message)
                End Try
                Try
                    Dim dr As DataRow
                    Dim wkTimeSpan, wkTotalTime As TimeSpan
                    Dim wkTimeSpanPlan, wkTotalTimePlan As TimeSpan
                    Dim wkTimeSpanIst, wkTotalTimeIst As TimeSpan
                    ' Plan, actual and difference are summed separately, each parsed as a
                    ' TimeSpan, so a negative difference such as -00:30 lowers its total. Totals
                    ' go to footer cells 1, 2 and 3 as hours, e.g. 20 days planned at 08:00 give
                    ' 160.
                    For Each dr In dset.Tables("tblDayPlan").Rows
                        wkTimeSpanPlan = TimeSpan.Parse(dr("fldPlan").ToString)
                        wkTotalTimePlan = wkTotalTimePlan.Add(wkTimeSpanPlan)
                        wkTimeSpanIst = TimeSpan.Parse(dr("fldIst").ToString)
                        wkTotalTimeIst = wkTotalTimeIst.Add(wkTimeSpanIst)
                        wkTimeSpan = TimeSpan.Parse(dr("fldDiff").ToString)
                        wkTotalTime = wkTotalTime.Add(wkTimeSpan)
                    Next
                    Me.advl_Plan.Templates(2)(1).CellSource.ConstantData = GetLocalMoney(wkTotalTimePlan.TotalHours, False)
                    Me.advl_Plan.Templates(2)(2).CellSource.ConstantData = GetLocalMoney(wkTotalTimeIst.TotalHours, False)
                    Me.advl_Plan.Templates(2)(3).CellSource.ConstantData = GetLocalMoney(wkTotalTime.TotalHours, False)
                Catch ex As SqlServerCe.SqlCeException
                    MessageBox.Show(ex.Message)
                End Try

        End Select

    End Function

    ''' <summary>
    ''' Routes a click in the time list by the row's template and the clicked cell's name. Template
    ''' 1 is a day row, template 2 the selected day (setColor gives it the selected color), and
    ''' template 3 a position row inserted by openPosition. Any open popup menu is closed first.
    ''' </summary>
    Private Sub advL_timeSheet_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles advL_timeSheet.CellClick
        If Me.advL_MenuSys.Visible Then
            Me.advL_MenuSys.Visible = False
        End If
        Dim results As DialogResult

        Select Case e.DataRow.CurrentTemplateIndex
            Case 1
                Select Case e.Cell.Name
                    ' Opens a day. Its positions are first inserted after the clicked row, then
                    ' the template-3 rows below the previously selected day are removed up to the
                    ' next other row or the end, and then the clicked row is selected. Example:
                    ' day at row 2 open with positions at 3 and 4, click on the day at row 6.
                    ' Positions go in from row 7, rows 3 and 4 are removed, and the clicked day
                    ' ends at row 4 with its positions after it.
                    Case "LadvImgNavigateDown", "DateTime", "TimeFrom", "TimeTo", "Diff"
                        Me.openPosition(e.RowIndex, e.DataRow(0))
                        If Me.advL_timeSheet.DataRows.IndexOf(Me.advL_timeSheet.SelectedRow) < Me.advL_timeSheet.DataRows.Count - 1 Then
                            Do Until Me.advL_timeSheet.DataRows(Me.advL_timeSheet.DataRows.IndexOf(Me.advL_timeSheet.SelectedRow) + 1).CurrentTemplateIndex <> 3
                                Me.advL_timeSheet.DataRows.RemoveAt(Me.advL_timeSheet.DataRows.IndexOf(Me.advL_timeSheet.SelectedRow) + 1)
                                If Me.advL_timeSheet.DataRows.IndexOf(Me.advL_timeSheet.SelectedRow) = Me.advL_timeSheet.DataRows.Count - 1 Then
                                    Exit Do
                                End If
                            Loop
                        End If
                        e.DataRow.Selected = True

                    ' Day rows are deleted by the date in column 1. deleteDay removes the day, all
                    ' its positions and its plan data.
                    Case "LadvImgDelete"
                        results = MessageBox.Show(msgDelMessage, msgDelHeader, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        If results = DialogResult.Yes Then
                            Me.deleteDay(Me.advL_timeSheet.DataRows(e.RowIndex).Item(1))
                        End If

                    ' Insert on a day: swtAction 3 and the day from column 1 go to the dialog
                    ' through newPosition. The reload there drops the expanded positions, so the
                    ' selected day, if any, is opened again afterwards.
                    Case "LadvImgInsert"
                        swtAction = 3
                        e.DataRow.Selected = True
                        newDateTimeFrom = Me.advL_timeSheet.DataRows(e.RowIndex).Item(1)
                        Me.newPosition()
                        If Me.advL_timeSheet.SelectedRow IsNot Nothing Then Me.openPosition(Me.advL_timeSheet.DataRows.IndexOf(Me.advL_timeSheet.SelectedRow), Me.advL_timeSheet.SelectedRow.Item(0))
                End Select
            Case 2
                Select Case e.Cell.Name
                    ' Collapsing: the day is deselected and the template-3 rows directly below it
                    ' are removed, stopping at the first other row or the end of the list.
                    Case "LadvImgNavigateUp", "DateTime", "TimeFrom", "TimeTo", "Diff"
                        e.DataRow.Selected = False
                        If e.RowIndex < Me.advL_timeSheet.DataRows.Count - 1 Then
                            Do Until Me.advL_timeSheet.DataRows(e.RowIndex + 1).CurrentTemplateIndex <> 3
                                Me.advL_timeSheet.DataRows.RemoveAt(e.RowIndex + 1)
                                If e.RowIndex = Me.advL_timeSheet.DataRows.Count - 1 Then
                                    Exit Do
                                End If
                            Loop
                        End If
                    Case "LadvImgDelete"
                        results = MessageBox.Show(msgDelMessage, msgDelHeader, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        If results = DialogResult.Yes Then
                            Me.deleteDay(Me.advL_timeSheet.DataRows(e.RowIndex).Item(1))
                        End If

                    Case "LadvImgInsert"
                        swtAction = 3
                        newDateTimeFrom = Me.advL_timeSheet.DataRows(e.RowIndex).Item(1)
                        Me.newPosition()
                        If Me.advL_timeSheet.SelectedRow IsNot Nothing Then Me.openPosition(Me.advL_timeSheet.DataRows.IndexOf(Me.advL_timeSheet.SelectedRow), Me.advL_timeSheet.SelectedRow.Item(0))

                    ' For an unregistered licence, registryCheck returning True shows the
                    ' registration message and ends the handler. Otherwise swtAction 4 with the
                    ' day's date from column 1 goes to the dialog.
                    Case "LadvImgDuplicate"
                        If Not License.REGISTERED Then
                            If int_pW_Zeit.registryCheck() Then
                                msgText = int_pW_LanguageText.getMessage("msgRegistry")
                                msgHeader = int_pW_LanguageText.getMessage("msgRegistryhEADER")
                                MessageBox.Show(msgText, msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        End If
                        e.DataRow.Selected = False
                        swtAction = 4
                        newDateTimeFrom = Me.advL_timeSheet.DataRows(e.RowIndex).Item(1)
                        Me.newPosition()
                End Select

            Case 3
                Select Case e.Cell.Name
                    ' A position is deleted by its start time in column 0. The day is opened again
                    ' inside a Try, because deleteDayPosition removes the whole day when no
                    ' positions are left, and then nothing is selected.
                    Case "LadvImgDelete"
                        results = MessageBox.Show(msgDelMessage, msgDelHeader, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        If results = DialogResult.Yes Then
                            Me.deleteDayPosition(e.DataRow(0))
                            int_pW_Zeit.updateTag(e.DataRow(0))
                        Try
                            Me.openPosition(Me.advL_timeSheet.DataRows.IndexOf(Me.advL_timeSheet.SelectedRow), Me.advL_timeSheet.SelectedRow.Item(0))
                        Catch ex As Exception
                        End Try
                        End If

                    ' Update: swtAction 1, the position's start and end (columns 0 and 1) and its
                    ' row index go to the dialog. After it the list is reloaded, the selected day
                    ' opened again, and swtActionIndex set to -1 once the action is done.
                    Case "LadvImgUpdate"
                        Cursor.Current = Cursors.WaitCursor
                        swtAction = 1
                        actPosDateFrom = Me.advL_timeSheet.DataRows(e.RowIndex).Item(0)
                        actPosDateTo = Me.advL_timeSheet.DataRows(e.RowIndex).Item(1)
                        swtActionIndex = Me.advL_timeSheet.DataRows.IndexOf(e.DataRow)
                        results = Me.frmTimeNew.ShowDialog()

                        loadTimesheet()
                        Me.openPosition(Me.advL_timeSheet.DataRows.IndexOf(Me.advL_timeSheet.SelectedRow), Me.advL_timeSheet.SelectedRow.Item(0))
                        swtActionIndex = -1

                    ' Duplicating a position: swtAction 2, with the shown range passed in through
                    ' actPosDateFrom and actPosDateTo and read back afterwards, so the dialog may
                    ' move the list to another range before the reload.
                    Case "LadvImgDuplicate"
                        If Not License.REGISTERED Then
                            If int_pW_Zeit.registryCheck() Then
                                msgText = int_pW_LanguageText.getMessage("msgRegistry")
                                msgHeader = int_pW_LanguageText.getMessage("msgRegistryhEADER")
                                MessageBox.Show(msgText, msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                Exit Sub
                            End If
                        End If
                        swtAction = 2
                        actPosDateFrom = wkFrom
                        actPosDateTo = wkTo
                        Cursor.Current = Cursors.WaitCursor
                        swtActionIndex = Me.advL_timeSheet.DataRows.IndexOf(e.DataRow)
                        results = Me.frmTimeNew.ShowDialog()
                        wkFrom = actPosDateFrom
                        wkTo = actPosDateTo
                        loadTimesheet()
                        Me.openPosition(Me.advL_timeSheet.DataRows.IndexOf(Me.advL_timeSheet.SelectedRow), Me.advL_timeSheet.SelectedRow.Item(0))
                        swtActionIndex = -1
                End Select

        End Select


    End Sub

    ''' <summary>
    ''' Expands a day by loading the positions of wkDate and inserting each as a template-3 row
    ''' after row idx. The insert point moves on by one per row, which keeps the query's start-time
    ''' order. Example: idx 4 with three positions puts them at rows 5, 6 and 7. Every column of a
    ''' query row is copied into the list row by position. Returns no value.
    ''' </summary>
    Public Function openPosition(ByVal idx As Integer, ByVal wkDate As Date) As Object
        Dim dr As DataRow
        Dim dta As Data.DataTable
        Dim idx1 As Integer
        idx1 = idx
        dta = loadTimesheet(wkDate)
        For Each dr In dta.Rows
            Dim RowToInsert As New Resco.Controls.Row(3, 3, dr.ItemArray.Length)
            Dim intCell As Integer
            For intCell = 0 To dr.ItemArray.Length - 1
                RowToInsert(intCell) = dr(intCell)
            Next
            idx1 = idx1 + 1
            Me.advL_timeSheet.DataRows.Insert(idx1, RowToInsert)

        Next
    End Function
    ''' <summary>
    ''' Returns all tblTimeSheet rows of one calendar day in start order. The first ten characters
    ''' of the style-20 conversion, yyyy-MM-dd, are matched against the date part of the "s" format.
    ''' Only time mode queries; in other modes, or after a failed query has shown the error form,
    ''' the result is Nothing.
    ''' </summary>
    Private Function loadTimesheet(ByVal wkSelectedDatum As Date) As System.Data.DataTable
        Dim selSql As String
        Dim dta As System.Data.DataTable
        Dim wkDate As String
        dta = New System.Data.DataTable
        wkDate = Format(wkSelectedDatum, "s").Substring(0, 10)
        Select Case swtCoreSystem
            Case coreSystemType.zeiterfassung
                Try
                    selSql = "Select * from tblTimeSheet" & _
                            " where Convert(nvarchar(10), fldFrom, 20) = @day"
                    selSql = selSql & " order by fldFrom asc "

                    Me.daSelect = New SqlServerCe.SqlCeDataAdapter(selSql, DBaseHandling.conDatabase)
                    Me.daSelect.SelectCommand.Parameters.AddWithValue("@day", wkDate)
                    Me.daSelect.Fill(dta)
                    Return dta
                Catch ex As SqlServerCe.SqlCeException
                    wkExceptionModule = Me.GetType.FullName
                    wkExceptionAction = "select tblTimeSheet"
                    wkSQLException = ex
                    frmError.ShowDialog()
                End Try
        End Select
    End Function


    Private Sub pW_DatabaseHandling()

    End Sub
    ''' <summary>
    ''' Applies the shared color values to the form, panels, buttons and list templates; called at
    ''' startup and again after the color selector. In the time list, templates 0 and 4 take the
    ''' header color, 1 the row color and 2 the selected color. In the plan list, 0 and 2 take the
    ''' header color and 1 the row color.
    ''' </summary>
    Private Sub setColor()
        Me.BackColor = retBackColor
        Me.pnlControlAdvL.BackColor = retBackColor
        Me.pnlMain.BackColor = retBackColor
        Me.advL_MenuSys.BackColor = retTableHeaderColor
        Me.cmdZeit.BackColor = retButtonColor
        Me.cmdPlanIst.BackColor = retButtonColor
        Me.cmdAdvL_MonthDown.BackColor = retButtonColor
        Me.cmdAdvL_MonthSelect.BackColor = retButtonColor
        Me.cmdAdvL_MonthUp.BackColor = retButtonColor
        Me.mwLbl_AdvlHeader.BackColor = retTableHeaderColor
        Me.advL_MenuSys.Templates(0).BackColor = retMenuColor
        Me.cmdNew_Header.BackColor = retTableHeaderColor
        Me.cmdDuplicate_Header.BackColor = retTableHeaderColor
        Me.advL_timeSheet.BackColor = retTableBackColor
        Me.advL_timeSheet.Templates(0).BackColor = retTableHeaderColor
        Me.advL_timeSheet.Templates(1).BackColor = retTableBackColor
        Me.advL_timeSheet.Templates(2).BackColor = retTableSelectedColor
        Me.advL_timeSheet.Templates(4).BackColor = retTableHeaderColor
        Me.advl_Plan.BackColor = retTableBackColor
        Me.advl_Plan.Templates(0).BackColor = retTableHeaderColor
        Me.advl_Plan.Templates(1).BackColor = retTableBackColor
        Me.advl_Plan.Templates(2).BackColor = retTableHeaderColor
        Me.pnlEditData.BackColor = retMenuColor
        Me.detViewEditData.BackColor = retBackColor
        Me.cmdSave.BackColor = retButtonColor
        Me.cmdCancel.BackColor = retButtonColor
    End Sub
    ''' <summary>
    ''' Loads the visible labels from the language texts by key: top menus, list header, delete
    ''' confirmations, plan editor labels, plan column headers, the buttons of the edit panel and
    ''' the captions of position rows in template 3 cells 8, 10 and 12.
    ''' </summary>
    Private Sub setText()

        Me.Text = int_pW_LanguageText.getMessage("Header")
        Me.MainMenu1.MenuItems(0).Text = int_pW_LanguageText.getMessage("sysMenuFile")
        Me.MainMenu1.MenuItems(1).Text = int_pW_LanguageText.getMessage("sysMenuData")
        Me.MainMenu1.MenuItems(2).Text = int_pW_LanguageText.getMessage("sysMenuExtras")
        Me.MainMenu1.MenuItems(3).Text = int_pW_LanguageText.getMessage("sysMenuInfo")

        ' The "y" format gives the culture's year-month pattern; setAdvlHeader later rewrites this
        ' header with MMM-yyyy.
        Me.mwLbl_AdvlHeader.Text = int_pW_LanguageText.getMessage("mwLbl_AdvlHeaderZeit") & " " & Format(actDate, "y")
        Me.mwLbl_AdvlHeader.TextAlign = ContentAlignment.TopCenter

        ' These shared texts feed the delete confirmations in the list click handlers.
        msgDelMessage = int_pW_LanguageText.getMessage("msgDelMessage")
        msgDelHeader = int_pW_LanguageText.getMessage("msgDelHeader")
        msgDelMessagePlan = int_pW_LanguageText.getMessage("msgDelMessagePlan")

        Me.mwLbl_Plan.Text = int_pW_LanguageText.getMessage("mwLbl_Plan")
        Me.mwLbl_Plan.TextAlign = ContentAlignment.TopRight
        Me.dtlvPlanEdit.Items("fldPlanzeit").Label = int_pW_LanguageText.getMessage("dtlv_Plan_fldPlanzeit")
        Me.dtlvPlanEdit.Items("fldSamstag").Label = int_pW_LanguageText.getMessage("dtlv_Plan_fldSamstag")
        Me.dtlvPlanEdit.Items("fldSonntag").Label = int_pW_LanguageText.getMessage("dtlv_Plan_fldSonntag")
        Me.dtlvPlanEdit.Items("fldYear").Label = int_pW_LanguageText.getMessage("dtlv_Plan_fldYear")
        Me.dtlvPlanEdit.Items("fldMonth").Label = int_pW_LanguageText.getMessage("dtlv_Plan_fldMonth")

        Me.advl_Plan.Templates(0)(0).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlPlanTag")
        Me.advl_Plan.Templates(0)(1).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlPlanZeit")
        Me.advl_Plan.Templates(0)(2).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlPlanIst")
        Me.advl_Plan.Templates(0)(3).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlPlanDiff")

        Me.advL_timeSheet.Templates(4)(0).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlTimeNetto")

        Me.advL_timeSheet.Templates(4)(0).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlTimeStd")

        Me.cmdSave.Text = int_pW_LanguageText.getMessage("okButton")
        Me.cmdCancel.Text = int_pW_LanguageText.getMessage("backButton")
        Me.detViewEditData.Items("fldDate").Label = int_pW_LanguageText.getMessage("lbl_PlanDate")
        Me.detViewEditData.Items("fldTime").Label = int_pW_LanguageText.getMessage("lbl_PlanTime")
        Me.advL_timeSheet.Templates(3)(8).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlTime_Work")
        Me.advL_timeSheet.Templates(3)(10).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlTime_Desc")
        Me.advL_timeSheet.Templates(3)(12).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlTime_Customer")
    End Sub
    ''' <summary>
    ''' Button images come from the image lists by index; the save and cancel buttons use the list
    ''' on frmMain and show their image at the left.
    ''' </summary>
    Private Sub setButtons()
        Me.cmdAdvL_MonthDown.Image = imgList24.Images(0)
        Me.cmdAdvL_MonthSelect.Image = imgList24.Images(1)
        Me.cmdAdvL_MonthUp.Image = imgList24.Images(2)
        Me.cmdZeit.Image = imgList24.Images(3)
        Me.cmdPlanIst.Image = imgList24.Images(5)
        Me.cmdNew_Header.Image = imgList_advList16.Images(4)
        Me.cmdDuplicate_Header.Image = imgList_advList16.Images(6)
        Me.cmdSave.Image = frmMain.imgList_advList16.Images(19)
        Me.cmdSave.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCancel.Image = frmMain.imgList_advList16.Images(20)
        Me.cmdCancel.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft

    End Sub
    Private Sub regionalSettings()
    End Sub
    Private Sub pW_settings()
    End Sub
    ''' <summary>
    ''' Loads an icon embedded in the running assembly under the assembly's name, the given name and
    ''' ".ico", e.g. "help2" becomes &lt;AssemblyName&gt;.help2.ico. With no matching resource there
    ''' is no stream, and creating the icon then fails.
    ''' </summary>
    Function GetIcon(ByVal name As String) As System.Drawing.Icon
        Dim MyAssembly As System.Reflection.Assembly
        Dim myStream As System.IO.Stream
        MyAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        myStream = MyAssembly.GetManifestResourceStream(MyAssembly.GetName().Name & "." & name & ".ico")
        Return New System.Drawing.Icon(myStream)
    End Function
    ''' <summary>
    ''' Toolbar layouts: setToolbar builds help and plan, and mainToolBar_ButtonClick reads the same
    ''' value to know what each button index means.
    ''' </summary>
    Enum tbarType
        help
        spesen
        plan
    End Enum
    ''' <summary>
    ''' The layout only takes effect when setToolbar runs after it is set.
    ''' </summary>
    Private swtToolbar As tbarType
    ''' <summary>
    ''' Rebuilds mainToolBar for swtToolbar. Help gives one toggle button with the help icon. Plan
    ''' gives three buttons, cancel, check and help, whose indices 0 to 2 match the cases in
    ''' mainToolBar_ButtonClick. Buttons are cleared first, so repeated calls do not stack them.
    ''' </summary>
    Public Sub setToolbar()
        Select Case swtToolbar
            Case tbarType.help
                ' The list of the previous call is released before its replacement.
                If Me.imgLst_Icons IsNot Nothing Then Me.imgLst_Icons.Dispose()
                Me.imgLst_Icons = New ImageList
                Me.imgLst_Icons.Images.Add(Me.GetIcon("help2"))

                Me.mainToolBar.ImageList = Me.imgLst_Icons
                Me.mainToolBar.Buttons.Clear()
                Me.tbar_Button1 = New ToolBarButton
                Me.mainToolBar.Buttons.Add(Me.tbar_Button1)

                Me.mainToolBar.Buttons(0).ImageIndex = 0

                Me.mainToolBar.Buttons(0).Style = ToolBarButtonStyle.ToggleButton

                Me.mainToolBar.Visible = True

            Case tbarType.plan
                ' With swtDisposeControl True this call hides the toolbar instead and clears the
                ' flag, so the next plan call builds the buttons again.
                If swtDisposeControl = False Then
                    Me.MinimizeBox = False
                    If Me.imgLst_Icons IsNot Nothing Then Me.imgLst_Icons.Dispose()
                    Me.imgLst_Icons = New ImageList
                    Me.imgLst_Icons.Images.Add(Me.GetIcon("cancel"))
                    Me.imgLst_Icons.Images.Add(Me.GetIcon("check"))
                    Me.imgLst_Icons.Images.Add(Me.GetIcon("help2"))

                    Me.mainToolBar.ImageList = Me.imgLst_Icons
                    Me.mainToolBar.Buttons.Clear()
                    Me.tbar_Button1 = New ToolBarButton
                    Me.mainToolBar.Buttons.Add(Me.tbar_Button1)
                    Me.tbar_Button2 = New ToolBarButton
                    Me.mainToolBar.Buttons.Add(Me.tbar_Button2)
                    Me.tbar_Button3 = New ToolBarButton
                    Me.mainToolBar.Buttons.Add(Me.tbar_Button3)
                    Me.mainToolBar.Buttons(0).ImageIndex = 0
                    Me.mainToolBar.Buttons(1).ImageIndex = 1
                    Me.mainToolBar.Buttons(2).ImageIndex = 2
                    Me.mainToolBar.Buttons(2).Style = ToolBarButtonStyle.ToggleButton
                    Me.mainToolBar.Visible = True

                Else
                    Me.mainToolBar.Visible = False
                    swtDisposeControl = False
                End If

        End Select
        ' On the desktop the toolbar lies in the form under the panels; it goes on top, at the bottom.
        Me.mainToolBar.Dock = DockStyle.Bottom
        Me.mainToolBar.BringToFront()
    End Sub

    ''' <summary>
    ''' The four top menus share this pattern. Clicking the menu already open, where wkMenuIndex
    ''' equals its number, hides the popup; any other click focuses the popup and fills it for this
    ''' menu. Data, Extras and Info use 2, 3 and 4.
    ''' </summary>
    Private Sub sysMenuFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sysMenuFile.Click
        If wkMenuIndex = 1 Then
            Me.advL_MenuSys.Visible = False
            wkMenuIndex = 0
        Else
            Me.advL_MenuSys.Focus()
            wkMenuIndex = 1
            Me.setMenuList()
        End If
    End Sub
    Private Sub sysMenuData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sysMenuData.Click
        If wkMenuIndex = 2 Then
            Me.advL_MenuSys.Visible = False
            wkMenuIndex = 0
        Else
            Me.advL_MenuSys.Focus()
            wkMenuIndex = 2
            Me.setMenuList()
        End If
    End Sub
    Private Sub sysMenuExtras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sysMenuExtras.Click
        If wkMenuIndex = 3 Then
            Me.advL_MenuSys.Visible = False
            wkMenuIndex = 0
        Else
            Me.advL_MenuSys.Focus()
            wkMenuIndex = 3
            Me.setMenuList()
        End If
    End Sub
    Private Sub sysMenuInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sysMenuInfo.Click
        If wkMenuIndex = 4 Then
            Me.advL_MenuSys.Visible = False
            wkMenuIndex = 0
        Else
            Me.advL_MenuSys.Focus()
            wkMenuIndex = 4
            Me.setMenuList()
        End If
    End Sub
    ''' <summary>
    ''' Fills the popup for wkMenuIndex, places it and shows it. Rows are inserted at index 0, so
    ''' they appear in reverse order of the code; for File, Settings is row 0 and Quit row 3, the
    ''' numbers advL_MenuSys_CellClick acts on. The height grows 31 pixels per row: 31, 62, 93, 124.
    ''' </summary>
    Private Sub setMenuList()
        ' With sound switched on, a sound file from the Windows folder plays as the menu opens.
        If actSound Then
            Me.SoundPlayer1.SoundLocation = "\Windows\MenuPop.wav"
            Me.SoundPlayer1.Play()
        End If
        Select Case wkMenuIndex
            Case 1
                Dim wkPoint As New Point(0, 145)
                Me.advL_MenuSys.DataRows.Clear()

                ' File ends up as Settings, Export, the row labeled by MenuFileSave, which opens
                ' the data management dialog, and Quit.
                Dim Row1 As New Resco.Controls.Row(0, 0, 2)
                Row1(0) = 7
                Row1(1) = int_pW_LanguageText.getMessage("MenuFileQuit")
                Me.advL_MenuSys.DataRows.Insert(0, Row1)

                Row1 = New Resco.Controls.Row(0, 0, 2)
                Row1(0) = 17
                Row1(1) = int_pW_LanguageText.getMessage("MenuFileSave")
                Me.advL_MenuSys.DataRows.Insert(0, Row1)

                Row1 = New Resco.Controls.Row(0, 0, 2)
                Row1(0) = 11
                Row1(1) = int_pW_LanguageText.getMessage("MenuFileExport")
                Me.advL_MenuSys.DataRows.Insert(0, Row1)

                Row1 = New Resco.Controls.Row(0, 0, 2)
                Row1(0) = 20
                Row1(1) = int_pW_LanguageText.getMessage("MenuFileSettings")
                Me.advL_MenuSys.DataRows.Insert(0, Row1)

                Me.advL_MenuSys.Location = wkPoint
                Me.advL_MenuSys.Height = 124

                Me.advL_MenuSys.BringToFront()
                Me.advL_MenuSys.Focus()
                Me.advL_MenuSys.Visible = True
            Case 2
                Dim wkPoint As New Point(32, 207)
                Me.advL_MenuSys.DataRows.Clear()

                Dim Row1 As New Resco.Controls.Row(0, 0, 2)
                ' Data ends up with the customer row at 0 and the work row at 1; the click handler
                ' passes that index on as intCategoryIdx.
                Row1(0) = 13
                Row1(1) = int_pW_LanguageText.getMessage("MenuDataWork")
                Me.advL_MenuSys.DataRows.Insert(0, Row1)

                Row1 = New Resco.Controls.Row(0, 0, 2)
                Row1(0) = 24
                Row1(1) = int_pW_LanguageText.getMessage("MenuDataCustomer")
                Me.advL_MenuSys.DataRows.Insert(0, Row1)

                Me.advL_MenuSys.Location = wkPoint
                Me.advL_MenuSys.Height = 62

                Me.advL_MenuSys.BringToFront()
                Me.advL_MenuSys.Focus()
                Me.advL_MenuSys.Visible = True

            Case 3
                Dim wkPoint As New Point(80, 238)
                Me.advL_MenuSys.DataRows.Clear()

                Dim Row1 As New Resco.Controls.Row(0, 0, 2)
                Row1(0) = 23
                Row1(1) = int_pW_LanguageText.getMessage("MenuExtrasStats")
                Me.advL_MenuSys.DataRows.Insert(0, Row1)

                Me.advL_MenuSys.Location = wkPoint
                Me.advL_MenuSys.Height = 31

                Me.advL_MenuSys.BringToFront()
                Me.advL_MenuSys.Focus()
                Me.advL_MenuSys.Visible = True

            Case 4
                Dim wkPoint As New Point(104, 176)
                Me.advL_MenuSys.DataRows.Clear()

                Dim Row1 As New Resco.Controls.Row(0, 0, 2)
                Row1(0) = 10
                ' The first Info row is inserted first and so ends up last, at row 2; its label
                ' depends on the licence, but either label opens frm_Info.
                If Not License.REGISTERED Then
                    Row1(1) = int_pW_LanguageText.getMessage("MenuInfoRegistry")
                Else
                    Row1(1) = int_pW_LanguageText.getMessage("MenuInfoInfo")
                End If

                Me.advL_MenuSys.DataRows.Insert(0, Row1)

                Row1 = New Resco.Controls.Row(0, 0, 2)
                Row1(0) = 3
                Row1(1) = int_pW_LanguageText.getMessage("MenuFileColor")
                Me.advL_MenuSys.DataRows.Insert(0, Row1)

                Row1 = New Resco.Controls.Row(0, 0, 2)
                Row1(0) = 18
                Row1(1) = int_pW_LanguageText.getMessage("MenuInfoFirstSteps")
                Me.advL_MenuSys.DataRows.Insert(0, Row1)

                Me.advL_MenuSys.Location = wkPoint
                Me.advL_MenuSys.Height = 93

                Me.advL_MenuSys.BringToFront()
                Me.advL_MenuSys.Focus()
                Me.advL_MenuSys.Visible = True


        End Select
    End Sub
    ''' <summary>
    ''' Acts on a popup row by wkMenuIndex and row index, hiding the popup before any dialog, then
    ''' resets wkMenuIndex to 0. Dialogs kept in shared variables are shown inside a Try; if showing
    ''' one throws, a new instance is created and shown instead.
    ''' </summary>
    Private Sub advL_MenuSys_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles advL_MenuSys.CellClick
        If actSound Then
            Me.SoundPlayer1.SoundLocation = "\Windows\hwandsw.wav"
            Me.SoundPlayer1.Play()
        End If
        Select Case wkMenuIndex
            Case 1
                'File
                Me.advL_MenuSys.Visible = Not Me.advL_MenuSys.Visible
                Select Case e.RowIndex
                    Case 0
                        'Settings
                        Try
                            frmSettings.ShowDialog()
                        Catch ex As Exception
                            Cursor.Current = Cursors.WaitCursor
                            frmSettings = New frm_Settings
                            frmSettings.ShowDialog()
                        End Try
                    Case 1
                        'Export Database
                        Try
                            frmExport.ShowDialog()
                        Catch ex As Exception
                            Cursor.Current = Cursors.WaitCursor
                            frmExport = New frm_Export
                            frmExport.ShowDialog()
                        End Try
                    Case 2
                        'Data Management
                        Try
                            ' After data management returns OK, the standard values are reloaded
                            ' and then the list.
                            If frmData.ShowDialog = DialogResult.OK Then
                                loadStandards()
                                Me.loadTimesheet()
                            End If
                        Catch ex As Exception
                            Cursor.Current = Cursors.WaitCursor
                            frmData = New frm_Database
                            If frmData.ShowDialog = DialogResult.OK Then
                                loadStandards()
                                Me.loadTimesheet()
                            End If
                            Cursor.Current = Cursors.Default
                        End Try
                    Case 3
                        'Quit
                        Cursor.Current = Cursors.WaitCursor
                        ' On the desktop Application.Exit raises Closing, which plan mode cancels.
                        swtCoreSystem = coreSystemType.zeiterfassung
                        Application.Exit()
                End Select
            Case 2
                'Daten
                Cursor.Current = Cursors.WaitCursor
                Me.advL_MenuSys.Visible = Not Me.advL_MenuSys.Visible
                ' The row index goes to the category dialog through intCategoryIdx;
                ' swCatSenderMain is True only while that dialog is open from here.
                intCategoryIdx = e.RowIndex
                swCatSenderMain = True
                frmCategory.ShowDialog()
                swCatSenderMain = False
            Case 3
                'Extras
                Me.advL_MenuSys.Visible = Not Me.advL_MenuSys.Visible
                Select Case e.RowIndex
                    Case 0
                        'Stats
                        Try
                            frmStats.ShowDialog()
                        Catch ex As Exception
                            Cursor.Current = Cursors.WaitCursor
                            frmStats = New frm_Stats
                            frmStats.ShowDialog()
                        End Try
                End Select
            Case 4
                'Info
                Me.advL_MenuSys.Visible = Not Me.advL_MenuSys.Visible
                Select Case e.RowIndex
                    Case 0
                        'First Steps
                        ' The help leaves the mode as it was, so it still matches the shown list.
                        Dim wkCoreSystem As coreSystemType = swtCoreSystem
                        swGlobalHelp = swGlobalHelpEnum.FirstRun
                        frmHelp.ShowDialog()
                        swtCoreSystem = wkCoreSystem
                    Case 1
                        'Settings Colors
                        Cursor.Current = Cursors.WaitCursor
                        ' The color selector gets the path of int_colorcfg.xml in the application
                        ' folder. Afterwards loadColor and setColor reapply the colors before the
                        ' selector is disposed.
                        int_pW_ColorSetter = New pocketWorks.int.ColorSelector.frm_pWColorSelector(AppPath() & "\int_colorcfg.xml")
                        int_pW_ColorSetter.ShowDialog()
                        loadColor()
                        setColor()
                        int_pW_ColorSetter.Dispose()
                    Case 2
                        'Info
                        Dim frmInfo As New frm_Info
                        ' frm_Info is created for each use and disposed after it closes.
                        frmInfo.ShowDialog()
                        frmInfo.Dispose()
                End Select
        End Select
        wkMenuIndex = 0
    End Sub
    ''' <summary>
    ''' Losing focus closes the popup and resets wkMenuIndex, so the next top-menu click opens it.
    ''' </summary>
    Private Sub advL_MenuSys_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles advL_MenuSys.LostFocus
        Me.advL_MenuSys.Visible = False
        wkMenuIndex = 0
    End Sub
    ''' <summary>
    ''' Clicks on the header, the button panel or the lists close the popup and reset wkMenuIndex,
    ''' so the next top-menu click opens it.
    ''' </summary>
    Private Sub mwLbl_AdvlHeader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mwLbl_AdvlHeader.Click
        Me.advL_MenuSys.Visible = False
        wkMenuIndex = 0
    End Sub
    Private Sub pnlControlAdvL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pnlControlAdvL.Click
        Me.advL_MenuSys.Visible = False
        wkMenuIndex = 0
    End Sub
    Private Sub advL_timeSheet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles advL_timeSheet.Click
        Me.advL_MenuSys.Visible = False
        wkMenuIndex = 0
    End Sub

#Region "Month til Dato"
    ' Monat Vor und Zurueck Sprung
    Private Sub cmdAdvL_MonthUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvL_MonthUp.Click
        ' Moves the shown range one month forward from the month of actDate.
        Dim wkDate As Date
        Dim wkDays As Double
        wkDate = actDate
        wkDays = wkDate.Day
        ' Step back to the 1st: day 17 gives wkDays 1 - 17 = -16, and AddDays(-16) lands on day 1.
        If wkDays > 1 Then
            wkDays = (wkDays * -1) + 1
            wkDate = wkDate.AddDays(wkDays)
        End If
        ' Joining the date part with midnight and converting back gives the 1st at 00:00. With
        ' actDate in month M, wkFrom becomes the 1st of M+1 and wkTo the 1st of M+2.
        wkDate = wkDate.Date & " 00:00:00"
        wkTo = wkDate.AddMonths(2)
        wkFrom = wkDate.AddMonths(1)
        ' Formatting as MMM-yyyy and assigning back to a Date keeps actDate on the 1st of the
        ' shown month.
        actDate = Format(wkFrom, "MMM-yyyy")
        setAdvlHeader()
        Me.loadTimesheet()
    End Sub
    ''' <summary>
    ''' Same first-of-month step, then wkTo is the 1st of actDate's month and wkFrom one month
    ''' earlier, so actDate in month M shows month M-1.
    ''' </summary>
    Private Sub cmdAdvL_MonthDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvL_MonthDown.Click
        Dim wkDate As Date
        Dim wkDays As Double
        wkDate = actDate
        wkDays = wkDate.Day
        If wkDays > 1 Then
            wkDays = (wkDays * -1) + 1
            wkDate = wkDate.AddDays(wkDays)
        End If
        wkDate = wkDate.Date & " 00:00:00"
        wkTo = wkDate
        wkFrom = wkDate.AddMonths(-1)
        actDate = Format(wkFrom, "MMM-yyyy")
        setAdvlHeader()
        Me.loadTimesheet()
    End Sub
    ''' <summary>
    ''' The shared month picker is shown, and a new one is created if showing it throws. The new
    ''' range is one month from choosenDate as the dialog left it.
    ''' </summary>
    Private Sub cmdAdvL_Month_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvL_MonthSelect.Click
        Try
            frmDateSelect.ShowDialog()
        Catch ex As Exception
            Cursor.Current = Cursors.WaitCursor
            frmDateSelect = New frm_selectYearMonth
            frmDateSelect.ShowDialog()
            Cursor.Current = Cursors.Default
        End Try
        If frmDateSelect.DialogResult = DialogResult.OK Then
            ' An unset or too early choice falls back to the 1st of this month. Otherwise the
            ' chosen date is used as the range start as it is.
            If choosenDate < Date.Parse("2000-01-01") Then
                choosenDate = Date.Today.AddDays(1 - Date.Today.Day)
            End If
            wkTo = choosenDate.AddMonths(1)
            wkFrom = choosenDate
            actDate = Format(wkFrom, "MMM-yyyy")
            setAdvlHeader()
            Me.loadTimesheet()
        End If
    End Sub
#End Region

#Region "Event New, Data and System Menu"

    ' Header, New, Data and System Menu

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew_Header.Click
        Select Case swtCoreSystem
            Case coreSystemType.zeiterfassung

                swtAction = 0
                newDateTimeFrom = Date.Today
                ' A new entry defaults to today unless today lies in a different month from the
                ' one shown; then it takes actDate.
                If newDateTimeFrom.Month <> actDate.Month OrElse newDateTimeFrom.Year <> actDate.Year Then
                    newDateTimeFrom = actDate
                End If
                Me.newPosition()
            Case coreSystemType.planist
                swtAction = 20
                newDateTimeFrom = Date.Today
                swtDisposeControl = False
                Me.verwaltungPlan()
                Me.loadTimesheet()
        End Select

    End Sub
    ''' <summary>
    ''' Opens the entry dialog, then shows the month that contains the wkFrom it leaves. OK with
    ''' wkFrom on day 17 at 14:00 of month M: actDate and wkFrom become the 1st of M and wkTo the
    ''' 1st of M+1, as each value is cut to MMM-yyyy and read back as a Date. Results other than OK
    ''' and Cancel leave the list as it was.
    ''' </summary>
    Private Sub newPosition()
        Dim results As DialogResult
        ' A refused save leaves the entry's times in wkFrom and wkTo; Cancel goes back to the shown month.
        Dim shownFrom As Date = wkFrom, shownTo As Date = wkTo
        Cursor.Current = Cursors.WaitCursor
        results = Me.frmTimeNew.ShowDialog()

        Select Case results
            Case DialogResult.OK
                actDate = wkFrom
                wkTo = actDate.AddMonths(1)
                wkFrom = actDate
                actDate = Format(wkFrom, "MMM-yyyy")
                wkTo = Format(wkTo, "MMM-yyyy")
                wkFrom = Format(wkFrom, "MMM-yyyy")
                ' The list is refilled before the header is updated; both use the new actDate.
                loadTimesheet()
                setAdvlHeader()
            Case DialogResult.Cancel
                wkFrom = shownFrom
                wkTo = shownTo
                loadTimesheet()
        End Select
    End Sub
    Private Sub cmdData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MessageBox.Show("StandardTag anlegen")
    End Sub
    ''' <summary>
    ''' Back to time mode on the current month: actDate becomes now, wkFrom the 1st of this month at
    ''' midnight (the same first-of-month step as the month buttons) and wkTo a month later. The
    ''' plan list is hidden, the time list brought forward, and the header duplicate button gets its
    ''' time-mode image.
    ''' </summary>
    Private Sub cmdZeit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdZeit.Click
        Dim wkDate As Date
        Dim wkDays As Double
        swtCoreSystem = coreSystemType.zeiterfassung
        Me.cmdDuplicate_Header.Image = imgList_advList16.Images(6)
        Me.cmdDuplicate_Header.Visible = True
        actDate = Date.Now
        Me.mwLbl_AdvlHeader.Text = int_pW_LanguageText.getMessage("mwLbl_AdvlHeaderZeit") & " " & Format(actDate, "y")
        Me.advl_Plan.Visible = False
        Me.cmdDuplicate_Header.Visible = True
        Me.advL_timeSheet.BringToFront()
        wkDate = actDate
        wkDays = wkDate.Day
        If wkDays > 1 Then
            wkDays = (wkDays * -1) + 1
            wkDate = wkDate.AddDays(wkDays)
        End If
        wkFrom = wkDate.Date & " 00:00:00"
        wkTo = wkFrom.AddMonths(1)
        Me.loadTimesheet()

    End Sub
    ''' <summary>
    ''' Plan mode: the header duplicate button, which in this mode deletes the plan data for wkFrom,
    ''' gets the plan image. The plan list covers the time list and is filled for the current wkFrom
    ''' and wkTo.
    ''' </summary>
    Private Sub cmdPlanIst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPlanIst.Click
        swtCoreSystem = coreSystemType.planist
        swtToolbar = tbarType.help
        Me.cmdDuplicate_Header.Enabled = True
        Me.cmdDuplicate_Header.Image = imgList_advList16.Images(3)
        Me.cmdDuplicate_Header.Visible = True
        Me.mwLbl_AdvlHeader.Text = int_pW_LanguageText.getMessage("mwLbl_AdvlHeaderPlan") & " " & Format(actDate, "y")
        ' The plan list takes the place of the time list, below the buttons and the header.
        Me.advlLocation = Me.advL_timeSheet.Location
        Me.advl_Plan.Location = Me.advlLocation
        Me.advl_Plan.Visible = True
        Me.advl_Plan.BringToFront()
        Me.loadTimesheet()
    End Sub
    ''' <summary>
    ''' Deletes a whole day: its tblDay rows by date part (yyyy-MM-dd of the "s" format against the
    ''' style-20 conversion), then all its positions, then its plan data, then reloads. A failed day
    ''' delete is shown, and the steps after it still run.
    ''' </summary>
    Public Sub deleteDay(ByVal wkDate As Date)
        Dim wkDateStr As String
        wkDateStr = Format(wkDate, "s")
        Try
            strSql = "Delete tblDay where Convert(nvarchar(10), fldFrom, 20) = @day"
            cmd = New SqlServerCe.SqlCeCommand(strSql, DBaseHandling.conDatabase)
            cmd.Parameters.AddWithValue("@day", wkDateStr.Substring(0, 10))
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Me.deleteDayAllPosition(wkDateStr)
        int_pW_Plan.resetPlanDaten(wkDate)
        Me.loadTimesheet()
    End Sub
    ''' <summary>
    ''' Deletes one position by its exact start time; a SQL failure stops here. With no positions
    ''' left for the day, deleteDay removes the day too and reloads. Otherwise updateTag is called
    ''' for the day before the reload.
    ''' </summary>
    Public Sub deleteDayPosition(ByVal wkDate As Date)
        Try
            strSql = "Delete tblTimesheet where fldFrom = @from"
            cmd = New SqlServerCe.SqlCeCommand(strSql, DBaseHandling.conDatabase)
            cmd.Parameters.AddWithValue("@from", Format(wkDate, "s"))
            cmd.ExecuteNonQuery()
        Catch ex As SqlServerCe.SqlCeException
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
        Dim dta As System.Data.DataTable
        dta = loadTimesheet(wkDate)
        If dta.Rows.Count = 0 Then
            Me.deleteDay(wkDate)
            Exit Sub
        Else
            int_pW_Zeit.updateTag(wkDate)
        End If
        Me.loadTimesheet()
    End Sub
    ''' <summary>
    ''' Deletes every position whose start falls on the given day, using the same date-part match as
    ''' deleteDay; errors are shown and then ignored.
    ''' </summary>
    Public Sub deleteDayAllPosition(ByVal wkDate As Date)
        Dim wkDateStr As String
        wkDateStr = Format(wkDate, "s")
        Try
            strSql = "Delete tblTimesheet where Convert(nvarchar(10), fldFrom, 20) = @day"
            cmd = New SqlServerCe.SqlCeCommand(strSql, DBaseHandling.conDatabase)
            cmd.Parameters.AddWithValue("@day", wkDateStr.Substring(0, 10))
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the plan-month editor. The top menu is removed and the toolbar switched to the plan
    ''' buttons, so OK and Cancel come from the toolbar; Closing puts the menu back. For swtAction
    ''' 20 the fields get the default plan time, the Saturday and Sunday settings and the year of
    ''' actDate.
    ''' </summary>
    Public Sub verwaltungPlan()
        Dim x As Integer
        Dim StartupDate As DateTime
        Me.Menu = Nothing
        swtCoreSystem = coreSystemType.planist
        swtToolbar = tbarType.plan
        Me.setToolbar()

        Select Case swtAction
            Case 20
                Me.dtlvPlanEdit.Items("fldPlanzeit").Text = Format(CDate(actPlanZeit), "HH:mm")
                Me.dtlvPlanEdit.Items("fldSamstag").Value = actPlanSamstag
                Me.dtlvPlanEdit.Items("fldSonntag").Value = actPlanSonntag
                CType(Me.dtlvPlanEdit.Items("fldYear"), Resco.Controls.ItemNumeric).Value = actDate.Year.ToString
                CType(Me.dtlvPlanEdit.Items("fldMonth"), Resco.Controls.ItemComboBox).Clear()
                ' The month list is built by formatting the 1st of twelve consecutive months from
                ' a fixed start, giving the current culture's month names in calendar order. The
                ' selected index is actDate.Month - 1 since the list counts from 0.
                StartupDate = CDate("01.01.2000")
                For x = 1 To 12
                    CType(Me.dtlvPlanEdit.Items("fldMonth"), Resco.Controls.ItemComboBox).Add(Format(StartupDate, "MMMM"))
                    StartupDate = StartupDate.AddMonths(1)
                Next
                CType(Me.dtlvPlanEdit.Items("fldMonth"), Resco.Controls.ItemComboBox).SelectedIndex = actDate.Month - 1
        End Select
        Me.pnlPlanMonat.Location = Me.pnlLocation
        Me.pnlPlanMonat.Visible = True
        Me.pnlPlanMonat.BringToFront()
        ' On the desktop the toolbar lies in the form under the panels; OK and Cancel go on top.
        Me.mainToolBar.Dock = DockStyle.Bottom
        Me.mainToolBar.BringToFront()
    End Sub
    ''' <summary>
    ''' Builds tblDayPlan rows for the month of wkDate, one per Monday to Friday; weekend days get
    ''' no row. A weekday's actual time is the fldTimeDiff of that day in tblDay (the last one read
    ''' if there are several), or "0:00" with a zero difference when there is none. Read and insert
    ''' errors are swallowed per day, but when an actual time exists, a plan or actual text CDate
    ''' can't read raises out. The result is True whenever the loop completes.
    ''' </summary>
    Public Function insertPlan(ByVal wkDate As Date) As Boolean
        Dim cmd, cmd1 As SqlServerCe.SqlCeCommand
        Dim i As Integer
        Dim wkDay As Date
        Dim wkIstString As String
        Dim wkIstDiff As TimeSpan
        Dim wkIst As DateTime
        Dim wkPlan As DateTime
        Dim rows As Integer
        Dim wkSql As String

        ' DaysInMonth sets the loop bound, e.g. 29 for February in a leap year.
        rows = DateTime.DaysInMonth(wkDate.Year, wkDate.Month)

        For i = 1 To rows

            wkIstString = "0:00"
            wkIstDiff = New TimeSpan()
            wkDay = New Date(wkDate.Year, wkDate.Month, i)

            ' Get Timesheet Data
            Select Case wkDay.DayOfWeek
                Case DayOfWeek.Monday, DayOfWeek.Tuesday, DayOfWeek.Wednesday, DayOfWeek.Thursday, DayOfWeek.Friday
                    Try
                        strSql = "Select * from tblDay" & _
                        " where Convert(nvarchar(10), fldFrom, 20) = @day"
                        cmd1 = New SqlServerCe.SqlCeCommand(strSql, DBaseHandling.conDatabase)
                        cmd1.Parameters.AddWithValue("@day", Format(wkDay, "s").Substring(0, 10))
                        ' A failing read keeps "0:00" as that day's actual time, and the
                        ' difference then stays zero.
                        Me.dtr = cmd1.ExecuteReader(CommandBehavior.Default)
                        Do While dtr.Read = True
                            wkIstString = dtr("fldTimeDiff")
                        Loop
                        dtr.Close()
                    Catch ex As Exception
                    End Try
                    If wkIstString <> "0:00" Then
                        ' The difference is actual minus plan.
                        wkPlan = CDate(dtlvPlanEdit.Items("fldPlanzeit").Text)
                        wkIst = CDate(wkIstString)
                        wkIstDiff = wkIst.Subtract(wkPlan)
                    End If
                    Try
                        wkSql = "INSERT INTO tblDayPlan ("
                        wkSql = wkSql & "fldFrom, fldPlan, fldIst, fldDiff"
                        wkSql = wkSql & ") VALUES (@from, @plan, @ist, @diff)"
                        cmd = New SqlServerCe.SqlCeCommand(wkSql, DBaseHandling.conDatabase)
                        cmd.Parameters.AddWithValue("@from", Format(wkDay, "s"))
                        cmd.Parameters.AddWithValue("@plan", dtlvPlanEdit.Items("fldPlanzeit").Text)
                        cmd.Parameters.AddWithValue("@ist", wkIstString)
                        ' TimeSpan.ToString ends in ":ss", so dropping the last three characters
                        ' stores hh:mm. An actual time of 09:15 against a plan of 08:00 gives
                        ' "01:15:00", stored as "01:15".
                        cmd.Parameters.AddWithValue("@diff", wkIstDiff.ToString.Substring(0, wkIstDiff.ToString.Length - 3))
                        cmd.ExecuteNonQuery()
                    Catch ex As Exception
                    End Try
                    Continue For
            End Select
        Next i
        insertPlan = True
    End Function
    ''' <summary>
    ''' The layout in swtToolbar decides what the clicked button means. In help layout the toggle
    ''' button, once pushed, shows the main help and pops back up. In plan layout, buttons 0 and 1
    ''' set the form's DialogResult to Cancel or OK and call Close, which frm_Main_Closing turns
    ''' into a save or discard and a cancelled close; button 2 shows the plan editor help.
    ''' </summary>
    Private Sub mainToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles mainToolBar.ButtonClick
        Select Case swtToolbar
            Case tbarType.help
                Dim intIdx As Integer
                intIdx = mainToolBar.Buttons.IndexOf(e.Button)
                If intIdx = 0 Then
                    If e.Button.Pushed Then
                        swGlobalHelp = swGlobalHelpEnum.Main
                        Cursor.Current = Cursors.Default
                        frmHelp.ShowDialog()
                        e.Button.Pushed = False
                    End If
                End If

            Case tbarType.plan
                Select Case mainToolBar.Buttons.IndexOf(e.Button)
                    Case 0
                        Me.DialogResult = DialogResult.Cancel
                        Me.Close()
                        Exit Sub
                    Case 1
                        Me.DialogResult = DialogResult.OK
                        Me.Close()
                        Exit Sub
                    Case 2
                        If e.Button.Pushed Then
                            swGlobalHelp = swGlobalHelpEnum.PlanEdit
                            frmHelp.ShowDialog()
                            swGlobalHelp = swGlobalHelpEnum.Main
                            e.Button.Pushed = False
                        End If
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' In first-run or time mode with swHelp set, Closing restores the menus and cancels the close,
    ''' and first-run mode also returns to time mode. In plan mode every path cancels the close. For
    ''' swtAction 20 with OK the month is written through insertPlanDaten, and on failure the editor
    ''' stays open. Otherwise the panel is hidden and the menu and help toolbar come back.
    ''' </summary>
    Private Sub frm_Main_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Select Case swtCoreSystem
            Case coreSystemType.firstRun
                If Me.swHelp Then
                    swHelp = False
                    Me.MinimizeBox = True
                    Me.MainMenu1.MenuItems(0).Enabled = True
                    Me.MainMenu1.MenuItems(1).Enabled = True
                    Me.MainMenu1.MenuItems(2).Enabled = True
                    Me.MainMenu1.MenuItems(3).Enabled = True
                    e.Cancel = True
                    Me.mainToolBar.Buttons(0).Pushed = False
                    swtCoreSystem = coreSystemType.zeiterfassung
                End If
            Case coreSystemType.zeiterfassung
                If Me.swHelp Then
                    swHelp = False
                    Me.MinimizeBox = True
                    Me.MainMenu1.MenuItems(0).Enabled = True
                    Me.MainMenu1.MenuItems(1).Enabled = True
                    Me.MainMenu1.MenuItems(2).Enabled = True
                    Me.MainMenu1.MenuItems(3).Enabled = True

                    e.Cancel = True
                    Me.mainToolBar.Buttons(0).Pushed = False
                End If

            Case coreSystemType.planist

                Select Case swtAction
                    Case 20
                        If Me.DialogResult = DialogResult.OK Then
                            Dim wkDate As Date
                            ' The month date joins the year text, the month name as the combo box
                            ' shows it and "01" with dashes, so CDate parses the culture's month
                            ' name.
                            wkDate = CDate(dtlvPlanEdit.Items("fldYear").Text & "-" & dtlvPlanEdit.Items("fldMonth").Text & "-01")
                            newDateTimeFrom = wkDate
                            If int_pW_Plan.insertPlanDaten(wkDate) Then
                                Me.loadTimesheet()
                                Cursor.Current = Cursors.Default
                                swtToolbar = tbarType.help
                                Me.setToolbar()
                            Else
                                e.Cancel = True
                                Exit Sub
                            End If
                        End If
                End Select
                ' Reached after a successful save or without one; the menu returns and the panel
                ' closes.
                Me.MinimizeBox = True
                Me.Menu = Me.MainMenu1
                Me.MainMenu1.MenuItems(0).Enabled = True
                Me.MainMenu1.MenuItems(1).Enabled = True
                Me.MainMenu1.MenuItems(2).Enabled = True
                Me.MainMenu1.MenuItems(3).Enabled = True

                ' The toolbar goes under the panels here; setToolbar then docks it at the bottom
                ' and brings it forward again.
                Me.pnlPlanMonat.Visible = False
                Me.mainToolBar.SendToBack()
                swtToolbar = tbarType.help
                Me.setToolbar()
                e.Cancel = True
        End Select
    End Sub
    Private Sub dtlvSpesenEdit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

    End Sub
    ''' <summary>
    ''' Turns a number text into display form. Periods become the local decimal separator held in
    ''' intDecimal, and an empty text becomes 0. The result is then formatted in the Currency style,
    ''' or in the Standard style without a symbol. Shared, so it needs no form instance.
    ''' </summary>
    Public Shared Function GetLocalMoney(ByVal Value As String, ByVal IncludeCurrencySymbol As Boolean) As String
        Value = Value.Replace(".", intDecimal)
        If Value = "" Then
            Value = CStr(0)
        End If
        If IncludeCurrencySymbol Then
            Value = Format(Value, "Currency")
        Else
            Value = Format(Value, "Standard")
        End If
        GetLocalMoney = Value
    End Function
    ''' <summary>
    ''' The storage direction: the value is formatted as General Number and the local separator in
    ''' intDecimal is replaced by a period.
    ''' </summary>
    Public Function MakeDBMoney(ByVal Value As String) As String
        Dim wkValue As String
        wkValue = Format(Value, "General Number")
        wkValue = wkValue.Replace(intDecimal, ".")
        MakeDBMoney = wkValue
    End Function
#End Region

#Region "Zeit"
    ''' <summary>
    ''' Header duplicate button, behind the same licence check as the list duplicates. Time mode
    ''' runs duplicateTagCheck for a fixed start value and reads the answer from coreChoice: nein
    ''' stops, ja opens a new entry with swtAction 0, and vorhanden opens the dialog with swtAction
    ''' 4. Plan mode deletes the plan data for wkFrom and reloads on success.
    ''' </summary>
    Private Sub cmdDuplicate_Header_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDuplicate_Header.Click
        If Not License.REGISTERED Then
            If int_pW_Zeit.registryCheck() Then
                msgText = int_pW_LanguageText.getMessage("msgRegistry")
                msgHeader = int_pW_LanguageText.getMessage("msgRegistryhEADER")
                MessageBox.Show(msgText, msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
        End If
        Select Case swtCoreSystem
            Case coreSystemType.zeiterfassung
                newDateTimeFrom = CDate("2000-01-01 08:00:00")
                int_pW_Zeit.duplicateTagCheck(newDateTimeFrom)
                Select Case coreChoice
                    Case coreChoiceEnum.nein
                        Exit Sub
                    Case coreChoiceEnum.ja
                        swtAction = 0
                        Me.newPosition()
                    Case coreChoiceEnum.vorhanden
                        swtAction = 4
                        Cursor.Current = Cursors.WaitCursor
                        newDateTimeFrom = CDate("2000-01-01 00:00:00")
                        ' wkFrom and wkTo are saved and restored around the dialog, so the list
                        ' reloads on the month it showed.
                        wkFromSave = wkFrom
                        wkToSave = wkTo
                        Me.frmTimeNew.ShowDialog()
                        wkFrom = wkFromSave
                        wkTo = wkToSave
                        Me.loadTimesheet()
                End Select
            Case coreSystemType.planist
                If int_pW_Plan.deletePlanDaten(wkFrom) Then
                    Me.loadTimesheet()
                End If
        End Select

    End Sub

#End Region

    ''' <summary>
    ''' The form stays upright: when it becomes wider than tall, a message is shown and the display
    ''' is switched back to portrait. Any error in this is ignored.
    ''' </summary>
    Private Sub frm_Main_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If Me.Height < Me.Width Then
                With int_pW_LanguageText
                    MessageBox.Show(.getMessage("msgInf_LandscapeNotSupported"), .getMessage("msgCapt_Info"), MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    modeLandscape.ChangeMode(Orientation.Portrait)
                End With
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes the list header as the mode's localized title followed by actDate as MMM-yyyy; other
    ''' modes leave it unchanged. Returns no value.
    ''' </summary>
    Public Function setAdvlHeader() As Object
        Select Case swtCoreSystem
            Case coreSystemType.zeiterfassung
                Me.mwLbl_AdvlHeader.Text = int_pW_LanguageText.getMessage("mwLbl_AdvlHeaderZeit") & " " & Format(actDate, "MMM-yyyy")
            Case coreSystemType.planist
                Me.mwLbl_AdvlHeader.Text = int_pW_LanguageText.getMessage("mwLbl_AdvlHeaderPlan") & " " & Format(actDate, "MMM-yyyy")
        End Select
    End Function

    ''' <summary>
    ''' The update cell of a plan day row opens the edit panel. The header buttons, the month button
    ''' panel and the top menus are disabled until cmdSave_Click or cmdCancel_Click enables them
    ''' again.
    ''' </summary>
    Private Sub advl_Plan_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles advl_Plan.CellClick
        Select Case e.DataRow.CurrentTemplateIndex
            Case 1
                Select Case e.Cell.Name
                    Case "LadvImgUpdate"
                        ' Column 0 of the plan row holds the day and column 1 the plan time;
                        ' column 2, the actual time, is read at save.
                        Me.detViewEditData.Items("fldDate").Text = Me.advl_Plan.DataRows(e.RowIndex).Item(0)
                        Me.detViewEditData.Items("fldTime").Text = Me.advl_Plan.DataRows(e.RowIndex).Item(1)
                        wkDataRowIdx = e.RowIndex
                        Me.pnlEditData.Location = New Point(20, 100)
                        Me.pnlEditData.Visible = True
                        Me.pnlEditData.BringToFront()
                        Me.pnlControlAdvL.Enabled = False
                        Me.cmdNew_Header.Enabled = False
                        Me.cmdDuplicate_Header.Enabled = False
                        Me.MainMenu1.MenuItems(0).Enabled = False
                        Me.MainMenu1.MenuItems(1).Enabled = False
                        Me.MainMenu1.MenuItems(2).Enabled = False
                        Me.MainMenu1.MenuItems(3).Enabled = False

                End Select
        End Select
    End Sub

    Private Sub advl_Plan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles advl_Plan.Click
        Me.advL_MenuSys.Visible = False
    End Sub

    ''' <summary>
    ''' Saves the edited plan time for one day. The new difference is computed against the actual
    ''' time in the list, and the update matches the day by date part, as the delete methods do.
    ''' Afterwards the controls disabled by the edit click are enabled again, the input panel
    ''' disabled and the list reloaded. A time text CDate can't read throws before any update is
    ''' made.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Me.detViewEditData.Items("fldDate").SetFocus()
        Dim wkPlan As Date
        Dim wkDiff As TimeSpan
        Dim wkIst As Date
        Dim cmd As SqlServerCe.SqlCeCommand
        Dim updSql As String
        wkPlan = CDate(Me.detViewEditData.Items("fldTime").Text)
        ' The difference is the actual time, column 2 of the plan row, minus the edited plan time,
        ' cut to hh:mm as in insertPlan: 07:30 minus 08:00 is stored as "-00:30".
        wkIst = CDate(Me.advl_Plan.DataRows(wkDataRowIdx).Item(2))
        wkDiff = wkIst.Subtract(wkPlan)
        updSql = "UPDATE tblDayPlan SET fldPlan = @plan "
        updSql = updSql & " ,fldDiff = @diff"
        updSql = updSql & " where Convert(nvarchar(10), fldFrom, 20) = @day"
        cmd = New SqlServerCe.SqlCeCommand(updSql, DBaseHandling.conDatabase)
        cmd.Parameters.AddWithValue("@plan", Me.detViewEditData.Items("fldTime").Text)
        cmd.Parameters.AddWithValue("@diff", wkDiff.ToString.Substring(0, wkDiff.ToString.Length - 3))
        cmd.Parameters.AddWithValue("@day", Format(Me.advl_Plan.DataRows(wkDataRowIdx).Item(0), "s").Substring(0, 10))
        cmd.ExecuteNonQuery()
        Me.pnlEditData.Visible = False
        Me.pnlControlAdvL.Enabled = True
        Me.cmdNew_Header.Enabled = True
        Me.cmdDuplicate_Header.Enabled = True
        Me.MainMenu1.MenuItems(0).Enabled = True
        Me.MainMenu1.MenuItems(1).Enabled = True
        Me.MainMenu1.MenuItems(2).Enabled = True
        Me.MainMenu1.MenuItems(3).Enabled = True
        Me.InputPanel1.Enabled = False
        Me.loadTimesheet()
    End Sub

    ''' <summary>
    ''' Leaves the edit without writing and enables the same controls as cmdSave_Click.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.pnlEditData.Visible = False
        Me.pnlControlAdvL.Enabled = True
        Me.cmdNew_Header.Enabled = True
        Me.cmdDuplicate_Header.Enabled = True
        Me.MainMenu1.MenuItems(0).Enabled = True
        Me.MainMenu1.MenuItems(1).Enabled = True
        Me.MainMenu1.MenuItems(2).Enabled = True
        Me.MainMenu1.MenuItems(3).Enabled = True
        Me.InputPanel1.Enabled = False
    End Sub

    Private Sub dtlvPlanEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtlvPlanEdit.Click
    End Sub

End Class
