''' <summary>
''' Shows a dialog that adds, edits, duplicates or copies a whole day of timesheet entries in a SQL
''' Server CE database, with the mode read from modMain.swtAction. On load it sets colors, localized
''' labels and toolbar icons, and then programActions fills the fields either from defaults or from
''' row modMain.swtActionIndex of frmMain.advL_timeSheet. The toolbar only sets DialogResult. The
''' Closing handler does the real work: it checks and stores the entry through dataInsert,
''' updatePosition or int_pW_Zeit.duplicateTag, and it cancels the close until swtInsert is True.
''' Values pass between these steps and the helper data classes through shared modMain fields such
''' as wkFrom, wkTo, wkBreak and actPosDateFrom.
''' </summary>
Public Class frm_TimesheetNew
    Public Sub New()

        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem Aufruf InitializeComponent() hinzu.

    End Sub
    ''' <summary>
    ''' Used after a successful insert to refresh the day plan for the entry's date.
    ''' </summary>
    Private int_pW_Plan As New int_pW_Data_Plan
    ''' <summary>
    ''' Helper for the registration check, day totals (updateTag), the last-entry lookup and the
    ''' whole-day copy used by the Closing handler.
    ''' </summary>
    Private int_pW_Zeit As New int_pW_Data_Zeit
    Public currStartTime As Date
    Public currEndTime As Date
    Private currReminderSpan As System.TimeSpan
    Private dset As DataSet
    Private strSql As String
    Private daSelect As System.Data.SqlServerCe.SqlCeDataAdapter

    Private swtDuplicate As Boolean
    ''' <summary>
    ''' Row index into frmMain.advL_timeSheet.DataRows. It is copied from modMain.swtActionIndex at
    ''' load and read by the edit and duplicate modes.
    ''' </summary>
    Private swtIndex As Integer

    ''' <summary>
    ''' Worked time: To minus From minus the break. It is set in Closing or updatePosition before
    ''' any write, stored as text and multiplied by the rate to get the net amount.
    ''' </summary>
    Private wkDiff As TimeSpan
    Private sSQL As String
    Private cmdInsert, cmdUpdate As System.Data.SqlServerCe.SqlCeCommand
    Private txn As System.Data.SqlServerCe.SqlCeTransaction
    Private newDateTime As Date
    ''' <summary>
    ''' Gate for closing the form: Closing sets e.Cancel while this is False, so every path that
    ''' should let the dialog close must set it to True.
    ''' </summary>
    Private swtInsert As Boolean

    Private pnlLocation As System.Drawing.Point
    ''' <summary>
    ''' fldAutoID of the entry being edited. It is read from column 9 of the selected row at load
    ''' and passed to updatePosition when the dialog closes.
    ''' </summary>
    Private UpdateAutoID As Integer

    Private Sub frm_TimesheetNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Captured before programActions, which uses it to pick the source row in edit and
        ' duplicate modes.
        swtIndex = modMain.swtActionIndex
        setColor()
        setText()
        setToolbar()
        ' Runs last so that labels and the toolbar exist before fields are filled and focused.
        programActions()
    End Sub
    Private Sub setColor()
        Me.BackColor = modMain.retBackColor
        Me.dtlV_newTime.BackColor = modMain.retBackColor
        Me.dtlV_Duplicate.BackColor = modMain.retBackColor
        Me.pnlTimesheetNew.BackColor = modMain.retBackColor
        Me.pnlDuplicateDay.BackColor = modMain.retBackColor
        Me.mwLbl_TimesheetNewHeader.BackColor = modMain.retTableHeaderColor
        cmdChoice_customer.BackColor = modMain.retButtonColor
        cmdChoice_work.BackColor = modMain.retButtonColor
        ' The Tag values tell the shared click handler which button was pressed. It copies the Tag
        ' into modMain.intCategoryIdx: 0 picks the customer list and field, 1 picks the work list
        ' and field.
        cmdChoice_customer.Tag = 0
        cmdChoice_work.Tag = 1
    End Sub
    Private Sub setText()
        ' Header by mode: 0 and 3 are both inserts, 1 is an edit, 2 duplicates one entry, 4 copies
        ' a whole day. Any other value leaves the header as designed.
        Select Case modMain.swtAction
            Case 0, 3
                Me.mwLbl_TimesheetNewHeader.Text = modMain.int_pW_LanguageText.getMessage("mwLbl_TimesheetNewHeaderIns")
            Case 1
                Me.mwLbl_TimesheetNewHeader.Text = modMain.int_pW_LanguageText.getMessage("mwLbl_TimesheetNewHeaderEdit")
            Case 2
                Me.mwLbl_TimesheetNewHeader.Text = modMain.int_pW_LanguageText.getMessage("mwLbl_TimesheetNewHeaderDup")
            Case 4
                Me.mwLbl_TimesheetNewHeader.Text = modMain.int_pW_LanguageText.getMessage("mwLbl_TimesheetNewHeaderDupDay")
        End Select
        Me.mwLbl_TimesheetNewHeader.TextAlign = ContentAlignment.TopRight
        dtlV_newTime.Items("DateTimeFrom").Label = modMain.int_pW_LanguageText.getMessage("dtlv_newTime_DateTimeFrom")
        dtlV_newTime.Items("DateTimeTo").Label = modMain.int_pW_LanguageText.getMessage("dtlv_newTime_DateTimeTo")
        dtlV_newTime.Items("fldBreak").Label = modMain.int_pW_LanguageText.getMessage("dtlv_newTime_Break")
        dtlV_newTime.Items("Customer").Label = modMain.int_pW_LanguageText.getMessage("dtlv_newTime_customer")
        dtlV_newTime.Items("Work").Label = modMain.int_pW_LanguageText.getMessage("dtlv_newTime_work")
        dtlV_newTime.Items("description").Label = modMain.int_pW_LanguageText.getMessage("dtlv_newTime_description")
        dtlV_Duplicate.Items("DateTimeFrom").Label = modMain.int_pW_LanguageText.getMessage("dtlv_dupDayFrom")
        dtlV_Duplicate.Items("DateTimeTo").Label = modMain.int_pW_LanguageText.getMessage("dtlv_dupDayTo")
        ' Stored in modMain so that ButtonEx1_Click can show it later.
        modMain.msgStandardDay = modMain.int_pW_LanguageText.getMessage("msgStandardDay")
        Me.Text = modMain.int_pW_LanguageText.getMessage("Header")
    End Sub

    ''' <summary>
    ''' Builds the resource name as assembly name + "." + name + ".ico". For example, "cancel" in an
    ''' assembly named App is looked up as "App.cancel.ico". The icon must be embedded under exactly
    ''' that name, or the Icon constructor gets no stream and throws.
    ''' </summary>
    Private Function GetIcon(ByVal name As String) As Drawing.Icon
        'This is fairly generic code to create an Icon type from 
        'an image embedded into the executable. It'll work wiht 
        'any type of image file using the GDI+ libraries.
        Dim curAssembly As System.Reflection.Assembly = _
           System.Reflection.Assembly.GetExecutingAssembly()
        Dim iconStream As IO.Stream = _
           curAssembly.GetManifestResourceStream( _
           curAssembly.GetName.Name & "." & name & ".ico")
        Return New System.Drawing.Icon(iconStream)
    End Function
    Friend imgLst_Icons As System.Windows.Forms.ImageList
    ''' <summary>
    ''' The icons are added in button order, so each image index equals its button index.
    ''' toolBar_Control_ButtonClick dispatches on ImageIndex, so reordering these Add calls changes
    ''' what each button does: 0 Cancel, 1 OK, 2 Help.
    ''' </summary>
    Private Sub setToolbar()
        Me.imgLst_Icons = New System.Windows.Forms.ImageList
        Me.toolBar_Control.ImageList = Me.imgLst_Icons
        ' Erstes Icon setzen 0
        Me.imgLst_Icons.Images.Add(GetIcon("cancel"))
        Me.toolBar_Control.Buttons.Item(0).ImageIndex = 0
        ' Zweites Icon setzen 1
        Me.toolBar_Control.ImageList = imgLst_Icons
        Me.imgLst_Icons.Images.Add(GetIcon("check"))
        Me.toolBar_Control.Buttons.Item(1).ImageIndex = 1

        ' Drittes Icon setzen 2
        Me.toolBar_Control.ImageList = imgLst_Icons
        Me.imgLst_Icons.Images.Add(GetIcon("help2"))
        Me.toolBar_Control.Buttons.Item(2).ImageIndex = 2
        ' On the desktop the toolbar lies in the form under the panels; OK and Cancel go on top.
        Me.toolBar_Control.Dock = DockStyle.Bottom
        Me.toolBar_Control.BringToFront()

    End Sub

    ''' <summary>
    ''' Fills the entry fields for the current mode. Modes 0, 2 and 3 enable the input panel, and
    ''' mode 4 shows the day-copy panel in place of the entry view.
    ''' </summary>
    Private Sub programActions()
        Select Case modMain.swtAction
            Case (0) 'Insert new Position

                ' Any start earlier than 2000-01-01, such as an unset Date value, is treated as no
                ' start and replaced with the current time.
                If Date.Compare(modMain.newDateTimeFrom, Date.Parse("2000-01-01")) < 0 Then
                    modMain.newDateTimeFrom = Date.Now
                End If
                newDateTime = modMain.newDateTimeFrom
                ' From is the start plus 7 hours and To is two hours after that. For example, a
                ' start at midnight shows 07:00 to 09:00.
                newDateTime = newDateTime.AddHours(7)
                dtlV_newTime.Items("DateTimeFrom").Text = Format(newDateTime, "g")
                newDateTime = newDateTime.AddHours(2)
                dtlV_newTime.Items("DateTimeTo").Text = Format(newDateTime, "g")
                ' The break is shown as HH:mm with the culture's time separator replaced by ":",
                ' the separator TimeSpan.Parse expects in Closing.
                dtlV_newTime.Items("fldBreak").Text = Format(CDate(modMain.actBreak), "HH:mm").Replace(System.Globalization.DateTimeFormatInfo.CurrentInfo.TimeSeparator, ":")
                dtlV_newTime.Items("Customer").Text = modMain.actCustomerName
                dtlV_newTime.Items("Work").Text = modMain.actWorkName
                dtlV_newTime.Items("description").Text = ""
                dtlV_newTime.Items("DateTimeFrom").SetFocus()
                inputPanel.Enabled = True
            Case (1) ' Update this Position
                ' Fixed column positions in the main list: 0 From, 1 To, 4 work, 6 description, 7
                ' customer, 9 AutoID, 11 break. These must stay in step with the list layout in
                ' frmMain.
                dtlV_newTime.Items("DateTimeFrom").Text = CStr(frmMain.advL_timeSheet.DataRows(swtIndex)(0))
                dtlV_newTime.Items("DateTimeTo").Text = CStr(frmMain.advL_timeSheet.DataRows(swtIndex)(1))
                dtlV_newTime.Items("Customer").Text = CStr(frmMain.advL_timeSheet.DataRows(swtIndex)(7))
                dtlV_newTime.Items("Work").Text = CStr(frmMain.advL_timeSheet.DataRows(swtIndex)(4))
                dtlV_newTime.Items("description").Text = CStr(frmMain.advL_timeSheet.DataRows(swtIndex)(6))
                dtlV_newTime.Items("fldBreak").Text = CStr(frmMain.advL_timeSheet.DataRows(swtIndex)(11))
                UpdateAutoID = CInt(frmMain.advL_timeSheet.DataRows(swtIndex)(9))
                dtlV_newTime.Items("DateTimeFrom").SetFocus()
            Case (2) 'Duplicate this entry
                ' The duplicate starts where the source entry ended and runs two hours. For
                ' example, a source ending at 10:30 gives 10:30 to 12:30.
                newDateTime = CDate(frmMain.advL_timeSheet.DataRows(swtIndex)(1))
                newDateTime = newDateTime.AddHours(2)
                dtlV_newTime.Items("DateTimeFrom").Text = Format(frmMain.advL_timeSheet.DataRows(swtIndex)(1), "g")
                dtlV_newTime.Items("DateTimeTo").Text = Format(newDateTime, "g")
                dtlV_newTime.Items("Customer").Text = CStr(frmMain.advL_timeSheet.DataRows(swtIndex)(7))
                dtlV_newTime.Items("Work").Text = CStr(frmMain.advL_timeSheet.DataRows(swtIndex)(4))
                dtlV_newTime.Items("description").Text = CStr(frmMain.advL_timeSheet.DataRows(swtIndex)(6))
                dtlV_newTime.Items("fldBreak").Text = CStr(frmMain.advL_timeSheet.DataRows(swtIndex)(11))
                dtlV_newTime.Items("DateTimeFrom").SetFocus()
                inputPanel.Enabled = True
            Case (3) 'new entry
                ' getLastPosEntry is called first, then modMain.newDateTimeFrom is shown unchanged
                ' as From, with no 7-hour offset as in mode 0, and To is two hours later.
                int_pW_Zeit.getLastPosEntry()
                newDateTime = modMain.newDateTimeFrom
                newDateTime = newDateTime.AddHours(2)
                dtlV_newTime.Items("DateTimeFrom").Text = Format(modMain.newDateTimeFrom, "g")
                dtlV_newTime.Items("DateTimeTo").Text = Format(newDateTime, "g")
                dtlV_newTime.Items("Customer").Text = modMain.actCustomerName
                dtlV_newTime.Items("Work").Text = modMain.actWorkName
                dtlV_newTime.Items("description").Text = ""
                inputPanel.Enabled = True
                dtlV_newTime.Items("fldBreak").Text = Format(CDate(modMain.actBreak), "HH:mm").Replace(System.Globalization.DateTimeFormatInfo.CurrentInfo.TimeSeparator, ":")
                dtlV_newTime.Items("DateTimeFrom").SetFocus()
            Case (4) ' Duplicate this entry for a complete day
                ' Mode 4 uses only the day-copy panel. To is filled from int_pW_Zeit.checkLastDay
                ' for modMain.actDate.
                dtlV_Duplicate.Items("DateTimeFrom").Text = modMain.newDateTimeFrom
                If Format(modMain.newDateTimeFrom, "yyyy-MM-dd") = "2000-01-01" Then
                    dtlV_Duplicate.Items("DateTimeTo").Text = int_pW_Zeit.checkLastDay(modMain.actDate)
                Else
                    dtlV_Duplicate.Items("DateTimeTo").Text = int_pW_Zeit.checkLastDay(modMain.actDate)
                End If
                ' Brought to the front and moved to pnlLocation so it covers the entry view.
                Me.pnlDuplicateDay.BringToFront()
                Me.pnlDuplicateDay.Location = Me.pnlLocation
                Me.pnlDuplicateDay.Visible = True
        End Select

    End Sub

    Private Sub toolBar_Control_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles toolBar_Control.ButtonClick
        ' Dispatches on the image index, which setToolbar made equal to the button position.
        ' Cancel sets swtInsert so that Closing lets the form go without saving. Closing only
        ' saves for the None and OK results.
        Select Case e.Button.ImageIndex
            Case (0)
                swtInsert = True
                Me.DialogResult = DialogResult.Cancel
            Case (1)
                Me.DialogResult = DialogResult.OK
            Case (2)
                ' The help topic follows the mode: the day-copy topic for mode 4 and the new-time
                ' topic otherwise. The input panel is turned off while help is shown, and Pushed
                ' is reset afterwards.
                If modMain.swtAction = 4 Then
                    swGlobalHelp = swGlobalHelpEnum.DupEntry
                    Me.inputPanel.Enabled = False
                    frmHelp.ShowDialog()
                    e.Button.Pushed = False
                Else
                    swGlobalHelp = swGlobalHelpEnum.NewTime
                    Me.inputPanel.Enabled = False
                    frmHelp.ShowDialog()
                    e.Button.Pushed = False
                End If

            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Leaving the From item (index 0) in new or duplicate modes resets To to From + 1 hour, which
    ''' overwrites the defaults set on load. In edit mode To is kept. On the desktop a click on the
    ''' toolbar takes the focus too; that is no move to another item, so To stays as shown.
    ''' </summary>
    Private Sub dtlV_newTime_ItemLostFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtlV_newTime.ItemLostFocus
        Dim iHours As Double = 1
        Dim newDate As Date
        If e.Index = 0 AndAlso Me.ActiveControl IsNot toolBar_Control Then
            Select Case modMain.swtAction
                Case 0, 2, 3  ' New or duplicate entry
                    newDate = CDate(dtlV_newTime.Items("DateTimeFrom").Text)
                    newDate = newDate.AddHours(iHours)
                    dtlV_newTime.Items("DateTimeTo").Text = newDate.ToString
                Case Else
            End Select
        End If
    End Sub

    Private Sub frm_TimesheetNew_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Both None and OK run the save path for the current mode. A Cancel result skips straight
        ' to the swtInsert gate at the end.
        Select Case Me.DialogResult
            Case DialogResult.None, DialogResult.OK
                Select Case modMain.swtAction
                    Case 0, 2, 3
                        ' When not registered and the registry check returns True, a message is
                        ' shown and nothing is stored. The handler returns before the swtInsert
                        ' gate, so e.Cancel is not set here.
                        If Not License.REGISTERED AndAlso int_pW_Zeit.registryCheck() Then ' registry
                            modMain.msgText = modMain.int_pW_LanguageText.getMessage("msgRegistry")
                            modMain.msgHeader = modMain.int_pW_LanguageText.getMessage("msgRegistryhEADER")
                            MessageBox.Show(modMain.msgText, modMain.msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Me.inputPanel.Enabled = False
                            Exit Sub
                        Else
                            ' Stored in modMain because dataInsert reads wkFrom, wkTo and wkBreak
                            ' from there. For example, 08:00 to 12:30 with a 00:30 break gives a
                            ' wkDiff of 4:00.
                            modMain.wkFrom = CDate(dtlV_newTime.Items("DateTimeFrom").Text)
                            modMain.wkTo = CDate(dtlV_newTime.Items("DateTimeTo").Text)
                            modMain.wkBreak = TimeSpan.Parse(dtlV_newTime.Items("fldBreak").Text)
                            wkDiff = modMain.wkTo.Subtract(modMain.wkFrom)
                            wkDiff = wkDiff.Subtract(modMain.wkBreak)
                            dataInsert()
                        End If
                    Case (1)    ' update entry
                        ' On success the edited start becomes actPosDateFrom and the day totals
                        ' for that date are recomputed. On failure From and To are restored from
                        ' actPosDateFrom and actPosDateTo, and the close is cancelled so the user
                        ' can correct the entry.
                        If updatePosition(UpdateAutoID) Then
                            modMain.actPosDateFrom = CDate(dtlV_newTime.Items("DateTimeFrom").Text)
                            int_pW_Zeit.updateTag(CDate(dtlV_newTime.Items("DateTimeFrom").Text))
                            swtInsert = True
                        Else
                            dtlV_newTime.Items("DateTimeFrom").Text = CStr(modMain.actPosDateFrom)
                            dtlV_newTime.Items("DateTimeTo").Text = CStr(modMain.actPosDateTo)
                            e.Cancel = True
                            Exit Sub
                        End If
                    Case (4)    'duplicate entry for a complete day
                        ' Copies the range shown in the day panel through duplicateTag. A False
                        ' result keeps the dialog open.
                        modMain.wkFrom = CDate(dtlV_Duplicate.Items("DateTimeFrom").Text)
                        modMain.wkTo = CDate(dtlV_Duplicate.Items("DateTimeTo").Text)
                        If Not int_pW_Zeit.duplicateTag(modMain.wkFrom, modMain.wkTo) Then
                            e.Cancel = True
                            Exit Sub
                        Else
                            swtInsert = True
                        End If
                    Case Else
                End Select
        End Select
        ' The form closes only when swtInsert is True. The Cancel button sets it, and so do a
        ' successful insert, a saved edit and a successful day copy.
        If swtInsert = False Then
            e.Cancel = True
        Else
            Me.inputPanel.Enabled = False
            Me.pnlDuplicateDay.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Shared by both picker buttons. choosenValue is cleared first, so an empty value after the
    ''' dialog means nothing was picked and the field stays as it was. The input panel is off while
    ''' the picker is shown.
    ''' </summary>
    Private Sub cmdChoice_customer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdChoice_customer.Click, cmdChoice_work.Click
        '' Arbeitsgeber show list
        inputPanel.Enabled = False
        modMain.choosenValue = ""

        modMain.intCategoryIdx = CInt(CType(sender, OpenNETCF.Windows.Forms.ButtonEx).Tag)
        Cursor.Current = Cursors.WaitCursor
        modMain.frmCategory.ShowDialog()
        If Not modMain.choosenValue = "" Then
            Select Case modMain.intCategoryIdx
                Case 0
                    Me.dtlV_newTime.Items("Customer").Text = modMain.choosenValue
                    ' save customer day rate 
                    modMain.actCustomerStdSatz = modMain.choosenBetrag
                Case 1
                    dtlV_newTime.Items("Work").Text = modMain.choosenValue
            End Select
        End If
        inputPanel.Enabled = True
    End Sub
    ''' <summary>
    ''' Checks in order that To is after From, that the worked time after the break is not negative,
    ''' and that the entry does not overlap any row on the same day. It then inserts the timesheet
    ''' row, creates or updates the tblDay row and refreshes the plan. swtInsert becomes True only
    ''' when all of that succeeds. A failed check sets it to False, and a SqlCe error shows
    ''' frm_errorDisplay.
    ''' </summary>
    Private Sub dataInsert()

        Dim daSelect As System.Data.SqlServerCe.SqlCeDataAdapter
        Dim iCounter As Integer
        Dim dsSql As String
        Dim dt As New DataTable
        Dim dtDay As New DataTable


        Dim posStdSatz As String
        Dim posNetto As String
        Dim dtFrom As String
        Dim dtFromString As String
        ' The first ten characters of the sortable "s" format are the yyyy-MM-dd date. This
        ' matches Convert(nvarchar(10), fldFrom, 20) in the day queries, since style 20 starts
        ' with the same yyyy-mm-dd text.
        dtFromString = Format(wkFrom, "s").Substring(0, 10)
        dtFrom = Format(wkFrom, "s")
        msgText = modMain.int_pW_LanguageText.getMessage("msgInsertDayLower")
        msgHeader = modMain.int_pW_LanguageText.getMessage("msgInsertDayTimeHeader")
        ' Equal From and To are rejected as well as a To before From.
        If Date.Compare(modMain.wkTo, modMain.wkFrom) <= 0 Then
            MessageBox.Show(msgText, msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            swtInsert = False
        Else
            ' Only a negative result is rejected. A break exactly as long as the span gives zero
            ' worked time and is allowed.
            If wkDiff.TotalMinutes < 0 Then
                msgText = modMain.int_pW_LanguageText.getMessage("msgInsertZero")
                msgHeader = modMain.int_pW_LanguageText.getMessage("msgInsertDayTimeHeader")
                MessageBox.Show(msgText, msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                swtInsert = False
            Else
                msgText = modMain.int_pW_LanguageText.getMessage("msgInsertDayTime")
                msgHeader = modMain.int_pW_LanguageText.getMessage("msgInsertDayTimeHeader")
                Try
                    'check if there is already a current day

                    dsSql = "Select * from tblTimeSheet where Convert(nvarchar(10), fldFrom, 20) = @fromDay"
                    daSelect = New System.Data.SqlServerCe.SqlCeDataAdapter(dsSql, DBaseHandling.conDatabase)
                    daSelect.SelectCommand.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fromDay", dtFromString))
                    daSelect.Fill(dt)
                    ' Each stored row on the same calendar day as the new From is tested against
                    ' four overlap cases on columns 0 (From) and 1 (To): the new entry covers it,
                    ' ends inside it, starts inside it, or lies within it. Touching edges pass;
                    ' for example, with 09:00–10:00 stored, 10:00–11:00 matches none of the four
                    ' cases.
                    For iCounter = 0 To dt.Rows.Count - 1
                        ' The stored value is formatted as "s" and read back with CDate so that it
                        ' compares as a Date.
                        If Date.Compare(modMain.wkFrom, CDate(Format(dt.Rows(iCounter).Item(0), "s"))) <= 0 _
                            AndAlso Date.Compare(modMain.wkTo, CDate(Format(dt.Rows(iCounter).Item(1), "s"))) >= 0 Then
                            MessageBox.Show(msgText, msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            swtInsert = False
                            Exit Sub
                        End If
                        If Date.Compare(modMain.wkFrom, CDate(Format(dt.Rows(iCounter).Item(0), "s"))) < 0 _
                            AndAlso Date.Compare(modMain.wkTo, CDate(Format(dt.Rows(iCounter).Item(0), "s"))) > 0 _
                                AndAlso Date.Compare(modMain.wkTo, CDate(Format(dt.Rows(iCounter).Item(1), "s"))) < 0 Then
                            MessageBox.Show(msgText, msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            swtInsert = False
                            Exit Sub
                        End If
                        If Date.Compare(modMain.wkFrom, CDate(Format(dt.Rows(iCounter).Item(0), "s"))) > 0 _
                           AndAlso Date.Compare(modMain.wkFrom, CDate(Format(dt.Rows(iCounter).Item(1), "s"))) < 0 Then
                            MessageBox.Show(msgText, msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            swtInsert = False
                            Exit Sub
                        End If
                        If Date.Compare(modMain.wkTo, CDate(Format(dt.Rows(iCounter).Item(1), "s"))) <= 0 _
                        AndAlso Date.Compare(modMain.wkFrom, CDate(Format(dt.Rows(iCounter).Item(0), "s"))) >= 0 Then
                            MessageBox.Show(msgText, msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            swtInsert = False
                            Exit Sub
                        End If

                    Next
                Catch ex As System.Data.SqlServerCe.SqlCeException
                    ' Without the overlap check the entry is not stored.
                    MessageBox.Show(ex.Message)
                    swtInsert = False
                    Exit Sub
                End Try

                '>>>>>>>>>>>>>>>>>> insert day table
                Try
                    ' The rate comes from the fldStdSatz item. Any failure, such as a missing item
                    ' or text that is not a number, leaves the rate as "0".
                    posStdSatz = CStr(CDec(dtlV_newTime.Items("fldStdSatz").Text))
                    posStdSatz = frmMain.MakeDBMoney(dtlV_newTime.Items("fldStdSatz").Text)
                Catch ex As Exception
                    posStdSatz = "0"
                End Try

                ' Net amount = rate × worked hours, both passed through GetLocalMoney. For
                ' example, 4.5 hours at a rate of 40 gives 180, which MakeDBMoney then formats for
                ' storage.
                Dim lclDecimal As Decimal = CDec(frm_Main.GetLocalMoney(CStr(wkDiff.TotalHours), False))
                Dim dblStdSatz As Double
                dblStdSatz = CDbl(frm_Main.GetLocalMoney(posStdSatz, False))
                posNetto = CStr(dblStdSatz * CDbl(lclDecimal))
                posNetto = frmMain.MakeDBMoney(posNetto)
                '>>>>>>>>>>>>>>>>> insert new position timesheet
                Try
                    ' fldContract and fldProject are written as empty string literals, and the
                    ' other columns come from parameters.
                    sSQL = "INSERT INTO tblTimeSheet ("
                    sSQL = sSQL & "fldFrom, fldTo, fldTimeDiff, fldCustomer, fldContract, fldProject, fldWork, fldText, fldStdSatz, fldNetto, fldBreak"
                    sSQL = sSQL & ") VALUES ("
                    sSQL = sSQL & "@fldFrom, "
                    sSQL = sSQL & "@fldTo, "
                    sSQL = sSQL & "@fldTimeDiff, "
                    sSQL = sSQL & "@fldCustomer, '"
                    sSQL = sSQL & "', '"
                    sSQL = sSQL & "', "
                    sSQL = sSQL & "@fldWork, "
                    sSQL = sSQL & "@fldText, "
                    sSQL = sSQL & "@fldStdSatz, "
                    sSQL = sSQL & "@fldNetto, "
                    sSQL = sSQL & "@fldBreak)"

                    cmdInsert = New System.Data.SqlServerCe.SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                    cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldFrom", Format(modMain.wkFrom, "s")))
                    cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldTo", Format(modMain.wkTo, "s")))
                    ' TimeSpan.ToString gives hh:mm:ss, so dropping the last three characters
                    ' stores hours and minutes; for example, 04:30:00 becomes 04:30. The break
                    ' below is trimmed the same way.
                    cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldTimeDiff", wkDiff.ToString.Substring(0, wkDiff.ToString.Length - 3)))
                    cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldCustomer", Me.dtlV_newTime.Items("Customer").Text))
                    cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldWork", Me.dtlV_newTime.Items("Work").Text))
                    cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldText", Me.dtlV_newTime.Items("description").Text))
                    cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldStdSatz", posStdSatz))
                    cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldNetto", posNetto))
                    cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldBreak", wkBreak.ToString.Substring(0, wkBreak.ToString.Length - 3)))
                    cmdInsert.ExecuteNonQuery()

                    ' This runs after the timesheet row has been written, and nothing here removes
                    ' that row if the day step fails.
                    Try
                        'check if there is already a current day
                        dsSql = "Select * from tblDay where Convert(nvarchar(10), fldFrom, 20) = @fromDay"
                        daSelect = New System.Data.SqlServerCe.SqlCeDataAdapter(dsSql, DBaseHandling.conDatabase)
                        daSelect.SelectCommand.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fromDay", dtFromString))
                        daSelect.Fill(dtDay)
                        ' The first entry of a day creates its tblDay row from this entry's times
                        ' and amount. Later entries call updateTag so the existing day row is
                        ' recomputed.
                        If dtDay.Rows.Count = 0 Then

                            sSQL = "INSERT INTO tblDay ("
                            sSQL = sSQL & "fldFrom, fldTo, fldTimeDiff, fldNetto"
                            sSQL = sSQL & ") VALUES ("
                            sSQL = sSQL & "@fldFrom, "
                            sSQL = sSQL & "@fldTo, "
                            sSQL = sSQL & "@fldTimeDiff, "
                            sSQL = sSQL & "@fldNetto)"

                            ' Define an insert command using the connection object
                            cmdInsert = New System.Data.SqlServerCe.SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                            cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldFrom", Format(modMain.wkFrom, "s")))
                            cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldTo", Format(modMain.wkTo, "s")))
                            cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldTimeDiff", wkDiff.ToString.Substring(0, wkDiff.ToString.Length - 3)))
                            cmdInsert.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldNetto", frmMain.MakeDBMoney(posNetto)))

                            ' Execute the SQL Insert command without a result set
                            cmdInsert.ExecuteNonQuery()
                        Else
                            int_pW_Zeit.updateTag(modMain.wkFrom)
                        End If

                        'Call update Tagesplan

                        int_pW_Plan.updatePlanDaten(CDate(dtFromString))
                        swtInsert = True
                    Catch ex As System.Data.SqlServerCe.SqlCeException
                        modMain.wkExceptionModule = Me.GetType.FullName
                        modMain.wkExceptionAction = "insert table day"

                        modMain.wkSQLException = ex
                        Dim frmError As New frm_errorDisplay
                        frmError.ShowDialog()
                        frmError.Dispose()
                    End Try
                Catch ex As System.Data.SqlServerCe.SqlCeException
                    modMain.wkExceptionModule = Me.GetType.FullName
                    modMain.wkExceptionAction = "insert table timesheet"

                    modMain.wkSQLException = ex
                    Dim frmError As New frm_errorDisplay
                    frmError.ShowDialog()
                    frmError.Dispose()
                End Try


            End If
        End If
    End Sub
    Private Sub dataDuplicateDay()

    End Sub
    ''' <summary>
    ''' Rewrites the entry with fldAutoID = wkAutoID. It returns False without writing when the day
    ''' changed or when the break exceeds the span, and False when the update fails.
    ''' </summary>
    Public Function updatePosition(ByVal wkAutoID As Integer) As Boolean
        ' Update current position except date from

        ' first: check date from

        Dim posNetto As String
        Dim posStdSatz As String        '' Tagessatz
        Dim lclDecimal As Decimal

        Dim fromDate, toDate As Date

        ' Only the calendar day of From must match the stored start. For example, moving an entry
        ' from 09:00 to 14:00 on the same day passes, while moving it to the next day shows the
        ' message and returns False.
        If Not modMain.actPosDateFrom.Date = CDate(dtlV_newTime.Items("DateTimeFrom").Text).Date Then
            msgText = modMain.int_pW_LanguageText.getMessage("msgUpdatePos")
            msgHeader = modMain.int_pW_LanguageText.getMessage("msgUpdatePosHeader")
            MessageBox.Show(msgText, msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            updatePosition = False
        Else
            Try
                fromDate = CDate(Me.dtlV_newTime.Items("DateTimeFrom").Text)
                toDate = CDate(Me.dtlV_newTime.Items("DateTimeTo").Text)
                modMain.wkBreak = TimeSpan.Parse(Me.dtlV_newTime.Items("fldBreak").Text)
                wkDiff = toDate.Subtract(fromDate)
                wkDiff = wkDiff.Subtract(modMain.wkBreak)
                If wkDiff.TotalMinutes < 0 Then
                    msgText = modMain.int_pW_LanguageText.getMessage("msgInsertZero")
                    msgHeader = modMain.int_pW_LanguageText.getMessage("msgInsertDayTimeHeader")
                    MessageBox.Show(msgText, msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    updatePosition = False
                    Exit Function

                End If
                ' The rate written on update is the fixed "0,00" passed through MakeDBMoney, so
                ' the net amount is that rate times the worked hours.
                posStdSatz = frmMain.MakeDBMoney("0,00")
                lclDecimal = CDec(frm_Main.GetLocalMoney(CStr(wkDiff.TotalHours), False))
                posNetto = CStr(CDbl(frm_Main.GetLocalMoney(posStdSatz, False)) * CDbl(lclDecimal))
                posNetto = frmMain.MakeDBMoney(posNetto)
                sSQL = "Update tblTimesheet set "
                sSQL = sSQL & " fldFrom = @fldFrom"
                sSQL = sSQL & ", fldTo = @fldTo"
                sSQL = sSQL & ", fldTimeDiff = @fldTimeDiff"
                sSQL = sSQL & ", fldCustomer = @fldCustomer"
                sSQL = sSQL & ", fldContract = ''"
                sSQL = sSQL & ", fldProject = ''"
                sSQL = sSQL & ", fldWork = @fldWork"
                sSQL = sSQL & ", fldText = @fldText"
                sSQL = sSQL & ", fldStdSatz = @fldStdSatz"
                sSQL = sSQL & ", fldNetto = @fldNetto"
                sSQL = sSQL & ", fldBreak = @fldBreak"
                ' The row is found by fldAutoID alone. Every listed column is rewritten, and
                ' fldContract and fldProject are set to empty strings.
                sSQL = sSQL & " where fldAutoID = @fldAutoID"
                cmdUpdate = New System.Data.SqlServerCe.SqlCeCommand(sSQL, DBaseHandling.conDatabase)
                cmdUpdate.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldFrom", Format(fromDate, "s")))
                cmdUpdate.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldTo", Format(toDate, "s")))
                cmdUpdate.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldTimeDiff", wkDiff.ToString.Substring(0, wkDiff.ToString.Length - 3)))
                cmdUpdate.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldCustomer", Me.dtlV_newTime.Items("Customer").Text))
                cmdUpdate.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldWork", Me.dtlV_newTime.Items("Work").Text))
                cmdUpdate.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldText", Me.dtlV_newTime.Items("description").Text))
                cmdUpdate.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldStdSatz", posStdSatz))
                cmdUpdate.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldNetto", posNetto))
                cmdUpdate.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldBreak", wkBreak.ToString.Substring(0, wkBreak.ToString.Length - 3)))
                cmdUpdate.Parameters.Add(New System.Data.SqlServerCe.SqlCeParameter("@fldAutoID", CStr(wkAutoID)))
                cmdUpdate.ExecuteNonQuery()

                ' Recomputes the day totals for the From date after the row has changed.
                int_pW_Zeit.updateTag(fromDate)
            Catch ex As System.Data.SqlServerCe.SqlCeException
                modMain.wkExceptionModule = Me.GetType.FullName
                modMain.wkExceptionAction = "update tblTimeSheet Position"

                modMain.wkSQLException = ex
                Dim frmError As New frm_errorDisplay
                frmError.ShowDialog()
                frmError.Dispose()
                updatePosition = False
                Exit Function
            End Try
            ' Reached only after both the update and updateTag have finished without a SqlCe
            ' error.
            updatePosition = True
        End If
    End Function


    Private Sub ButtonEx1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Shows the standard-day text that setText stored in modMain.msgStandardDay.
        MessageBox.Show(modMain.msgStandardDay, "", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

    End Sub

    Private Sub dtlV_newTime_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtlV_newTime.ItemChanged
        ' When the description holds exactly one character, it is upper-cased. For example, typing
        ' "m" gives "M", and characters typed later are left as they are.
        If Me.dtlV_newTime.Items("description").Text.Length = 1 Then
            Me.dtlV_newTime.Items("description").Text = Me.dtlV_newTime.Items("description").Text.ToUpper
        End If
    End Sub
End Class
