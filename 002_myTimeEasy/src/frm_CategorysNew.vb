' Lets the user pick, add, edit, delete and mark as default the records of one of two SQL Server
' CE tables: tblKunden when intCategoryIdx is 0 and tblProjectWork when it is 1. prepareChoice
' fills the advl_Choice list from that table. A click on a row's cell either hands the entry back
' through choosenValue (and, for work entries, choosenBetrag and choosenInvoicable) and closes the
' form, or opens the editor panel in insert or edit mode. Saving, from the toolbar or by closing
' the form, runs checkData, then dataInsert (getNextKey plus insert_table) or dataUpdate, then
' resetStandard when the entry is marked default; resetPanelChoice then returns to the reloaded
' list. activePanel and swtActionCategory carry the current screen and mode between the event
' handlers, and the Tag of cmdStandard carries the default flag into the SQL.
Imports System.Data.Common
Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Reflection
Imports Resco.Controls
Imports OpenNETCF.Windows.Forms
Imports Mooseworks

Public Class frm_CategorysNew
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Rebuilt from embedded icons by every setToolbar call, so the toolbar's image indexes always
    ''' refer to the list built for the current panel.
    ''' </summary>
    Friend imgLst_Icons As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Holds "pnlChoice", "pnlInsertChoice" or "pnlOutlook"; the toolbar handler and the Closing
    ''' handler branch on these exact strings, so they must match the literals in setToolbar.
    ''' </summary>
    Dim activePanel As String
    ''' <summary>
    ''' The fldKeyType value ("customer" or "work") that dataInsert sets and getNextKey uses to find
    ''' its counter row in tblKeys.
    ''' </summary>
    Dim wkKeyText As String
    ''' <summary>
    ''' Key for the next inserted row; getNextKey fills it and insert_table writes it into fldKey.
    ''' </summary>
    Dim wkNextKey As Integer
    Dim pnlLocationEdit As Point
    Dim cmdLocationEdit As Point
    ''' <summary>
    ''' Set by the toolbar save button; once True, the Closing handler no longer saves the open
    ''' editor. Nothing in this class sets it back to False.
    ''' </summary>
    Dim swHelp As Boolean
    ''' <summary>
    ''' fldKey of the row opened for editing by a click on cell 3; read by readProject and written
    ''' back by dataUpdate.
    ''' </summary>
    Dim wkEditKey As Integer
    ''' <summary>
    ''' Read by openInsertPanel for the header text, and by the toolbar save and the Closing handler
    ''' to choose between dataInsert and dataUpdate.
    ''' </summary>
    Dim swtActionCategory As Integer '51=Neuanlage, 52=Edit Fremdprojekt

    Private Sub frm_CategorysNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        toolBar_Control.Visible = True
        toolBar_Control.Enabled = True

        ' Template 2 is the one prepareChoice gives every data row; its image cells take their
        ' pictures from frmMain.imgList_advList16, so the numbers stored in those cells are
        ' indexes into that list.
        DirectCast(advl_Choice.Templates(2).CellTemplates(1), ImageCell).ImageList = frmMain.imgList_advList16
        DirectCast(advl_Choice.Templates(2).CellTemplates(3), ImageCell).ImageList = frmMain.imgList_advList16
        DirectCast(advl_Choice.Templates(2).CellTemplates(4), ImageCell).ImageList = frmMain.imgList_advList16
        DirectCast(advl_Choice.Templates(2).CellTemplates(6), ImageCell).ImageList = frmMain.imgList_advList16
        ' The editor's optional part goes below its "optional data" header, the default button on its check box.
        pnlLocationEdit = New Point(0, 76)
        cmdLocationEdit = New Point(95, 88)

        ' Buttons, colours and texts are set up before prepareChoice fills the list; setToolbar
        ' runs only after activePanel is set, because it picks its icons by that value.
        prepareButtons()
        setColor()
        setText()
        regionalSettings()
        prepareChoice()
        activePanel = "pnlChoice"
        setToolbar(activePanel)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub prepareButtons()
        ' Both buttons show an image at the left and text at the right, using pictures from
        ' frmMain.imgList24.
        cmdChoiceNew.Image = frmMain.imgList24.Images(7)
        cmdChoiceNew.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
        cmdChoiceNew.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleRight

        cmdChoiceBack.Image = frmMain.imgList24.Images(8)
        cmdChoiceBack.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
        cmdChoiceBack.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleRight
    End Sub

    Private Sub setColor()
        ' Colours come from shared ret... values, so every panel of this form follows the same
        ' scheme.
        Me.BackColor = retBackColor
        pnlChoice.BackColor = retBackColor
        mwLbl_ChoiceHeader.BackColor = retTableHeaderColor
        advl_Choice.BackColor = retTableBackColor
        cmdChoiceBack.BackColor = retButtonColor
        cmdChoiceNew.BackColor = retButtonColor
        mwTxtChoiceNewValue.BackColor = retButtonColor

        pnlInsertChoice.BackColor = retBackColor
        mwLbl_InsertChoiceData.BackColor = retTableHeaderColor
        mwLbl_OptionalChoiceData.BackColor = retTableHeaderColor

        pnlWork.BackColor = retBackColor
        dtlvWorkEdit.BackColor = retBackColor

        pnlCustomer.BackColor = retBackColor
        dtlvCustomerEdit.BackColor = retBackColor

        cmdStandard.BackColor = retButtonColor

        mwLblb_new.BackColor = retBackColor

    End Sub

    Private Sub setText()
        ' Every caption is looked up by key through int_pW_LanguageText, so a key missing there
        ' shows whatever getMessage returns for it.
        Me.Text = int_pW_LanguageText.getMessage("Header")

        'Panel Optionen

        mwLbl_ChoiceHeader.TextAlign = ContentAlignment.TopCenter
        cmdChoiceBack.Text = int_pW_LanguageText.getMessage("backButton")
        cmdChoiceNew.Text = int_pW_LanguageText.getMessage("newButton")

        ' intCategoryIdx 0 gives customer captions and 1 gives work captions; any other value
        ' keeps the designer texts.
        Select Case intCategoryIdx
            Case 0
                mwLbl_ChoiceHeader.Text = int_pW_LanguageText.getMessage("mwLbl_Choice_Customer")
            Case 1
                mwLbl_ChoiceHeader.Text = int_pW_LanguageText.getMessage("mwLbl_Choice_Work")
        End Select
        mwLblb_new.TextAlign = ContentAlignment.TopRight


        Select Case intCategoryIdx
            Case 0
                mwLbl_InsertChoiceData.Text = int_pW_LanguageText.getMessage("mwLbl_InsertChoiceData_Customer")
                mwLblb_new.Text = int_pW_LanguageText.getMessage("mwLbl_new_Customer")
            Case 1
                mwLbl_InsertChoiceData.Text = int_pW_LanguageText.getMessage("mwLbl_InsertChoiceData_Work")
                mwLblb_new.Text = int_pW_LanguageText.getMessage("mwLbl_new_Work")
        End Select

        mwLbl_InsertChoiceData.TextAlign = ContentAlignment.TopCenter
        mwLbl_OptionalChoiceData.Text = int_pW_LanguageText.getMessage("mwLbl_OptionalChoiceData")
        mwLbl_OptionalChoiceData.TextAlign = ContentAlignment.TopCenter
        dtlvWorkEdit.Items("fldStandard").Label = int_pW_LanguageText.getMessage("fldStandard")
        dtlvCustomerEdit.Items("fldStandard").Label = int_pW_LanguageText.getMessage("fldStandard")
        dtlvCustomerEdit.Items("fldLastName").Label = int_pW_LanguageText.getMessage("fldLastName")
        dtlvCustomerEdit.Items("fldArbeit").Label = int_pW_LanguageText.getMessage("fldWorkTime")

        'deleteMessages
        msgDeleteErrorStd = int_pW_LanguageText.getMessage("msgDeleteErrorStd")

    End Sub

    Private Sub regionalSettings()
    End Sub


    Private Sub cmdChoiceBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdChoiceBack.Click
        ' Closing runs frm_CategorysNew_Closing, which saves first if the editor panel is open and
        ' swHelp is still False.
        Me.Close()
    End Sub

    Private Sub cmdChoiceNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdChoiceNew.Click

        ' Mode 51 makes openInsertPanel start an empty editor and makes the save path call
        ' dataInsert.
        swtActionCategory = 51
        openInsertPanel()

    End Sub

    Private Sub cmdStandard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdStandard.Click
        ' Flips the default flag: Tag 0 shows image 5 and Tag 1 shows image 6. dataUpdate and
        ' insert_table write the Tag into fldStandard, and a Tag of 1 also makes resetStandard
        ' run. Any other Tag value leaves the button unchanged.
        Select Case cmdStandard.Tag
            Case 0
                cmdStandard.Image = imgLst_AdvList16.Images(6)
                cmdStandard.Tag = 1
            Case 1
                cmdStandard.Image = imgLst_AdvList16.Images(5)
                cmdStandard.Tag = 0
        End Select
    End Sub

#Region "prepare Choice"

    ''' <summary>
    ''' Rebuilds advl_Choice from the table picked by intCategoryIdx. Row 0 is a template-0 header
    ''' row, and each record is inserted after it at position counter, so the first record lands at
    ''' 1 and sorting comes from the ORDER BY. Column 0 holds fldKey, column 2 the name, and column
    ''' 5 image 6 for the default record or image 5 for the others. The cell-click handler relies on
    ''' these columns.
    ''' </summary>
    Private Sub prepareChoice()
        Dim readCmd As SqlCeCommand
        Dim DR As SqlCeDataReader
        Dim counter As Integer

        ' Cleared on every reload, so a form closed without picking an entry leaves both values
        ' empty.
        choosenValue = ""
        choosenBetrag = ""

        counter = 0

        advl_Choice.DataRows.Clear()

        Dim listRow As New Resco.Controls.Row(0, 0, 0)

        advl_Choice.DataRows.Insert(0, listRow)

        ' Index 2 is the template whose image cells the Load handler connected to
        ' frmMain.imgList_advList16.
        advlTempIndex = 2
        advlSelTempIndex = 2

        Select Case intCategoryIdx
            Case 0
                Try
                    readCmd = New SqlCeCommand("SELECT * FROM tblKunden order by fldCompanyName asc", DBaseHandling.conDatabase)
                    DR = readCmd.ExecuteReader
                    While DR.Read
                        counter = counter + 1
                        listRow = New Resco.Controls.Row(advlTempIndex, advlSelTempIndex, 8)
                        listRow.Item(0) = DR("fldKey")
                        listRow.Item(2) = DR("fldCompanyName")
                        listRow.Item(6) = 17

                        ' The record marked as default also becomes actCustomerKey and
                        ' actCustomerName; if no record is marked, both keep their earlier values.
                        If DR("fldStandard") = True Then
                            listRow.Item(5) = 6
                            actCustomerKey = DR("fldKey")
                            actCustomerName = DR("fldCompanyName")
                        Else
                            listRow.Item(5) = 5
                        End If

                        advl_Choice.DataRows.Insert(counter, listRow)
                    End While
                    DR.Close()
                Catch exc As SqlCeException
                    ' Read errors are only shown; the rows read before the error stay in the list,
                    ' and Refresh still runs.
                    MessageBox.Show(exc.Message)
                End Try
            Case 1
                Try
                    readCmd = New SqlCeCommand("SELECT * FROM tblProjectWork order by fldPrjWork asc", DBaseHandling.conDatabase)
                    DR = readCmd.ExecuteReader

                    While DR.Read
                        counter = counter + 1
                        ' Work rows have nine cells, one more than customer rows, because columns
                        ' 7 and 8 carry the rate and invoice flag that a pick reads.
                        listRow = New Resco.Controls.Row(advlTempIndex, advlSelTempIndex, 9)
                        listRow.Item(0) = DR("fldKey")
                        listRow.Item(2) = DR("fldPrjWork")
                        listRow.Item(6) = -1
                        ' Column 7 is the rate (none stored reads as 0) and column 8 whether it is invoiced.
                        If Not IsDBNull(DR("fldStdSatz")) Then listRow.Item(7) = DR("fldStdSatz")
                        listRow.Item(8) = DR("fldRechnung")

                        If DR("fldStandard") = True Then
                            listRow.Item(5) = 6
                            ' As with customers, the default work entry refreshes actWorkKey and
                            ' actWorkName on every reload.
                            actWorkKey = DR("fldKey")
                            actWorkName = DR("fldPrjWork")
                            listRow.Item(6) = -1
                        Else
                            listRow.Item(5) = 5
                        End If

                        advl_Choice.DataRows.Insert(counter, listRow)
                    End While
                    DR.Close()
                Catch exc As SqlCeException
                    MessageBox.Show(exc.Message)
                End Try
        End Select
        advl_Choice.Refresh()
    End Sub

    ''' <summary>
    ''' Only clicks on template 1 or 2 rows count, so the template-0 header row does nothing. Cells
    ''' 1 and 2 pick the entry, cell 3 edits it, cell 4 deletes it and cell 5 makes it the default.
    ''' </summary>
    Private Sub advl_Choice_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs) Handles advl_Choice.CellClick

        Dim result As System.Windows.Forms.DialogResult

        Select Case e.DataRow.CurrentTemplateIndex
            Case 1, 2
                Select Case intCategoryIdx
                    Case 0
                        Select Case e.CellIndex
                            Case 1, 2
                                ' Picking is ignored while swCatSenderMain is True, so the form
                                ' then only manages the list.
                                If swCatSenderMain = False Then
                                    choosenValue = e.DataRow(2)
                                    Me.Close()
                                End If

                            Case 3
                                ' Remembers the row's key before openInsertPanel, because
                                ' readProject loads the record by wkEditKey.
                                wkEditKey = e.DataRow(0)
                                swtActionCategory = 52
                                openInsertPanel()

                            Case 4
                                ' Image 5 in column 5 marks a non-default row, which may be
                                ' deleted after confirmation; image 6 marks the default row, which
                                ' is refused with msgDeleteErrorStd.
                                If e.DataRow.Item(5) = 5 Then
                                    result = MessageBox.Show(msgDelMessage, msgDelHeader, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                                    If result = DialogResult.Yes Then
                                        dataDelete(e.DataRow.Item(0))
                                        ' Reloads the list so the deleted row disappears; this
                                        ' runs even if dataDelete reported an error.
                                        prepareChoice()
                                    End If
                                ElseIf e.DataRow.Item(5) = 6 Then
                                    MessageBox.Show(msgDeleteErrorStd, msgDelHeader, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                End If

                            Case 5
                                ' The global default is updated at once, then resetStandard stores
                                ' it and prepareChoice redraws the images.
                                actCustomerKey = e.DataRow(0)
                                actCustomerName = e.DataRow(2)
                                resetStandard(e.DataRow.Item(0))
                                prepareChoice()
                        End Select

                    Case 1

                        Select Case e.CellIndex
                            Case 1, 2
                                If swCatSenderMain = False Then
                                    choosenValue = e.DataRow(2)

                                    ' Column 8 (fldRechnung) decides the amount. Invoiced entries
                                    ' take their rate from column 7, and a rate of 0 falls back to
                                    ' actCustomerStdSatz: for example, rate 0 with a customer rate
                                    ' of 80 gives choosenBetrag 80. Entries that are not invoiced
                                    ' give "0" and choosenInvoicable False.
                                    If e.DataRow(8) = True Then
                                        choosenBetrag = e.DataRow(7)
                                        choosenInvoicable = True

                                        'SCXZ - provisorisch
                                        If CDec(choosenBetrag) = 0 Then
                                            choosenBetrag = actCustomerStdSatz
                                            choosenInvoicable = True
                                        End If

                                    Else
                                        choosenBetrag = "0"
                                        choosenInvoicable = False
                                    End If

                                    Me.Close()
                                End If

                            Case 3
                                wkEditKey = e.DataRow(0)
                                swtActionCategory = 52
                                openInsertPanel()

                            Case 4
                                If e.DataRow.Item(5) = 5 Then
                                    result = MessageBox.Show(msgDelMessage, msgDelHeader, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                                    If result = DialogResult.Yes Then
                                        dataDelete(e.DataRow.Item(0))
                                        prepareChoice()
                                    End If
                                ElseIf e.DataRow.Item(5) = 6 Then
                                    MessageBox.Show(msgDeleteErrorStd, msgDelHeader, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                End If

                            Case 5
                                actWorkKey = e.DataRow(0)
                                actWorkName = e.DataRow(2)
                                resetStandard(e.DataRow.Item(0))
                                prepareChoice()

                        End Select

                End Select


        End Select

    End Sub

    ''' <summary>
    ''' Keeps one default per table: it first sets fldStandard to 0 on every row where it is 1, then
    ''' sets it to 1 on the row with key tmpKey. The order matters, because in the other order the
    ''' first update would also clear the new default. Each step has its own Try, so a failure in
    ''' the first step still lets the second run.
    ''' </summary>
    Public Sub resetStandard(ByVal tmpKey As Object)
        Dim cmdUpdStandard As SqlCeCommand
        Dim OldVal As Integer

        OldVal = 0
        Dim NewVal As Integer
        NewVal = 1

        Select Case intCategoryIdx
            Case 0
                Try
                    cmdUpdStandard = New SqlCeCommand("Update tblKunden set fldStandard = '" & OldVal & "'where fldStandard = '" & NewVal & "'", DBaseHandling.conDatabase)
                    cmdUpdStandard.ExecuteNonQuery()

                Catch exc As Exception
                    MessageBox.Show(exc.Message)
                End Try

                Try
                    cmdUpdStandard = New SqlCeCommand("Update tblKunden set fldStandard = '" & NewVal & "'where fldKey = '" & tmpKey & "'", DBaseHandling.conDatabase)
                    cmdUpdStandard.ExecuteNonQuery()

                Catch exc As Exception
                    MessageBox.Show(exc.Message)
                End Try
            Case 1
                Try
                    cmdUpdStandard = New SqlCeCommand("Update tblProjectWork set fldStandard = '" & OldVal & "'where fldStandard = '" & NewVal & "'", DBaseHandling.conDatabase)
                    cmdUpdStandard.ExecuteNonQuery()

                Catch exc As Exception
                    MessageBox.Show(exc.Message)
                End Try

                Try
                    cmdUpdStandard = New SqlCeCommand("Update tblProjectWork set fldStandard = '" & NewVal & "'where fldKey = '" & tmpKey & "'", DBaseHandling.conDatabase)
                    cmdUpdStandard.ExecuteNonQuery()

                Catch exc As Exception
                    MessageBox.Show(exc.Message)
                End Try
        End Select

    End Sub


    ''' <summary>
    ''' Deletes the row with key tmpKey from the table picked by intCategoryIdx. Errors are shown
    ''' and not passed on, so the caller carries on and reloads the list either way.
    ''' </summary>
    Public Sub dataDelete(ByVal tmpKey As Object)
        Dim cmdDelete As SqlCeCommand

        Select Case intCategoryIdx
            Case 0
                Try
                    cmdDelete = New SqlCeCommand("Delete tblKunden where fldKey = '" & tmpKey & "'", DBaseHandling.conDatabase)
                    cmdDelete.ExecuteNonQuery()
                Catch exc As Exception
                    MessageBox.Show(exc.Message)
                End Try
            Case 1
                Try
                    cmdDelete = New SqlCeCommand("Delete tblProjectWork where fldKey = '" & tmpKey & "'", DBaseHandling.conDatabase)
                    cmdDelete.ExecuteNonQuery()
                Catch exc As Exception
                    MessageBox.Show(exc.Message)
                End Try
        End Select

    End Sub

    ''' <summary>
    ''' Returns False only when checkData rejects the input, which keeps the editor open. A
    ''' SqlCeException is shown but True is still returned, so the caller leaves the editor. The row
    ''' is updated by wkEditKey; the tmpKey argument is not read.
    ''' </summary>
    Public Function dataUpdate(ByVal tmpKey As Object) As Boolean
        Dim sql As String
        Dim cmdAction As SqlCeCommand

        If checkData() = False Then
            Return False
        Else
        End If

        Dim formatedOneStdSatz As String

        ' The customer rate is always written as MakeDBMoney of "0,00", so an edit stores that
        ' value and not a rate typed in by the user.
        formatedOneStdSatz = MakeDBMoney("0,00")

        Select Case intCategoryIdx

            Case 0
                sql = "Update tblKunden set "
                sql = sql & "fldStandard = '" & cmdStandard.Tag & " '"
                sql = sql & ", fldCompanyName = @name"
                sql = sql & ", fldLastName = @lastName"

                sql = sql & ", fldStdSatz = '" & formatedOneStdSatz & "'"

                ' The fldArbeit check box value goes into fldKundenNr as text; readProject turns
                ' it back into a check mark by comparing with "True".
                sql = sql & ", fldKundenNr = '" & dtlvCustomerEdit.Items("fldArbeit").Value & "'"

                sql = sql & " where fldKey = '" & wkEditKey & "'"

            Case 1
                sql = "Update tblProjectWork set "
                sql = sql & "fldStandard = '" & cmdStandard.Tag & " '"
                sql = sql & ", fldPrjWork = @name"
                ' Editing a work entry also writes 0 into fldStdSatz.
                sql = sql & ", fldStdSatz = '" & 0 & " '"
                sql = sql & " where fldKey = '" & wkEditKey & "'"
        End Select

        Try
            cmdAction = New SqlCeCommand(sql, DBaseHandling.conDatabase)
            ' The names are bound as parameters, while the other values are concatenated into the
            ' SQL text above.
            cmdAction.Parameters.Add(New SqlCeParameter("@name", mwTxtChoiceNewValue.Text))
            If intCategoryIdx = 0 Then
                cmdAction.Parameters.Add(New SqlCeParameter("@lastName", dtlvCustomerEdit.Items("fldLastName").Text & ""))
            End If
            cmdAction.ExecuteNonQuery()
        Catch exc As SqlCeException
            MessageBox.Show(exc.Message)
        End Try

        ' A Tag of 1 makes this entry the in-memory default and then, through resetStandard, the
        ' only stored default. readProject disables the button for an entry that is already
        ' default, so editing can mark a default but never clear one.
        If cmdStandard.Tag = 1 Then
            Select Case intCategoryIdx
                Case 0
                    actCustomerKey = wkEditKey
                    actCustomerName = mwTxtChoiceNewValue.Text


                    resetStandard(wkEditKey)
                Case 1
                    actWorkKey = wkEditKey
                    actWorkName = mwTxtChoiceNewValue.Text

                    resetStandard(wkEditKey)
            End Select
        End If
        Return True
    End Function

    ''' <summary>
    ''' Order: validate, pick the tblKeys counter name, take a key with getNextKey, write the row
    ''' with insert_table, then make it the only default if the button is set. insert_table needs
    ''' wkNextKey, so getNextKey must come first.
    ''' </summary>
    Public Function dataInsert() As Boolean
        If checkData() = False Then
            Return False
        Else
        End If

        Select Case intCategoryIdx
            Case 0
                wkKeyText = "customer"
            Case 1
                wkKeyText = "work"
        End Select

        ' wkNextKey is passed ByRef to an Object parameter, so the key read inside is copied back
        ' into the field when the call returns.
        getNextKey(wkNextKey)
        insert_table()
        If cmdStandard.Tag = 1 Then
            resetStandard(wkNextKey)
        End If
        Return True

    End Function

    Sub insert_table()
        ' Checked again here, so the row is not written even when insert_table is called without
        ' dataInsert.
        If checkData() = False Then
            Exit Sub
        Else
        End If

        Dim sql As String
        Dim formatedOneStdSatz As String
        Dim wkOid As Integer
        Dim wkStandard As Integer
        Dim cmdAction As SqlCeCommand

        ' New customer rows always get fldOID 0.
        wkOid = 0

        wkStandard = cmdStandard.Tag

        Select Case intCategoryIdx
            Case 0
                ' Customers format their zero rate with this form's MakeDBMoney, while work
                ' entries use frmMain.MakeDBMoney.
                formatedOneStdSatz = MakeDBMoney("0,00")


                Try
                    sql = "INSERT INTO tblKunden ("
                    sql = sql & "fldKey, fldOID, fldStandard, fldKundenNr, fldStdSatz, fldLastName, fldCompanyName"
                    sql = sql & ") VALUES ('"

                    sql = sql & wkNextKey & "', '"
                    sql = sql & wkOid & "', '"
                    sql = sql & wkStandard & "', '"
                    ' As in dataUpdate, the check box value is stored as text in fldKundenNr.
                    sql = sql & dtlvCustomerEdit.Items("fldArbeit").Value & "', '"
                    sql = sql & formatedOneStdSatz & "', "
                    sql = sql & "@lastName, "
                    sql = sql & "@companyName)"

                    cmdAction = New SqlCeCommand(sql, DBaseHandling.conDatabase)
                    cmdAction.Parameters.Add(New SqlCeParameter("@lastName", dtlvCustomerEdit.Items("fldLastName").Text & ""))
                    cmdAction.Parameters.Add(New SqlCeParameter("@companyName", mwTxtChoiceNewValue.Text))

                    cmdAction.ExecuteNonQuery()
                Catch exc As SqlCeException
                    MessageBox.Show(exc.Message)
                End Try
            Case 1

                formatedOneStdSatz = frmMain.MakeDBMoney("0,00")

                Try
                    sql = "INSERT INTO tblProjectWork ("
                    sql = sql & "fldKey, fldStandard, fldStdSatz, fldPrjWork"
                    sql = sql & ") VALUES ('"
                    sql = sql & wkNextKey & "', '"
                    sql = sql & wkStandard & "', '"
                    sql = sql & formatedOneStdSatz & "', "
                    sql = sql & "@name)"

                    cmdAction = New SqlCeCommand(sql, DBaseHandling.conDatabase)
                    cmdAction.Parameters.Add(New SqlCeParameter("@name", mwTxtChoiceNewValue.Text))
                    cmdAction.ExecuteNonQuery()
                Catch exc As SqlCeException
                    MessageBox.Show(exc.Message)
                End Try

        End Select

    End Sub

    ''' <summary>
    ''' Only the name field is required; an empty name shows the category's message and returns
    ''' False, and every other field may stay empty. An intCategoryIdx other than 0 or 1 always
    ''' passes.
    ''' </summary>
    Public Function checkData() As Boolean

        Dim tmpMsgText As String

        Select Case intCategoryIdx
            Case 0
                If mwTxtChoiceNewValue.Text = "" Then
                    tmpMsgText = int_pW_LanguageText.getMessage("msgKunde")
                    MessageBox.Show(tmpMsgText, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    Return False
                End If

            Case 1
                If mwTxtChoiceNewValue.Text = "" Then
                    tmpMsgText = int_pW_LanguageText.getMessage("msgWork")
                    MessageBox.Show(tmpMsgText, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                    Return False
                End If
        End Select
        Return True

    End Function

    ''' <summary>
    ''' Reads the counter row of tblKeys whose fldKeyType is wkKeyText, takes its second column
    ''' (index 1) as the new key and writes that value plus one back into fldNext. For example, a
    ''' counter of 12 gives the new row key 12 and leaves 13 for the next insert. The read and the
    ''' update run as two separate commands.
    ''' </summary>
    Private Sub getNextKey(ByRef wkNextKey As Object)
        Dim tmpKeyTxt As String
        Dim cmdGetKey As SqlCeCommand
        Dim DR As SqlCeDataReader
        Dim tmpKeyWrite As Integer
        Dim cmdUpdKey As SqlCeCommand

        tmpKeyTxt = "SELECT * FROM tblKeys where fldKeyType = '" & wkKeyText & "'"

        Try
            cmdGetKey = New SqlCeCommand(tmpKeyTxt, DBaseHandling.conDatabase)
            DR = cmdGetKey.ExecuteReader()

            DR.Read()
            wkNextKey = DR.GetInt32(1)

            tmpKeyWrite = wkNextKey + 1
            DR.Close()

        Catch exc As SqlCeException
            MessageBox.Show(exc.Message)
        End Try

        Try
            cmdUpdKey = New SqlCeCommand("Update tblKeys set fldNext = '" & tmpKeyWrite & "'where fldKeyType = '" & wkKeyText & "'", DBaseHandling.conDatabase)
            cmdUpdKey.ExecuteNonQuery()

        Catch exc As SqlCeException
            MessageBox.Show(exc.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the editor over the list. The name field, the detail fields and the default button are
    ''' all cleared first; in edit mode (52) readProject then fills them from the record. Calling
    ''' readProject earlier would let this reset overwrite the loaded values.
    ''' </summary>
    Private Sub openInsertPanel()
        activePanel = "pnlInsertChoice"
        pnlChoice.Enabled = False
        pnlInsertChoice.Enabled = True

        pnlInsertChoice.Location = New Point(0, 0)
        pnlInsertChoice.BringToFront()
        setToolbar(activePanel)

        inputPanel.Enabled = True

        mwTxtChoiceNewValue.Text = ""
        mwTxtChoiceNewValue.Focus()

        ' Mode 51 gives the "new" header; every other mode gives the "update" header.
        If swtActionCategory = 51 Then
            Select Case intCategoryIdx
                Case 0
                    mwLbl_InsertChoiceData.Text = int_pW_LanguageText.getMessage("mwLbl_InsertChoiceData_Customer")
                Case 1
                    mwLbl_InsertChoiceData.Text = int_pW_LanguageText.getMessage("mwLbl_InsertChoiceData_Work")
            End Select
        Else
            Select Case intCategoryIdx
                Case 0
                    mwLbl_InsertChoiceData.Text = int_pW_LanguageText.getMessage("mwLbl_InsertChoiceData_CustomerUpd")
                Case 1
                    mwLbl_InsertChoiceData.Text = int_pW_LanguageText.getMessage("mwLbl_InsertChoiceData_WorkUpd")
            End Select
        End If

        ' readProject disables the button for the default entry; every other entry may be marked.
        cmdStandard.Enabled = True
        Select Case intCategoryIdx
            Case 0
                ' The customer or work detail panel is placed at pnlLocationEdit, below the
                ' optional-data header, so only the panel for the current category is shown.
                pnlCustomer.Location = pnlLocationEdit
                pnlCustomer.Visible = True
                pnlCustomer.BringToFront()

                mwTxtChoiceNewValue.Text = ""
                dtlvCustomerEdit.Items("fldStandard").Text = ""
                dtlvCustomerEdit.Items("fldLastName").Text = ""
                dtlvCustomerEdit.Items("fldArbeit").Value = False
                cmdStandard.Image = imgLst_AdvList16.Images(5)
                cmdStandard.Tag = 0

                If swtActionCategory = 52 Then
                    readProject()
                End If
            Case 1
                pnlWork.Location = pnlLocationEdit
                pnlWork.Visible = True
                pnlWork.BringToFront()

                mwTxtChoiceNewValue.Text = ""
                dtlvWorkEdit.Items("fldStandard").Text = ""

                cmdStandard.Image = imgLst_AdvList16.Images(5)
                cmdStandard.Tag = 0

                If swtActionCategory = 52 Then
                    readProject()
                End If
        End Select
        pnlInsertChoice.Visible = True

        cmdStandard.Visible = True
        ' The default button sits at cmdLocationEdit over the detail panel and is brought to the
        ' front so the panel does not hide it.
        cmdStandard.Location = cmdLocationEdit
        cmdStandard.BringToFront()
    End Sub

    ''' <summary>
    ''' Loads the record with key wkEditKey into the editor. A record that is already the default
    ''' gets image 6, Tag 1 and a disabled button, so its flag cannot be turned off here; a default
    ''' can only move by marking another entry (cell 5). If no row matches, the cleared fields stay
    ''' empty.
    ''' </summary>
    Sub readProject()
        Dim readCmd As SqlCeCommand
        Dim DR As SqlCeDataReader

        Select Case intCategoryIdx
            Case 0
                Try
                    readCmd = New SqlCeCommand("SELECT * FROM tblKunden where fldKey = '" & wkEditKey & "'", DBaseHandling.conDatabase)
                    DR = readCmd.ExecuteReader
                    While DR.Read
                        mwTxtChoiceNewValue.Text = DR("fldCompanyName")
                        If DR("fldStandard") = False Then
                            cmdStandard.Image = imgLst_AdvList16.Images(5)
                            cmdStandard.Tag = 0
                            cmdStandard.BackColor = retButtonColor
                            cmdStandard.Enabled = True
                            cmdStandard.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                        ElseIf DR("fldStandard") = True Then
                            cmdStandard.Image = imgLst_AdvList16.Images(6)
                            cmdStandard.Tag = 1
                            cmdStandard.Enabled = False
                            cmdStandard.DisabledBackColor = retTableBackColor
                            cmdStandard.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
                        End If

                        dtlvCustomerEdit.Items("fldLastName").Text = DR("fldLastName")


                        ' fldKundenNr holds the text "True" or "False" written by dataUpdate and
                        ' insert_table; any other text leaves the box unchecked.
                        If DR("fldKundenNr") = "True" Then
                            dtlvCustomerEdit.Items("fldArbeit").Value = True
                        Else
                            dtlvCustomerEdit.Items("fldArbeit").Value = False
                        End If


                    End While
                    DR.Close()
                Catch exc As SqlCeException
                    MessageBox.Show(exc.Message)
                End Try

            Case 1
                Try
                    readCmd = New SqlCeCommand("SELECT * FROM tblProjectWork where fldKey = '" & wkEditKey & "'", DBaseHandling.conDatabase)
                    DR = readCmd.ExecuteReader
                    While DR.Read
                        mwTxtChoiceNewValue.Text = DR("fldPrjWork")
                        If DR("fldStandard") = False Then
                            cmdStandard.Image = imgLst_AdvList16.Images(5)
                            cmdStandard.Tag = 0
                            cmdStandard.BackColor = retButtonColor
                            cmdStandard.Enabled = True
                            cmdStandard.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
                        ElseIf DR("fldStandard") = True Then
                            cmdStandard.Image = imgLst_AdvList16.Images(6)
                            cmdStandard.Tag = 1
                            cmdStandard.Enabled = False
                            cmdStandard.DisabledBackColor = retTableBackColor
                            cmdStandard.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle

                        End If
                    End While
                    DR.Close()
                Catch exc As SqlCeException
                    MessageBox.Show(exc.Message)
                End Try

        End Select

    End Sub

    ''' <summary>
    ''' Loads an icon embedded in the running assembly under the name assembly name + "." + name +
    ''' ".ico"; for example, "undo" opens "&lt;assembly name&gt;.undo.ico".
    ''' </summary>
    Private Function GetIcon(ByVal name As String) As Icon
        Dim cu As Assembly = Assembly.GetExecutingAssembly()
        Dim IconStream As Stream = cu.GetManifestResourceStream(cu.GetName().Name + "." + name + ".ico")
        Return New Icon(IconStream)
    End Function

    ''' <summary>
    ''' Builds a fresh image list for the given panel and gives button 0, 1 and 2 the images 0, 1
    ''' and 2 in the order they are added. For the editor a fourth icon, "undo", is added at index
    ''' 3; cmdChooseOutlook_Click puts it on button 1, and the "pnlOutlook" branch of the click
    ''' handler sets button 1 back to image 1.
    ''' </summary>
    Private Sub setToolbar(ByVal activePanel)
        Select Case activePanel
            Case "pnlChoice"
                imgLst_Icons = New ImageList
                toolBar_Control.ImageList = imgLst_Icons
                imgLst_Icons.Images.Add(GetIcon("undo"))
                toolBar_Control.Buttons(0).ImageIndex = 0

                toolBar_Control.ImageList = imgLst_Icons
                imgLst_Icons.Images.Add(GetIcon("add2"))
                toolBar_Control.Buttons(1).ImageIndex = 1

                toolBar_Control.ImageList = imgLst_Icons
                imgLst_Icons.Images.Add(GetIcon("help2"))
                toolBar_Control.Buttons(2).ImageIndex = 2


            Case "pnlInsertChoice"
                imgLst_Icons = New ImageList
                toolBar_Control.ImageList = imgLst_Icons
                imgLst_Icons.Images.Add(GetIcon("cancel"))
                toolBar_Control.Buttons(0).ImageIndex = 0


                toolBar_Control.ImageList = imgLst_Icons
                imgLst_Icons.Images.Add(GetIcon("check"))
                toolBar_Control.Buttons(1).ImageIndex = 1

                toolBar_Control.ImageList = imgLst_Icons
                imgLst_Icons.Images.Add(GetIcon("help2"))
                toolBar_Control.Buttons(2).ImageIndex = 2

                imgLst_Icons.Images.Add(GetIcon("undo"))
        End Select
        ' On the desktop the toolbar lies in the form under the panels; it goes on top, at the bottom.
        toolBar_Control.Dock = DockStyle.Bottom
        toolBar_Control.BringToFront()
    End Sub

    ''' <summary>
    ''' Branches first on activePanel and then on the button's position. On the list: close, new
    ''' entry, help. In the editor: cancel, save, help. In the Outlook state: nothing, back to the
    ''' editor, help.
    ''' </summary>
    Private Sub toolBar_Control_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles toolBar_Control.ButtonClick
        Select Case activePanel
            Case "pnlChoice"
                Select Case toolBar_Control.Buttons.IndexOf(e.Button)
                    Case 0
                        pnlInsertChoice.Visible = False
                        pnlChoice.Enabled = True
                        ' Closing from the list does not save, because the Closing handler saves
                        ' only while the editor is active.
                        Me.Close()
                    Case 1
                        swtActionCategory = 51
                        openInsertPanel()

                    Case 2
                        swGlobalHelp = swGlobalHelpEnum.CategoryView
                        inputPanel.Enabled = False
                        ' Help is shown modally and the input panel is disabled while it is open;
                        ' swGlobalHelp tells frmHelp which page to show.
                        frmHelp.ShowDialog()
                        e.Button.Pushed = False
                End Select


            Case "pnlInsertChoice"
                Select Case toolBar_Control.Buttons.IndexOf(e.Button)
                    Case 0
                        resetPanelChoice()

                    Case 1
                        ' Set before saving, so a later close of the form skips the Closing
                        ' handler's own save.
                        swHelp = True

                        ' Mode 51 inserts and mode 52 updates. The editor stays open when the save
                        ' returns False, which happens only when checkData fails.
                        If swtActionCategory = 51 Then
                            If dataInsert() = True Then
                                resetPanelChoice()
                            End If
                        ElseIf swtActionCategory = 52 Then
                            If dataUpdate(wkEditKey) = True Then
                                resetPanelChoice()
                            End If
                        End If

                    Case 2
                        swGlobalHelp = swGlobalHelpEnum.CategoryEdit
                        inputPanel.Enabled = False
                        frmHelp.ShowDialog()
                        e.Button.Pushed = False
                        ' After help, the input panel is enabled again for the editor, and
                        ' swGlobalHelp goes back to the list's page.
                        inputPanel.Enabled = True

                        swGlobalHelp = swGlobalHelpEnum.CategoryView
                        ToolBarButton1.Visible = True
                End Select


            Case "pnlOutlook"
                Select Case toolBar_Control.Buttons.IndexOf(e.Button)
                    Case 0
                    Case 1
                        ' Returns from the Outlook state to the editor and puts the save image
                        ' (index 1) back on button 1 in place of index 3.
                        activePanel = "pnlInsertChoice"
                        ToolBarButton1.Visible = True
                        inputPanel.Enabled = True
                        toolBar_Control.Buttons(1).ImageIndex = 1
                    Case 2
                        swGlobalHelp = swGlobalHelpEnum.Outlook
                        inputPanel.Enabled = False
                        frmHelp.ShowDialog()
                        e.Button.Pushed = False

                        swGlobalHelp = swGlobalHelpEnum.CategoryView
                End Select
        End Select
    End Sub


    ''' <summary>
    ''' Leaves the editor: it hides the default button, the editor and both detail panels, enables
    ''' the list again, rebuilds the list toolbar and reloads the rows so inserts, edits and default
    ''' changes show at once.
    ''' </summary>
    Private Sub resetPanelChoice()

        cmdStandard.Visible = False

        pnlInsertChoice.Visible = False
        pnlChoice.Enabled = True
        inputPanel.Enabled = False

        pnlWork.Visible = False
        pnlCustomer.Visible = False

        activePanel = "pnlChoice"

        setToolbar(activePanel)
        prepareChoice()
    End Sub
#End Region

    ''' <summary>
    ''' Closing the form while the editor is open saves it like the toolbar save button, but always
    ''' cancels the close. On success the list is shown again; on failed validation the editor
    ''' stays. The form only really closes from the list, or once swHelp is True.
    ''' </summary>
    Private Sub frm_CategorysNew_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If swHelp = True Then
        Else
            If activePanel = "pnlInsertChoice" Then
                If swtActionCategory = 51 Then
                    If dataInsert() = True Then
                        pnlInsertChoice.Visible = False
                        pnlChoice.Enabled = True
                        inputPanel.Enabled = False
                        activePanel = "pnlChoice"
                        setToolbar(activePanel)
                        pnlChoice.BringToFront()
                        prepareChoice()
                        e.Cancel = True
                    Else
                        e.Cancel = True
                    End If
                ElseIf swtActionCategory = 52 Then
                    If dataUpdate(wkEditKey) = True Then
                        pnlInsertChoice.Visible = False
                        pnlChoice.Enabled = True
                        inputPanel.Enabled = False
                        activePanel = "pnlChoice"
                        setToolbar(activePanel)
                        pnlChoice.BringToFront()
                        prepareChoice()
                        e.Cancel = True
                    Else
                        e.Cancel = True
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies column 8, if not empty, into the name and column 0 into the last name, then switches
    ''' to the editor state with the customer header.
    ''' </summary>
    Private Sub AdvancedList1_CellClick(ByVal sender As Object, ByVal e As Resco.Controls.CellEventArgs)
        If e.DataRow(8) <> "" Then
            mwTxtChoiceNewValue.Text = e.DataRow(8)
        End If
        dtlvCustomerEdit.Items("fldLastName").Text = e.DataRow(0)
        ToolBarButton1.Visible = True
        ToolBarButton2.Enabled = True

        activePanel = "pnlInsertChoice"
        mwLbl_InsertChoiceData.Text = int_pW_LanguageText.getMessage("mwLbl_InsertChoiceData_Customer")
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Switches to the "pnlOutlook" state: it hides ToolBarButton1 and puts icon 3 on button 1,
    ''' which the click handler's "pnlOutlook" branch later undoes.
    ''' </summary>
    Private Sub cmdChooseOutlook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        inputPanel.Enabled = False

        ToolBarButton1.Visible = False
        toolBar_Control.Buttons(1).ImageIndex = 3

        activePanel = "pnlOutlook"
        mwLbl_InsertChoiceData.Text = int_pW_LanguageText.getMessage("mwLbl_Choice_Outlook")
    End Sub


#Region "Tools"
    ''' <summary>
    ''' Formats the value with "General Number" and then replaces each intDecimal separator with a
    ''' point; for example, 12,5 becomes 12.5 when intDecimal is a comma. The result goes straight
    ''' into the SQL text as fldStdSatz.
    ''' </summary>
    Public Function MakeDBMoney(ByVal Value As String) As String
        Dim OfficialMoney As String

        OfficialMoney = Format$(Value, "General Number")
        OfficialMoney = OfficialMoney.Replace(intDecimal, ".")

        Return OfficialMoney
    End Function

    ''' <summary>
    ''' The reverse of MakeDBMoney: points become intDecimal, an empty string becomes 0, and the
    ''' result is formatted as "Currency" or "Standard" depending on IncludeCurrencySymbol.
    ''' </summary>
    Public Function GetLocalMoney(ByVal Value As String, ByVal IncludeCurrencySymbol As Boolean) As String
        Value = Value.Replace(".", intDecimal)

        If Value = "" Then
            Value = 0
        End If

        If IncludeCurrencySymbol = True Then
            Value = Format(Value, "Currency")
        Else
            Value = Format(Value, "Standard")
        End If

        GetLocalMoney = Value
    End Function
#End Region

    Private Sub mwTxtChoiceNewValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mwTxtChoiceNewValue.TextChanged
        ' Only the first typed character is made upper case. Replacing Text moves the caret, so
        ' SelectionStart = 1 puts it back after the letter; later characters are left as typed.
        If Me.mwTxtChoiceNewValue.TextLength = 1 Then
            Me.mwTxtChoiceNewValue.Text = Me.mwTxtChoiceNewValue.Text.ToUpper
            Me.mwTxtChoiceNewValue.SelectionStart = 1
        End If
    End Sub

    Private Sub dtlvCustomerEdit_ItemChanged(ByVal sender As System.Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtlvCustomerEdit.ItemChanged
        ' Does the same first-letter capitalisation for the last name item whenever an item of the
        ' customer editor changes.
        If Me.dtlvCustomerEdit.Items("fldLastName").Text.Length = 1 Then
            Me.dtlvCustomerEdit.Items("fldLastName").Text = Me.dtlvCustomerEdit.Items("fldLastName").Text.ToUpper
        End If
    End Sub
End Class
