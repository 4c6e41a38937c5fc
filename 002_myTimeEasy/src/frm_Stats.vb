' Shows time-sheet statistics from the local SQL Server CE database. When the form loads, three
' filter combo boxes are filled with customers, activities and years. Each box starts with an
' "all" entry at index 0, which createStatsTimesheet reads as no filter. The create button sums
' tblTimeSheet per customer and activity into the form-level DataSet dset, binds those totals to
' advL_Statistics and puts the overall hours into template 4. Clicking a header row in the list
' inserts its month rows from dset beneath it, and clicking it again removes them.
Option Strict Off
Option Explicit On 

Imports cylaRia.dev.License
Imports Resco.Controls
Imports System.Data.SqlServerCe
Imports OpenNETCF.Windows.Forms
Imports System.Data.Common

Public Class frm_Stats

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Form Events "

    ''' <summary>
    ''' Set to OK on load and to Cancel when the first toolbar button closes the form;
    ''' frm_Stats_Closing tests it.
    ''' </summary>
    Private swtEnd As DialogResult

    Private Sub frm_Stats_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        initializeForm()
        swtEnd = DialogResult.OK
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Try
            ' Any exception from clearing the rows is swallowed, so the list starts empty until
            ' cmdCreateStats is pressed.
            advL_Statistics.DataRows.Clear()
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " initialize the forms' components "
    ''' <summary>
    ''' Colours, captions, toolbar and button come first; setValues then refills the three filter
    ''' combo boxes from the database.
    ''' </summary>
    Private Sub initializeForm()
        setColor()
        setText()
        setToolbar()
        setButtons()
        setValues()
    End Sub

    Private Sub setColor()
        Me.BackColor = retBackColor
        mwLbl_Stats.BackColor = retTableHeaderColor

        dtlV_Statistics.BackColor = retBackColor
        pnlStatistics.BackColor = retBackColor

        advL_Statistics.BackColor = retTableBackColor
        ' Template 0 is the unselected header row.
        advL_Statistics.Templates(0).BackColor = retTableBackColor

        ' Template 1 is what a header row shows while selected, as advL_Statistics_CellClick
        ' relies on, so it gets the selected colour like template 4.
        advL_Statistics.Templates(1).BackColor = retTableSelectedColor
        advL_Statistics.Templates(4).BackColor = retTableSelectedColor
    End Sub

    Private Sub setText()
        Me.Text = int_pW_LanguageText.getMessage("Header")
        mwLbl_Stats.Text = int_pW_LanguageText.getMessage("mwLbl_Stats")
        mwLbl_Stats.TextAlign = ContentAlignment.TopCenter
        dtlV_Statistics.Items("fldCustomer").Label = int_pW_LanguageText.getMessage("dtlv_newTime_customer")
        dtlV_Statistics.Items("fldWork").Label = int_pW_LanguageText.getMessage("lblStatsActivity")
        dtlV_Statistics.Items("fldDate").Label = int_pW_LanguageText.getMessage("fldStatsJahr")

        ' Only the odd-numbered cells of templates 0 and 1 get constant captions from
        ' int_pW_LanguageText, and template 1 gets no caption at cell 5.
        advL_Statistics.Templates(0).Item(1).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlTime_Customer")
        advL_Statistics.Templates(0).Item(3).CellSource.ConstantData = int_pW_LanguageText.getMessage("lblStatsActivity")
        advL_Statistics.Templates(0).Item(5).CellSource.ConstantData = int_pW_LanguageText.getMessage("lblStatsMoney")
        advL_Statistics.Templates(0).Item(7).CellSource.ConstantData = int_pW_LanguageText.getMessage("lblStatsGesZeit")
        advL_Statistics.Templates(1).Item(1).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlTime_Customer")
        advL_Statistics.Templates(1).Item(3).CellSource.ConstantData = int_pW_LanguageText.getMessage("lblStatsActivity")
        advL_Statistics.Templates(1).Item(7).CellSource.ConstantData = int_pW_LanguageText.getMessage("lblStatsGesZeit")
        advL_Statistics.Templates(4).Item(1).CellSource.ConstantData = int_pW_LanguageText.getMessage("advlTimeStd")
    End Sub

    Public Sub setButtons()
        ' Uses image 23 of frmMain.imgLst_Menu.
        cmdCreateStats.Image = frmMain.imgLst_Menu.Images(23)
        cmdCreateStats.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        cmdCreateStats.Text = int_pW_LanguageText.getMessage("createStatsButton")
        cmdCreateStats.TextAlign = OpenNETCF.Drawing.ContentAlignment.BottomCenter
    End Sub

    ''' <summary>
    ''' Rebuilds the toolbar on every call: a new image list holds the undo icon at 0 and the help
    ''' icon at 1. The two new buttons take positions 0 and 1, which are the indexes
    ''' mainToolBar_ButtonClick switches on.
    ''' </summary>
    Public Sub setToolbar()
        Me.MinimizeBox = False

        'Imagelist
        imgLst_Icons = New ImageList
        imgLst_Icons.Images.Add(frmMain.GetIcon("undo"))
        imgLst_Icons.Images.Add(frmMain.GetIcon("help2"))

        mainToolBar.ImageList = imgLst_Icons
        mainToolBar.Buttons.Clear()

        tbar_Button1 = New ToolBarButton
        mainToolBar.Buttons.Add(tbar_Button1)

        tbar_Button2 = New ToolBarButton
        mainToolBar.Buttons.Add(tbar_Button2)

        mainToolBar.Buttons().Item(0).ImageIndex = 0
        mainToolBar.Buttons().Item(1).ImageIndex = 1
        ' The help button toggles, so mainToolBar_ButtonClick resets Pushed after the help dialog
        ' closes.
        mainToolBar.Buttons().Item(1).Style = ToolBarButtonStyle.ToggleButton

        mainToolBar.Visible = True
        ' On the desktop the toolbar lies in the form under the panels; it goes on top, at the bottom.
        mainToolBar.Dock = DockStyle.Bottom
        mainToolBar.BringToFront()
    End Sub

    Private Sub setValues()
        ' Clears the shown texts before each loader clears and refills its list.
        dtlV_Statistics.Items("fldCustomer").Text = ""
        dtlV_Statistics.Items("fldWork").Text = ""

        loadCustomer()
        loadWork()
        loadDate()
    End Sub

    ''' <summary>
    ''' Fills the customer combo box with the localized "all" entry, then every company name. Rows
    ''' with a higher fldStandard come first, then names run alphabetically. createStatsTimesheet
    ''' compares the chosen text against tblTimeSheet.fldCustomer.
    ''' </summary>
    Sub loadCustomer()
        Dim cmd_SQL As SqlCeCommand
        Dim cmdR_SQL As SqlCeDataReader

        Dim neutralString As String
        neutralString = int_pW_LanguageText.getMessage("fldStatsAlle")
        CType(dtlV_Statistics.Items("fldCustomer"), ItemComboBox).Clear()
        CType(dtlV_Statistics.Items("fldCustomer"), ItemComboBox).Add(neutralString)

        Try
            cmd_SQL = New SqlCeCommand("SELECT * FROM tblKunden order by fldStandard desc, fldCompanyName asc", DBaseHandling.conDatabase)
            cmdR_SQL = cmd_SQL.ExecuteReader

            While cmdR_SQL.Read()
                CType(dtlV_Statistics.Items("fldCustomer"), ItemComboBox).Add(cmdR_SQL.Item("fldCompanyName").ToString)
            End While

            cmdR_SQL.Close()
        Catch ex As SqlCeException
            ' On a database error the message is shown, and the box keeps "all" plus any names
            ' read before the failure.
            MessageBox.Show(ex.Message)
        End Try

        ' Index 0, the "all" entry, is selected in every case, including when the query failed.
        CType(dtlV_Statistics.Items("fldCustomer"), ItemComboBox).SelectedIndex = 0

        cmd_SQL.Dispose()
        cmd_SQL = Nothing

        ' The reader stays Nothing if ExecuteReader failed, hence the check before disposing.
        If cmdR_SQL IsNot Nothing Then cmdR_SQL.Dispose()
        cmdR_SQL = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as loadCustomer for activities from tblProjectWork.fldPrjWork, with standard
    ''' entries first.
    ''' </summary>
    Sub loadWork()
        Dim cmd_SQL As SqlCeCommand
        Dim cmdR_SQL As SqlCeDataReader

        Dim neutralString As String

        neutralString = int_pW_LanguageText.getMessage("fldStatsAlle")
        CType(dtlV_Statistics.Items("fldWork"), ItemComboBox).Clear()
        CType(dtlV_Statistics.Items("fldWork"), ItemComboBox).Add(neutralString)

        Try
            cmd_SQL = New SqlCeCommand("SELECT * FROM tblProjectWork order by fldStandard desc, fldPrjWork asc", DBaseHandling.conDatabase)
            cmdR_SQL = cmd_SQL.ExecuteReader

            While cmdR_SQL.Read()
                CType(dtlV_Statistics.Items("fldWork"), ItemComboBox).Add(cmdR_SQL.Item("fldPrjWork").ToString)
            End While

            cmdR_SQL.Close()
        Catch ex As SqlCeException
            MessageBox.Show(ex.Message)
        End Try

        CType(dtlV_Statistics.Items("fldWork"), ItemComboBox).SelectedIndex = 0

        cmd_SQL.Dispose()
        cmd_SQL = Nothing

        If cmdR_SQL IsNot Nothing Then cmdR_SQL.Dispose()
        cmdR_SQL = Nothing
    End Sub

    ''' <summary>
    ''' Lists each distinct year of tblDay.fldFrom once, newest first. The chosen year is later
    ''' compared against DATEPART(year, fldfrom) of tblTimeSheet, not of tblDay.
    ''' </summary>
    Sub loadDate()
        Dim cmd_SQL As SqlCeCommand
        Dim cmdR_SQL As SqlCeDataReader

        Dim neutralString As String
        Dim string_sql As String

        neutralString = int_pW_LanguageText.getMessage("fldStatsAlle")
        CType(dtlV_Statistics.Items("fldDate"), ItemComboBox).Clear()
        CType(dtlV_Statistics.Items("fldDate"), ItemComboBox).Add(neutralString)

        string_sql = "SELECT DATEPART(year, fldFrom) FROM tblDay "
        string_sql &= " GROUP BY DATEPART(year, fldFrom)"
        string_sql &= " ORDER BY DATEPART(year, fldFrom) desc"

        Try
            cmd_SQL = New SqlCeCommand(string_sql, DBaseHandling.conDatabase)
            cmdR_SQL = cmd_SQL.ExecuteReader

            While cmdR_SQL.Read()
                ' Column 0 is the year number, added as text that createStatsTimesheet quotes into
                ' its year condition.
                CType(dtlV_Statistics.Items("fldDate"), ItemComboBox).Add(cmdR_SQL.Item(0).ToString)
            End While

            cmdR_SQL.Close()
        Catch ex As SqlCeException
            MessageBox.Show(ex.Message)
        End Try

        CType(dtlV_Statistics.Items("fldDate"), ItemComboBox).SelectedIndex = 0

        cmd_SQL.Dispose()
        cmd_SQL = Nothing

        If cmdR_SQL IsNot Nothing Then cmdR_SQL.Dispose()
        cmdR_SQL = Nothing

    End Sub
#End Region

#Region " Toolbar "
    Private Sub mainToolBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles mainToolBar.ButtonClick
        ' The button's position decides the action: 0 closes the form, 1 opens help.
        Select Case mainToolBar.Buttons.IndexOf(e.Button)
            Case 0
                ' Set before Close so the Closing handler sees Cancel rather than the OK set on
                ' load.
                swtEnd = DialogResult.Cancel
                Me.Close()
            Case 1
                ' Hilfe
                swGlobalHelp = swGlobalHelpEnum.Statistik
                frmHelp.ShowDialog()
                e.Button.Pushed = False
        End Select
    End Sub

    Private Sub frm_Stats_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Me.swtEnd = DialogResult.OK Then
        Else
        End If
    End Sub

#End Region 'toolbar

    Private Sub cmdCreateStats_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateStats.Click
        ' The wait cursor covers both queries and the binding, and the default cursor returns
        ' afterwards.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        createStatsTimesheet()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Kept at form level so the month table filled by createStatsTimesheet is still there when
    ''' advL_Statistics_CellClick expands a row. drow is shared as the loop variable by both
    ''' methods.
    ''' </summary>
    Dim dset As New DataSet()
    Dim drow As DataRow

    ''' <summary>
    ''' Builds two queries with identical filters: string_sql totals per customer and activity, and
    ''' string_sqltimeperMonth totals per customer, activity, year and month. If a filter changes in
    ''' one query, it must change in the other, or the month rows will not add up to their header.
    ''' </summary>
    Public Function createStatsTimesheet() As Boolean
        Dim cmd_SQL As SqlCeCommand
        Dim adp_SQL As SqlCeDataAdapter
        Dim dread As SqlCeDataReader

        Dim string_sql As String
        Dim string_sqltimeperMonth As String

        ' fldTimeDiff is read as text with hours at characters 1-2 and minutes at 4-5, so "02:45"
        ' gives 2 and 45. Hours and minutes are summed separately and combined later. The columns
        ' are 0 customer, 1 activity, 2 hour sum, 3 minute sum and 4 fldNetto sum.
        string_sql = "SELECT fldCustomer, fldWork, SUM(CONVERT(INT, SUBSTRING(fldTimeDiff,1,2), 101)), SUM(CONVERT(INT, SUBSTRING(fldTimeDiff,4,2), 101)), SUM(fldNetto) FROM tblTimeSheet "
        ' Only a nonzero combo index adds a condition. The first active filter opens with where,
        ' later ones follow with and, and every chosen text has its single quotes doubled before
        ' it is quoted.
        If CType(dtlV_Statistics.Items("fldCustomer"), ItemComboBox).SelectedIndex <> 0 Then
            string_sql &= "where fldCustomer = '" & Replace(dtlV_Statistics.Items("fldCustomer").Text, "'", "''") & "'"
            If CType(dtlV_Statistics.Items("fldWork"), ItemComboBox).SelectedIndex <> 0 Then
                string_sql &= "and fldWork = '" & Replace(dtlV_Statistics.Items("fldWork").Text, "'", "''") & "'"
            End If
            If CType(dtlV_Statistics.Items("fldDate"), ItemComboBox).SelectedIndex <> 0 Then
                string_sql &= "and DATEPART(year, fldfrom) = '" & Replace(dtlV_Statistics.Items("fldDate").Text, "'", "''") & "'"
            End If
        ElseIf CType(dtlV_Statistics.Items("fldWork"), ItemComboBox).SelectedIndex <> 0 Then
            string_sql &= "where fldWork = '" & Replace(dtlV_Statistics.Items("fldWork").Text, "'", "''") & "'"
            If CType(dtlV_Statistics.Items("fldDate"), ItemComboBox).SelectedIndex <> 0 Then
                string_sql &= "and DATEPART(year, fldfrom) = '" & Replace(dtlV_Statistics.Items("fldDate").Text, "'", "''") & "'"
            End If
        ElseIf CType(dtlV_Statistics.Items("fldDate"), ItemComboBox).SelectedIndex <> 0 Then
            string_sql &= "where DATEPART(year, fldfrom) = '" & Replace(dtlV_Statistics.Items("fldDate").Text, "'", "''") & "'"
        End If
        string_sql &= " GROUP BY fldCustomer, fldWork"
        string_sql &= " ORDER BY fldCustomer asc, fldWork asc"

        ' The columns are 0 customer, 1 activity, 2 year, 3 month, 4 hour sum, 5 minute sum and 6
        ' fldNetto sum. Each customer and activity pair is sorted newest month first, which is the
        ' order its rows are inserted in the list.
        string_sqltimeperMonth = "SELECT fldCustomer, fldWork, DATEPART(year, fldFrom), DATEPART(month, fldFrom), SUM(CONVERT(INT, SUBSTRING(fldTimeDiff,1,2), 101)), SUM(CONVERT(INT, SUBSTRING(fldTimeDiff,4,2), 101)), SUM(fldNetto) FROM tblTimeSheet "
        If CType(dtlV_Statistics.Items("fldCustomer"), ItemComboBox).SelectedIndex <> 0 Then
            string_sqltimeperMonth &= "where fldCustomer = '" & Replace(dtlV_Statistics.Items("fldCustomer").Text, "'", "''") & "'"
            If CType(dtlV_Statistics.Items("fldWork"), ItemComboBox).SelectedIndex <> 0 Then
                string_sqltimeperMonth &= "and fldWork = '" & Replace(dtlV_Statistics.Items("fldWork").Text, "'", "''") & "'"
            End If
            If CType(dtlV_Statistics.Items("fldDate"), ItemComboBox).SelectedIndex <> 0 Then
                string_sqltimeperMonth &= "and DATEPART(year, fldfrom) = '" & Replace(dtlV_Statistics.Items("fldDate").Text, "'", "''") & "'"
            End If
        ElseIf CType(dtlV_Statistics.Items("fldWork"), ItemComboBox).SelectedIndex <> 0 Then
            string_sqltimeperMonth &= "where fldWork = '" & Replace(dtlV_Statistics.Items("fldWork").Text, "'", "''") & "'"
            If CType(dtlV_Statistics.Items("fldDate"), ItemComboBox).SelectedIndex <> 0 Then
                string_sqltimeperMonth &= "and DATEPART(year, fldfrom) = '" & Replace(dtlV_Statistics.Items("fldDate").Text, "'", "''") & "'"
            End If
        ElseIf CType(dtlV_Statistics.Items("fldDate"), ItemComboBox).SelectedIndex <> 0 Then
            string_sqltimeperMonth &= "where DATEPART(year, fldfrom) = '" & Replace(dtlV_Statistics.Items("fldDate").Text, "'", "''") & "'"
        End If
        string_sqltimeperMonth &= " GROUP BY fldCustomer, fldWork, DATEPART(year, fldFrom), DATEPART(month, fldFrom)"
        string_sqltimeperMonth &= " ORDER BY fldCustomer, fldWork, DATEPART(year, fldFrom) desc, DATEPART(month, fldFrom) desc"

        Dim decFinanz As Decimal
        Dim decTime As Decimal

        Dim decSFinanz As Decimal
        Dim decSTime As Decimal

        Try
            cmd_SQL = New SqlCeCommand(string_sqltimeperMonth, DBaseHandling.conDatabase)
            dread = cmd_SQL.ExecuteReader
            ' Hole die untergeordneten Einträge
            While dread.Read()
            End While
            dread.Close()
        Catch ex As SqlCeException

        End Try
        Try
            ' On the first run dset has no such table, so Tables returns Nothing and Clear throws,
            ' which is ignored. Later runs empty the table so Fill does not add to the old rows.
            dset.Tables("tblStatisticsHeader").Clear()
        Catch ex As Exception
        End Try
        Try
            dset.Tables("tblStatistics").Clear()
        Catch ex As Exception
        End Try
        adp_SQL = New SqlCeDataAdapter(string_sql, DBaseHandling.conDatabase)
        ' The first Fill creates tblStatisticsHeader from the query's columns; later fills reuse
        ' it.
        adp_SQL.Fill(dset, "tblStatisticsHeader")
        Try
            ' This becomes column 5. From the second run on the column already exists, and the
            ' resulting exception is ignored.
            dset.Tables("tblStatisticsHeader").Columns.Add("fldTime")
        Catch ex As Exception
        End Try

        adp_SQL.Dispose()
        adp_SQL = New SqlCeDataAdapter(string_sqltimeperMonth, DBaseHandling.conDatabase)
        ' The month table is filled only after the header adapter is disposed and replaced,
        ' reusing the adp_SQL variable.
        adp_SQL.Fill(dset, "tblStatistics")
        Try
            ' These become columns 7 and 8. On later runs the first Add already throws, which
            ' skips the second, but both columns exist from the first run.
            dset.Tables("tblStatistics").Columns.Add("fldDate")
            dset.Tables("tblStatistics").Columns.Add("fldTime")
        Catch ex As Exception
        End Try

        Try
            For Each drow In dset.Tables("tblStatisticsHeader").Rows
                ' Turns the separate sums into decimal hours: 5 hours and 90 minutes give
                ' (5*60+90)/60 = 6.5. Option Strict Off lets this arithmetic run late-bound on the
                ' DataRow values.
                drow("fldTime") = (drow(2) * 60 + drow(3)) / 60
                drow("fldTime") = frm_Main.GetLocalMoney(drow("fldTime"), False)
                drow(4) = frm_Main.GetLocalMoney(drow(4), False)

                decTime = drow("fldTime")
                decSTime += decTime

                decFinanz = frm_Main.GetLocalMoney(drow(4), False)
                decSFinanz += decFinanz
            Next
        Catch ex As SqlCeException
            MessageBox.Show(ex.Message)
        End Try

        Try
            For Each drow In dset.Tables("tblStatistics").Rows
                ' Year and month are joined with a hyphen and the month is not padded, so month 4
                ' appears as the year followed by "-4".
                drow("fldDate") = drow(2) & "-" & drow(3)
                ' Same hour conversion as the header rows, using the month table's columns 4 and
                ' 5.
                drow("fldTime") = (drow(4) * 60 + drow(5)) / 60
                drow("fldTime") = frm_Main.GetLocalMoney(drow("fldTime"), False)
            Next
        Catch ex As SqlCeException
            MessageBox.Show(ex.Message)
        End Try

        ' Removes any inserted month rows before the header table is bound again.
        advL_Statistics.DataRows.Clear()
        advL_Statistics.DataSource = dset.Tables("tblStatisticsHeader")

        ' Header rows show image 0 in template 0 and image 1 in the selected template 1.
        DirectCast(advL_Statistics.Templates(0).Item(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
        DirectCast(advL_Statistics.Templates(0).Item(0), Resco.Controls.ImageCell).ImageIndex = 0

        DirectCast(advL_Statistics.Templates(1).Item(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
        DirectCast(advL_Statistics.Templates(1).Item(0), Resco.Controls.ImageCell).ImageIndex = 1

        For Each drow In dset.Tables(0).Rows
        Next

        ' The overall hours of all header rows go into the constant cell of template 4.
        advL_Statistics.Templates(4).Item(0).CellSource.ConstantData = frm_Main.GetLocalMoney(decSTime, False)

        If advL_Statistics.DataRows.Count > 0 Then
            ' Deselects the first bound row so every header starts in template 0 with no month
            ' rows shown.
            advL_Statistics.DataRows(0).Selected = False
        End If

        cmd_SQL.Dispose()
        cmd_SQL = Nothing

        adp_SQL.Dispose()
        adp_SQL = Nothing

        dread.Dispose()
        dread = Nothing
    End Function

    ''' <summary>
    ''' Expands or collapses a header row. A click on template 0 inserts the matching month rows
    ''' beneath it and collapses the previously selected header. A click on template 1 removes the
    ''' month rows below it.
    ''' </summary>
    Private Sub advL_Statistics_CellClick(ByVal sender As Object, _
         ByVal e As Resco.Controls.CellEventArgs) _
          Handles advL_Statistics.CellClick

        Select Case e.DataRow.CurrentTemplateIndex

            Case 0
                Select Case e.Cell.Name
                    ' Any of these cells in an unselected header expands it.
                    Case "LadvImgNavigateDown", "fldCustomer", "fldWork", "fldTime", "fldNetto", "lblCustomer", "lblWork", "lblMoney", "lblTime"

                        Dim intCurrentRow As Integer
                        ' Starts at the clicked row and moves down one per insert, so month rows
                        ' keep the month query's newest-first order beneath the header.
                        intCurrentRow = e.RowIndex
                        For Each drow In dset.Tables("tblStatistics").Rows
                            ' A month row belongs to this header when both customer (column 0) and
                            ' activity (column 1) are equal.
                            If drow(0) = e.DataRow(0) Then
                                If drow(1) = e.DataRow(1) Then
                                    ' Füge die untergeordnete Zeile ein
                                    ' Ermittle Anzahl der Spalten
                                    Dim newRow As Resco.Controls.Row
                                    ' Each month row uses template 2 and has one cell per
                                    ' month-table column, nine with fldDate and fldTime.
                                    newRow = New Row(2, 2, drow.ItemArray.Length)
                                    ' Lese die Werte ein
                                    Dim intCell As Integer
                                    For intCell = 0 To drow.ItemArray.Length - 1
                                        newRow(intCell) = drow(intCell)
                                    Next
                                    ' und füge die Zeile ein
                                    intCurrentRow = intCurrentRow + 1
                                    advL_Statistics.DataRows.Insert(intCurrentRow, newRow)
                                End If
                            End If
                        Next
                        ' SelectedRow is still the header selected before this click, so removing
                        ' the template-2 rows directly below it collapses that header. The loop
                        ' stops at the last row so the index never passes the end.
                        If advL_Statistics.DataRows.IndexOf(advL_Statistics.SelectedRow) < advL_Statistics.DataRows.Count - 1 Then
                            While advL_Statistics.DataRows(advL_Statistics.DataRows.IndexOf(advL_Statistics.SelectedRow) + 1).CurrentTemplateIndex = 2
                                advL_Statistics.DataRows.RemoveAt(advL_Statistics.DataRows.IndexOf(advL_Statistics.SelectedRow) + 1)
                                If advL_Statistics.DataRows.IndexOf(advL_Statistics.SelectedRow) = advL_Statistics.DataRows.Count - 1 Then
                                    Exit While
                                End If
                            End While
                        End If
                        ' Selecting the clicked row shows it in template 1, where the next click
                        ' collapses it.
                        e.DataRow.Selected = True
                End Select
            Case 1
                Select Case e.Cell.Name
                    Case "LadvImgNavigateUp", "fldCustomer", "fldWork", "fldTime", "fldNetto", "lblCustomer", "lblWork", "lblMoney", "lblTime"

                        ' Deselecting returns the header to template 0.
                        e.DataRow.Selected = False
                        If e.RowIndex < advL_Statistics.DataRows.Count - 1 Then
                            ' Removes the consecutive template-2 month rows below the header and
                            ' stops when the header becomes the last row.
                            While advL_Statistics.DataRows(e.RowIndex + 1).CurrentTemplateIndex = 2
                                advL_Statistics.DataRows.RemoveAt(e.RowIndex + 1)
                                If e.RowIndex = advL_Statistics.DataRows.Count - 1 Then
                                    Exit While
                                End If
                            End While
                        End If
                End Select
        End Select

    End Sub

End Class
