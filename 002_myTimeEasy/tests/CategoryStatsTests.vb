Imports System.Data.SqlServerCe
Imports System.Reflection

''' <summary>Customers and work types (Data menu), statistics (Extras menu).</summary>
Public Class CategoryStatsTests

    ''' <summary>Opens row menuRow of the Data menu (0 customers, 1 work types) and answers the list.</summary>
    Private Shared Sub OpenCategories(ByVal menuRow As Integer, ByVal answer As Action(Of frm_CategorysNew))
        ' The answer lambda casts whatever form it is handed to frm_CategorysNew. If the menu row
        ' opens some other dialog, the run fails with an InvalidCastException instead of running
        ' the caller's checks on the wrong form.
        WithDialogs(Sub()
                        ' advL_MenuSys serves more than one menu: the statistics run clicks the
                        ' same cell (0, "txtCell") after sysMenuExtras. The PerformClick on
                        ' sysMenuData must therefore come first, so that the row index means
                        ' customers or work types.
                        frmMain.sysMenuData.PerformClick()
                        frmMain.advL_MenuSys.ClickCell(menuRow, "txtCell")
                    End Sub, Sub(f) answer(CType(f, frm_CategorysNew)))
    End Sub

    ''' <summary>
    ''' WithDialogs for the one dialog that opens from inside an answer: the answering timer is busy
    ''' while an answer runs, and WithDialogs would take the dialogs already open for new ones.
    ''' </summary>
    Private Shared Sub Inner(ByVal act As Action, ByVal answer As Action(Of Form))
        ' Forms already open when act starts are never taken as the new dialog. The snapshot is
        ' copied into its own list, so forms opened later do not join it; this is why the outer
        ' dialog that is still open is left alone.
        Dim open As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim answered As Boolean = False
        ' A WinForms timer ticks on the UI thread through the message loop that the modal dialog
        ' runs. The tick can answer the dialog while act is still blocked inside ShowDialog.
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 40}
        AddHandler timer.Tick, Sub()
                                   ' Only a form that is modal, visible and missing from the
                                   ' snapshot qualifies. While the dialog is not shown yet,
                                   ' FirstOrDefault gives Nothing and the next tick tries again.
                                   Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal AndAlso x.Visible AndAlso Not open.Contains(x))
                                   ' answered is set before answer runs, so ticks that arrive
                                   ' while answer is still working never hand in the same dialog
                                   ' again. Only one dialog is answered per call.
                                   If f IsNot Nothing AndAlso Not answered Then
                                       answered = True
                                       answer(f)
                                   End If
                               End Sub
        timer.Start()
        Try
            ' act returns once the answered dialog has closed. DoEvents then lets the messages
            ' left by the close run before the caller's asserts.
            act()
            Application.DoEvents()
        Finally
            ' Disposing in Finally stops the timer even when act throws. No tick from this call
            ' can then answer a dialog the caller opens later.
            timer.Dispose()
        End Try
        ' If act opened no new modal dialog, answered stays False and the run fails here with this
        ' message.
        Assert.True(answered, "no dialog opened")
    End Sub

    ''' <summary>The list row that shows the name (row 0 is the hidden header row).</summary>
    Private Shared Function RowOf(ByVal c As frm_CategorysNew, ByVal name As String) As Integer
        ' The loop starts at 1 to skip the header row, and column 2 holds the shown name. When no
        ' row matches, the result is -1, which callers pass on to ClickCell or TapCell without a
        ' check.
        For i As Integer = 1 To c.advl_Choice.DataRows.Count - 1
            If CStr(c.advl_Choice.DataRows(i)(2)) = name Then Return i
        Next
        Return -1
    End Function

    ''' <summary>The names the list shows, the default one marked with *.</summary>
    Private Shared Function Names(ByVal c As frm_CategorysNew) As String
        Dim s As New List(Of String)
        For i As Integer = 1 To c.advl_Choice.DataRows.Count - 1
            ' A value of 6 in column 5 is what this helper takes as the default mark and writes as
            ' a trailing "*". For the sample customers this gives "Demo Corp.,Example Inc.,My
            ' Company*,Sample Ltd.".
            s.Add(CStr(c.advl_Choice.DataRows(i)(2)) & If(c.advl_Choice.DataRows(i)(5) = 6, "*", ""))
        Next
        Return String.Join(",", s)
    End Function

    ''' <summary>Taps a cell of a list row by its index: the edit (3) and delete (4) icons have no name.</summary>
    Private Shared Sub TapCell(ByVal c As frm_CategorysNew, ByVal row As Integer, ByVal cell As Integer)
        ' The click point is the centre of the cell in template 2, moved down 21 pixels per row
        ' after row 1. Example: row 3 and a cell with Y 0 and Height 20 give y = 2 * 21 + 0 + 10 =
        ' 52.
        Dim b As Rectangle = c.advl_Choice.Templates(2).CellTemplates(cell).Bounds
        Dim m As New MouseEventArgs(MouseButtons.Left, 1, b.X + b.Width \ 2, (row - 1) * 21 + b.Y + b.Height \ 2, 0)
        ' OnMouseClick is protected on Control, so it is reached through reflection. Invoke
        ' dispatches virtually, so the list's own click handling runs at the computed point
        ' without a real mouse.
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c.advl_Choice, New Object() {m})
        Application.DoEvents()
    End Sub

    ''' <summary>An answer that checks the list's header and taps the name of an entry.</summary>
    Private Shared Function Pick(ByVal header As String, ByVal name As String) As Action(Of Form)
        Return Sub(f)
                   Dim c = CType(f, frm_CategorysNew)
                   ' The header tells which list opened, for example "Customers" or "Work types",
                   ' before the name cell is tapped to pick the entry.
                   Assert.Equal(header, c.mwLbl_ChoiceHeader.Text)
                   c.advl_Choice.ClickCell(RowOf(c, name), "choiceName")
               End Sub
    End Function

    <Fact>
    Public Sub CustomerIsAddedEditedAndDeletedFromTheDataMenu()
        OnUi(Sub()
                 StartFresh()
                 Dim seen As New List(Of String)
                 OpenCategories(0, Sub(c)
                                       ' The whole list is compared as one string, so the check
                                       ' covers the order of the names and the single default mark
                                       ' together.
                                       Assert.Equal("Demo Corp.,Example Inc.,My Company*,Sample Ltd.", Names(c))
                                       Tap(c.cmdChoiceNew)
                                       ' closing with no name is refused (message) and the editor stays
                                       Inner(AddressOf c.Close, Press(DialogResult.OK, seen))
                                       Assert.True(c.pnlInsertChoice.Visible)
                                       c.mwTxtChoiceNewValue.Text = "Zeta GmbH"
                                       c.dtlvCustomerEdit.Items("fldLastName").Text = "Muster"
                                       c.dtlvCustomerEdit.Items("fldArbeit").Value = True
                                       ' the close box saves and returns to the list
                                       c.Close()
                                       Assert.True(c.Visible)
                                       Assert.Equal("Demo Corp.,Example Inc.,My Company*,Sample Ltd.,Zeta GmbH", Names(c))
                                       ' The saved row carries the typed last name and the
                                       ' fldArbeit flag (read back from fldKundenNr), and gets
                                       ' fldKey 5. The next assert shows the key counter in
                                       ' tblKeys standing at 6 afterwards.
                                       Assert.Equal("Muster|True|5", CStr(StartTests.Scalar("select fldLastName || '|' || fldKundenNr || '|' || fldKey from tblKunden where fldCompanyName = 'Zeta GmbH'")))
                                       Assert.Equal(6, CInt(StartTests.Scalar("select fldNext from tblKeys where fldKeyType = 'customer'")))

                                       ' Cell 3 is the edit icon. The editor must come back filled
                                       ' with the saved values before the rename.
                                       TapCell(c, RowOf(c, "Zeta GmbH"), 3)
                                       Assert.Equal("Zeta GmbH", c.mwTxtChoiceNewValue.Text)
                                       Assert.Equal("Muster", c.dtlvCustomerEdit.Items("fldLastName").Text)
                                       Assert.True(CBool(c.dtlvCustomerEdit.Items("fldArbeit").Value))
                                       c.mwTxtChoiceNewValue.Text = "Zeta AG"
                                       c.Close()
                                       Assert.Equal("Demo Corp.,Example Inc.,My Company*,Sample Ltd.,Zeta AG", Names(c))

                                       ' Cell 4 is the delete icon. Its confirmation box opens
                                       ' inside the answer, so Inner answers it and Yes confirms.
                                       Inner(Sub() TapCell(c, RowOf(c, "Zeta AG"), 4), Press(DialogResult.Yes, seen))
                                       Assert.Equal("Demo Corp.,Example Inc.,My Company*,Sample Ltd.", Names(c))
                                       c.Close()
                                       ' Close from the editor saved and went back to the list;
                                       ' Close from the list ends the dialog, which lets
                                       ' OpenCategories return.
                                       Assert.False(c.Visible)
                                   End Sub)
                 Assert.Contains("Please enter a company name.", seen(0))
                 Assert.Contains("Do you really want to delete this entry?", seen(1))
                 ' The count is back at four, so the delete removed the row from tblKunden and not
                 ' only from the list.
                 Assert.Equal(4, CInt(StartTests.Scalar("select count(*) from tblKunden")))
             End Sub)
    End Sub

    <Fact>
    Public Sub TheListsToolbarActsAtOnce_NewOpensTheEditor()
        OnUi(Sub()
                 StartFresh()
                 Dim editorOpened As Boolean
                 OpenCategories(1, Sub(c)
                                       ' Toolbar button 1 opens the editor at once. Button 0 is
                                       ' then tapped twice: first to leave the editor, then to
                                       ' close the list so that the dialog returns.
                                       TapToolbar(c.toolBar_Control, 1)
                                       editorOpened = c.pnlInsertChoice.Visible
                                       TapToolbar(c.toolBar_Control, 0)
                                       TapToolbar(c.toolBar_Control, 0)
                                   End Sub)
                 Assert.True(editorOpened)
             End Sub)
    End Sub

    <Fact>
    Public Sub TheEditorShowsItsToolbar_CancelGoesBackToTheListWithoutSaving()
        OnUi(Sub()
                 StartFresh()
                 OpenCategories(0, Sub(c)
                                       Tap(c.cmdChoiceNew)
                                       Assert.True(c.toolBar_Control.Visible)
                                       ' A point 5 pixels above the bottom edge must hit the
                                       ' toolbar itself. This shows the toolbar lies on top and is
                                       ' not covered by the editor panel.
                                       Assert.Same(c.toolBar_Control, c.GetChildAtPoint(New Point(10, c.ClientSize.Height - 5)))
                                       c.mwTxtChoiceNewValue.Text = "Zeta GmbH"
                                       TapToolbar(c.toolBar_Control, 0)
                                       Assert.False(c.pnlInsertChoice.Visible)
                                       Assert.Equal("Demo Corp.,Example Inc.,My Company*,Sample Ltd.", Names(c))
                                       c.Close()
                                   End Sub)
                 ' Four customers remain, so cancelling discarded the typed name.
                 Assert.Equal(4, CInt(StartTests.Scalar("select count(*) from tblKunden")))
             End Sub)
    End Sub

    <Fact>
    Public Sub TheDefaultEntryIsNotDeleted()
        OnUi(Sub()
                 StartFresh()
                 Dim seen As New List(Of String)
                 OpenCategories(1, Sub(c)
                                       ' On the default row the delete icon shows a refusal
                                       ' answered with OK, not a Yes/No question. The list and the
                                       ' table must stay unchanged.
                                       Inner(Sub() TapCell(c, RowOf(c, "Office work"), 4), Press(DialogResult.OK, seen))
                                       Assert.Equal("Consulting,Development,Office work*,Travel", Names(c))
                                       c.Close()
                                   End Sub)
                 Assert.Contains("The default entry cannot be deleted.", seen(0))
                 Assert.Equal(4, CInt(StartTests.Scalar("select count(*) from tblProjectWork")))
                 Assert.Equal("Office work", StartTests.Scalar("select fldPrjWork from tblProjectWork where fldStandard = 1"))
             End Sub)
    End Sub

    <Fact>
    Public Sub AnotherDefaultLeavesExactlyOne_NewEntriesGetIt_AndTheEntryDialogPicksFromTheList()
        OnUi(Sub()
                 StartFresh()
                 ' in the list: the default icon of a row
                 OpenCategories(0, Sub(c)
                                       ' The "Standard" icon moves the mark: the old default loses
                                       ' it, and exactly one row keeps fldStandard = 1.
                                       c.advl_Choice.ClickCell(RowOf(c, "Sample Ltd."), "Standard")
                                       Assert.Equal("Demo Corp.,Example Inc.,My Company,Sample Ltd.*", Names(c))
                                       c.Close()
                                   End Sub)
                 Assert.Equal(1, CInt(StartTests.Scalar("select count(*) from tblKunden where fldStandard = 1")))
                 Assert.Equal("Sample Ltd.", StartTests.Scalar("select fldCompanyName from tblKunden where fldStandard = 1"))
                 ' in the editor: a new work type marked default, also after the default was opened
                 OpenCategories(1, Sub(c)
                                       TapCell(c, RowOf(c, "Office work"), 3)
                                       ' cmdStandard is disabled while the current default is
                                       ' being edited, and enabled again for a new entry.
                                       Assert.False(c.cmdStandard.Enabled)
                                       TapToolbar(c.toolBar_Control, 0)
                                       Tap(c.cmdChoiceNew)
                                       Assert.True(c.cmdStandard.Enabled)
                                       c.mwTxtChoiceNewValue.Text = "Support"
                                       Tap(c.cmdStandard)
                                       ' The first Close saves Support as the new default and
                                       ' returns to the list. The second Close ends the dialog.
                                       c.Close()
                                       Assert.Equal("Consulting,Development,Office work,Support*,Travel", Names(c))
                                       c.Close()
                                   End Sub)
                 Assert.Equal(1, CInt(StartTests.Scalar("select count(*) from tblProjectWork where fldStandard = 1")))
                 Assert.Equal("Support", StartTests.Scalar("select fldPrjWork from tblProjectWork where fldStandard = 1"))

                 ' a new entry starts with the defaults; its choice buttons open the same list for
                 ' picking, a work type with its rate, invoiced
                 Call New SqlCeCommand("update tblProjectWork set fldStdSatz = 40 where fldPrjWork = 'Travel'", DBaseHandling.conDatabase).ExecuteNonQuery()
                 Dim frmTimeNew As frm_TimesheetNew = Nothing
                 WithDialogs(Sub() Tap(frmMain.cmdNew_Header),
                             Sub(f)
                                 frmTimeNew = CType(f, frm_TimesheetNew)
                                 ' The new-entry form starts with the defaults set just before,
                                 ' Sample Ltd. and Support.
                                 Assert.Equal("Sample Ltd.", frmTimeNew.dtlV_newTime.Items("Customer").Text)
                                 Assert.Equal("Support", frmTimeNew.dtlV_newTime.Items("Work").Text)
                                 ' The choice buttons open the category list as a nested dialog,
                                 ' so Inner answers it with Pick.
                                 Inner(Sub() Tap(frmTimeNew.cmdChoice_customer), Pick("Customers", "Demo Corp."))
                                 Assert.Equal("Demo Corp.", frmTimeNew.dtlV_newTime.Items("Customer").Text)
                                 Inner(Sub() Tap(frmTimeNew.cmdChoice_work), Pick("Work types", "Travel"))
                                 Assert.Equal("Travel", frmTimeNew.dtlV_newTime.Items("Work").Text)
                                 ' After the pick, the module globals choosenBetrag and
                                 ' choosenInvoicable hold the work type's rate and its invoiced
                                 ' flag.
                                 Assert.Equal(40D, CDec(choosenBetrag))
                                 Assert.True(choosenInvoicable)
                                 ' Toolbar button 0 leaves the form without saving, so
                                 ' tblTimeSheet keeps its three sample rows.
                                 TapToolbar(frmTimeNew.toolBar_Control, 0)
                             End Sub)
                 Assert.False(frmTimeNew.Visible)
                 Assert.Equal(3, CInt(StartTests.Scalar("select count(*) from tblTimeSheet")))
             End Sub)
    End Sub

    Private Shared Sub AddEntry(ByVal day As Date, ByVal diff As String, ByVal netto As Decimal, ByVal work As String, ByVal customer As String)
        ' fldFrom and fldTo get the same value. Hours shown by the statistics can then only come
        ' from fldTimeDiff: "01:45" appears as 1.75. The same values are also written as a tblDay
        ' row.
        Dim cmd As New SqlCeCommand("insert into tblTimeSheet (fldFrom, fldTo, fldTimeDiff, fldStdSatz, fldNetto, fldWork, fldCustomer) values (@from, @from, @diff, 50, @netto, @work, @customer)", DBaseHandling.conDatabase)
        cmd.Parameters.Add(New SqlCeParameter("@from", day))
        cmd.Parameters.Add(New SqlCeParameter("@diff", diff))
        cmd.Parameters.Add(New SqlCeParameter("@netto", netto))
        cmd.Parameters.Add(New SqlCeParameter("@work", work))
        cmd.Parameters.Add(New SqlCeParameter("@customer", customer))
        cmd.ExecuteNonQuery()
        cmd = New SqlCeCommand("insert into tblDay (fldFrom, fldTo, fldTimeDiff, fldNetto) values (@from, @from, @diff, @netto)", DBaseHandling.conDatabase)
        cmd.Parameters.Add(New SqlCeParameter("@from", day))
        cmd.Parameters.Add(New SqlCeParameter("@diff", diff))
        cmd.Parameters.Add(New SqlCeParameter("@netto", netto))
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>The list's rows as "customer/work hours netto" (month rows "  date hours netto"), then the footer.</summary>
    Private Shared Function Shown(ByVal s As frm_Stats) As String
        Dim l = s.advL_Statistics
        Dim r As New List(Of String)
        For i As Integer = 0 To l.DataRows.Count - 1
            Dim d = l.DataRows(i)
            ' Template 2 marks an opened month row, which holds the month in column 7, hours in 8
            ' and netto in 6. A summary row holds customer 0, work 1, hours 5 and netto 4.
            If d.CurrentTemplateIndex = 2 Then
                r.Add("  " & CStr(d(7)) & " " & CStr(d(8)) & " " & Format(CDec(d(6)), "0.00"))
            Else
                r.Add(CStr(d(0)) & "/" & CStr(d(1)) & " " & CStr(d(5)) & " " & Format(CDec(d(4)), "0.00"))
            End If
        Next
        ' The total is the constant text of template 4's first cell, not a data row. Example: 4.00
        ' + 2.50 + 18.75 = 25.25.
        r.Add("= " & CStr(l.Templates(4).Item(0).CellSource.ConstantData))
        Return String.Join(vbLf, r)
    End Function

    Private Shared Sub Choose(ByVal s As frm_Stats, ByVal item As String, ByVal text As String)
        s.dtlV_Statistics.Items(item).Text = text
        ' The assert on Value fails if the text matches no entry of the combo, so a filter cannot
        ' silently stay unset.
        Assert.Equal(text, CType(s.dtlV_Statistics.Items(item), Resco.Controls.ItemComboBox).Value)
    End Sub

    <Fact>
    Public Sub StatisticsSumHoursAndNettoPerCustomerAndWorkType_FilteredByYear()
        OnUi(Sub()
                 StartFresh()
                 Dim y As Integer = Date.Today.Year
                 ' Both entries fall in March of last year, so the year filter can separate them
                 ' from the sample data of the current month.
                 AddEntry(New Date(y - 1, 3, 4, 8, 0, 0), "01:45", 87.5D, "Office work", "My Company")
                 AddEntry(New Date(y - 1, 3, 5, 8, 0, 0), "02:30", 125D, "Consulting", "My Company")
                 ' The month number is joined without padding, in the same form the month rows
                 ' show it.
                 Dim cur As String = y & "-" & Date.Today.Month
                 WithDialogs(Sub()
                                 frmMain.sysMenuExtras.PerformClick()
                                 frmMain.advL_MenuSys.ClickCell(0, "txtCell")
                             End Sub,
                             Sub(f)
                                 Dim s = CType(f, frm_Stats)
                                 Tap(s.cmdCreateStats)
                                 ' Office work's 18.75 hours and 937.50 netto are this month's
                                 ' 17.00 and 850.00 plus last year's 1.75 and 87.50.
                                 Assert.Equal("Demo Corp./Consulting 4.00 200.00" & vbLf &
                                              "My Company/Consulting 2.50 125.00" & vbLf &
                                              "My Company/Office work 18.75 937.50" & vbLf & "= 25.25", Shown(s))
                                 ' a tap opens the row's months, newest first; a second tap closes them
                                 s.advL_Statistics.ClickCell(2, "fldCustomer")
                                 Assert.Equal("Demo Corp./Consulting 4.00 200.00" & vbLf &
                                              "My Company/Consulting 2.50 125.00" & vbLf &
                                              "My Company/Office work 18.75 937.50" & vbLf &
                                              "  " & cur & " 17.00 850.00" & vbLf &
                                              "  " & (y - 1) & "-3 1.75 87.50" & vbLf & "= 25.25", Shown(s))
                                 ' A second tap on the same row removes the month rows again,
                                 ' leaving three rows.
                                 s.advL_Statistics.ClickCell(2, "fldCustomer")
                                 Assert.Equal(3, s.advL_Statistics.DataRows.Count)

                                 ' With last year only, just the two added entries remain: 2.50 +
                                 ' 1.75 = 4.25.
                                 Choose(s, "fldDate", CStr(y - 1))
                                 Tap(s.cmdCreateStats)
                                 Assert.Equal("My Company/Consulting 2.50 125.00" & vbLf &
                                              "My Company/Office work 1.75 87.50" & vbLf & "= 4.25", Shown(s))
                                 ' The work filter adds to the year filter and leaves Office
                                 ' work's 1.75.
                                 Choose(s, "fldWork", "Office work")
                                 Tap(s.cmdCreateStats)
                                 Assert.Equal("My Company/Office work 1.75 87.50" & vbLf & "= 1.75", Shown(s))
                                 ' fldWork still holds Office work, so with All years and My
                                 ' Company the result is the all-years figure, 18.75.
                                 Choose(s, "fldDate", "All")
                                 Choose(s, "fldCustomer", "My Company")
                                 Tap(s.cmdCreateStats)
                                 Assert.Equal("My Company/Office work 18.75 937.50" & vbLf & "= 18.75", Shown(s))
                                 ' mainToolBar button 0 closes the statistics dialog, which lets
                                 ' WithDialogs return.
                                 TapToolbar(s.mainToolBar, 0)
                             End Sub)
             End Sub)
    End Sub

End Class
