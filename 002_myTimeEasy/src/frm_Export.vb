''' <summary>
''' Lets the user pick a month and export the work report for it. On load, initializeForm styles the
''' form, sets its texts, hides the export button and builds a two-button toolbar. cmdDate_Click
''' shows the shared month dialog. Only when that dialog returns OK and frmMain.swtInvoiceData is
''' set does it write choosenDate as "yyyy-MM" into the fldDatum item and reveal cmdExport.
''' cmdExport_Click parses year and month back out of that text, so it depends on the date step
''' having run first, and afterwards it returns the form to its empty, hidden state.
''' </summary>
Public Class frm_Export

    Dim swHelp As Boolean

    Dim int_pW_Zeit As New int_pW_Data_Zeit

#Region "Initalisieren"

    Private Sub frm_Export_Load(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load

        initializeForm()

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub initializeForm()

        setColor()
        setText()
        setButtons()
        setToolbar()

        ' The month field starts empty, and cmdExport_Click reads its text, so it stays empty
        ' until cmdDate_Click accepts a month.
        dtlvExport.Items("fldDatum").Text = ""
    End Sub

    Private Sub setColor()

        Me.BackColor = retBackColor

        Me.pnlExport.BackColor = retBackColor
        dtlvExport.BackColor = retBackColor

        Me.mwLbl_Export.BackColor = retTableHeaderColor

        Me.cmdDate.BackColor = retButtonColor
        Me.cmdExport.BackColor = retButtonColor

    End Sub

    Private Sub setText()

        Me.Text = int_pW_LanguageText.getMessage("Header")

        Me.mwLbl_Export.Text = int_pW_LanguageText.getMessage("mwLbl_Export")
        Me.mwLbl_Export.TextAlign = ContentAlignment.TopCenter

    End Sub

    Private Sub setButtons()

        Me.cmdDate.Image = frmMain.imgList24.Images(1)
        Me.cmdDate.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDate.Text = int_pW_LanguageText.getMessage("cmdMonth")
        Me.cmdDate.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter

        Me.cmdExport.Image = frmMain.imgLst_Menu.Images(11)
        Me.cmdExport.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleLeft
        Me.cmdExport.Text = int_pW_LanguageText.getMessage("cmdExport")
        Me.cmdExport.TextAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter

        ' Kept hidden until a month is accepted, because cmdExport_Click takes year and month by
        ' position from the field text.
        Me.cmdExport.Visible = False

    End Sub


    Public Sub setToolbar()

        Me.MinimizeBox = False

        ' A new ImageList is built on every call, and the order of the two adds fixes the indexes:
        ' 0 is the undo icon and 1 is the help icon, used by the ImageIndex settings below.
        imgLst_Icons = New System.Windows.Forms.ImageList
        imgLst_Icons.Images.Add(frmMain.GetIcon("undo"))
        imgLst_Icons.Images.Add(frmMain.GetIcon("help2"))

        Me.mainToolbar.ImageList = imgLst_Icons

        Me.mainToolbar.Buttons.Clear()

        Me.tbar_Button1 = New System.Windows.Forms.ToolBarButton
        Me.mainToolbar.Buttons.Add(tbar_Button1)

        Me.tbar_Button2 = New System.Windows.Forms.ToolBarButton
        Me.mainToolbar.Buttons.Add(tbar_Button2)

        Me.mainToolbar.Buttons(0).ImageIndex = 0
        Me.mainToolbar.Buttons(1).ImageIndex = 1
        ' Help is a toggle button, so mainToolbar_ButtonClick sets Pushed back to False once the
        ' help dialog closes.
        Me.mainToolbar.Buttons(1).Style = ToolBarButtonStyle.ToggleButton

        ' On the desktop the toolbar lies in the form under the panels; it goes on top, at the bottom.
        Me.mainToolbar.Dock = DockStyle.Bottom
        Me.mainToolbar.BringToFront()
        Me.mainToolbar.Visible = True

    End Sub

#End Region

#Region "Events"

    Private Sub cmdDate_Click(ByVal sender As System.Object, _
       ByVal e As System.EventArgs) Handles cmdDate.Click

        swtCoreSystem = coreSystemType.zeiterfassung

        Try
            ' Reuses the shared frmDateSelect instance. If showing it throws, a new
            ' frm_selectYearMonth is created and shown in its place, with the wait cursor on while
            ' it is built.
            frmDateSelect.ShowDialog()
        Catch ex As Exception
            Cursor.Current = Cursors.WaitCursor

            frmDateSelect = New frm_selectYearMonth
            frmDateSelect.ShowDialog()

            Cursor.Current = Cursors.Default
        End Try


        If frmDateSelect.DialogResult = Windows.Forms.DialogResult.OK Then
            dtlvExport.Items("fldDatum").Text = Format(choosenDate, "yyyy-MM")
            Me.cmdExport.Visible = True

            ' Even after OK, the month is dropped unless frmMain.swtInvoiceData is True; this file
            ' only ever sets that flag to False.
            If frmMain.swtInvoiceData = False Then
                dtlvExport.Items("fldDatum").Text = ""
                Me.cmdExport.Visible = False
            End If
        Else
            dtlvExport.Items("fldDatum").Text = ""
            Me.cmdExport.Visible = False
        End If
        ' Cleared after every selection, whatever its outcome, so the next selection must set the
        ' flag again.
        frmMain.swtInvoiceData = False

        swtCoreSystem = coreSystemType.zeiterfassung
    End Sub

    Private Sub cmdExport_Click(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles cmdExport.Click

        Cursor.Current = Cursors.WaitCursor

        ' choosenDate goes through its general date string and back to a Date before the work
        ' header is generated, and this happens before the export runs.
        int_pW_Zeit.generateWorkHeader(CDate(Format(choosenDate, "g")))

        Dim export As New cls_Export(DBaseHandling.conDatabase)

        Cursor.Current = Cursors.Default

        ' Year is characters 0–3 and month is characters 5–6 of the "yyyy-MM" text written by
        ' cmdDate_Click; the success message appears only when Export returns True.
        If export.Export(cls_Export.ExportType.WORKREPORT, _
            CInt(dtlvExport.Items("fldDatum").Text.Substring(0, 4)), _
            CInt(dtlvExport.Items("fldDatum").Text.Substring(5, 2))) Then

            msgText = int_pW_LanguageText.getMessage("msgExportDone")
            msgHeader = int_pW_LanguageText.getMessage("msgExportHeader")
            MessageBox.Show(msgText, msgHeader, _
             MessageBoxButtons.OK, MessageBoxIcon.Information, _
             MessageBoxDefaultButton.Button1)

        End If

        ' Reset whether or not the export succeeded, so a month must be chosen again before the
        ' next export.
        cmdExport.Visible = False
        dtlvExport.Items("fldDatum").Text = ""

    End Sub

    Private Sub mainToolbar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles mainToolbar.ButtonClick
        ' Buttons are identified by their position, which matches the order they were added in
        ' setToolbar.
        Select Case Me.mainToolbar.Buttons.IndexOf(e.Button)
            Case 0 ' Back
                swtCoreSystem = coreSystemType.zeiterfassung
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
            Case 1 ' Help
                swGlobalHelp = modMain.swGlobalHelpEnum.Export
                frmHelp.ShowDialog()
                ' Puts the help context back to Main once the help dialog closes.
                swGlobalHelp = modMain.swGlobalHelpEnum.Main
                e.Button.Pushed = False
        End Select
    End Sub

#End Region


End Class
