' Lets the user pick one month from those that have records, then ends the dialog with OK and
' stores the picked text in choosenDate. On load it colours and labels the controls, builds the
' toolbar icons and fills advL_Year with one row per distinct month of fldFrom. The rows come from
' tblDay or tblDayPlan, depending on swtCoreSystem. The undo button ends the dialog with Cancel.
' The help button toggles a help panel, and swHelp, shared with the Closing handler, turns a close
' request made while help is shown into just hiding the panel.
Imports System.Data.Common
Imports System.Data.SqlServerCe
Imports Resco.Controls
Public Class frm_selectYearMonth

    Friend imgLst_Icons As System.Windows.Forms.ImageList

    Dim activePanel As String
    Dim wkKeyText As String
    Dim wkNextKey, idxYear As Integer
    Dim pnlLocation As Point
    ''' <summary>
    ''' True only while the help panel is shown; the Closing handler reads it to decide whether to
    ''' cancel the close.
    ''' </summary>
    Dim swHelp As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frm_selectYearMonth_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        toolBar_Control.Visible = True
        toolBar_Control.Enabled = True
        setColor()
        setText()
        regionalSettings()
        ' setToolbar and the button handler both branch on this value, and only "pnlSelect" has a
        ' branch.
        activePanel = "pnlSelect"
        setToolbar(activePanel)
        Call prepareAdvl()
        Cursor.Current = Cursors.Default
        pnlSelect.Visible = True
        pnlSelect.BringToFront()
        advL_Year.BringToFront()
        advL_Year.Visible = True

    End Sub
    Private Sub setColor()
        BackColor = retBackColor
        pnlSelect.BackColor = retBackColor
        mwLbl_YearMonth.BackColor = retTableHeaderColor
        advL_Year.BackColor = retTableBackColor
        advL_Year.Templates(0).BackColor = retTableBackColor
        advL_Year.Templates(1).BackColor = retTableSelectedColor
        pnlHelp_SelectDate.BackColor = retBackColor
        mwLbl_HelpSelectDate.BackColor = retTableHeaderColor

    End Sub
    Private Sub setText()

        mwLbl_YearMonth.Text = int_pW_LanguageText.getMessage("mwLbl_YearMonth")
        mwLbl_YearMonth.TextAlign = ContentAlignment.TopCenter

        mwLbl_HelpSelectDate.Text = int_pW_LanguageText.getMessage("help")
        mwLbl_HelpSelectDate.TextAlign = ContentAlignment.TopCenter

    End Sub
    Private Sub regionalSettings()

    End Sub
    Private Sub prepareAdvl()

        Call prepareYear()

    End Sub
    Private Sub prepareYear()
        Dim adbCmd As SqlCeCommand
        Dim adbReader As SqlCeDataReader
        Dim idxRows As Integer
        Dim wkMonth As String
        Dim wkRow As Row

        idxRows = 0
        advL_Year.DataRows.Clear()

        Select Case swtCoreSystem

            Case coreSystemType.zeiterfassung

                Try
                    ' Style 20 renders fldFrom as 'yyyy-mm-dd hh:mi:ss', and cutting it to
                    ' nvarchar(7) leaves 'yyyy-mm', so there is one row per month, newest first;
                    ' the count column is never read.
                    adbCmd = New SqlCeCommand("SELECT Count(Convert(nvarchar(7), fldFrom, 20)), Convert(nvarchar(7), fldFrom, 20) FROM tblDay group by Convert(nvarchar(7), fldFrom, 20) order by Convert(nvarchar(7), fldFrom, 20) desc", DBaseHandling.conDatabase)
                    adbReader = adbCmd.ExecuteReader(CommandBehavior.Default)

                    While adbReader.Read()
                        wkRow = New Row(0, 1, 1)
                        ' Appending "-01" gives a full yyyy-mm-dd string that CDate can parse;
                        ' Format then shows the year and the full month name in the current
                        ' culture.
                        wkMonth = adbReader(1) & "-01"
                        wkRow(0) = Format(CDate(wkMonth), "yyyy-MMMM")
                        ' idxRows grows by one per row, so the list keeps the query's descending
                        ' order.
                        advL_Year.DataRows.Insert(idxRows, wkRow)
                        idxRows = idxRows + 1
                    End While

                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            Case coreSystemType.planist

                Try
                    ' Same month query as above, run against tblDayPlan.
                    adbCmd = New SqlCeCommand("SELECT Count(Convert(nvarchar(7), fldFrom, 20)), Convert(nvarchar(7), fldFrom, 20) FROM tblDayPlan group by Convert(nvarchar(7), fldFrom, 20) order by Convert(nvarchar(7), fldFrom, 20) desc", DBaseHandling.conDatabase)
                    adbReader = adbCmd.ExecuteReader(CommandBehavior.Default)

                    While adbReader.Read()
                        wkRow = New Row(0, 1, 1)
                        wkMonth = adbReader(1) & "-01"
                        wkRow(0) = Format(CDate(wkMonth), "yyyy-MMMM")
                        advL_Year.DataRows.Insert(idxRows, wkRow)
                        idxRows = idxRows + 1
                    End While

                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
        End Select

        ' Runs after either branch; if swtCoreSystem matches neither case, or the command failed
        ' before assignment, these stay Nothing and are skipped.
        If adbReader IsNot Nothing Then adbReader.Close()
        If adbCmd IsNot Nothing Then adbCmd.Dispose()

    End Sub
    Private Function GetIcon(ByVal name As String) As Icon
        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        ' The icon must be embedded as "<assembly name>.<name>.ico"; the resource stream is passed
        ' straight to the Icon constructor.
        Return New Icon(assembly.GetManifestResourceStream(assembly.GetName().Name + "." + name + ".ico"))
    End Function
    Private Sub setToolbar(ByVal activePanel)

        Select Case activePanel

            Case "pnlSelect"

                ' A fresh list is built on each call, and icons are added in order, so undo is
                ' image 0 and help2 is image 1; button 1 gets no image.
                imgLst_Icons = New ImageList
                toolBar_Control.ImageList = imgLst_Icons
                imgLst_Icons.Images.Add(GetIcon("undo"))
                toolBar_Control.Buttons(0).ImageIndex = 0

                toolBar_Control.ImageList = imgLst_Icons
                imgLst_Icons.Images.Add(GetIcon("help2"))
                toolBar_Control.Buttons(2).ImageIndex = 1

        End Select

        ' On the desktop the toolbar lies in the form under the panels; it goes on top, at the bottom.
        toolBar_Control.Dock = DockStyle.Bottom
        toolBar_Control.BringToFront()
    End Sub
    Private Sub toolBar_Control_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles toolBar_Control.ButtonClick
        Select Case activePanel

            Case "pnlSelect"
                ' Button 0 cancels and button 2 toggles help; no other index has an action.
                Select Case toolBar_Control.Buttons.IndexOf(e.Button)

                    Case 0
                        Me.DialogResult = Windows.Forms.DialogResult.Cancel

                    Case 2
                        ' Pushed already reflects the toggled state after the click, so pushed
                        ' means the help panel should be opened.
                        If e.Button.Pushed Then
                            swHelp = True
                            pnlHelp_SelectDate.Location = pnlLocation
                            pnlHelp_SelectDate.Visible = True
                            pnlHelp_SelectDate.BringToFront()
                            ' ToolBarButton1 and ToolBarButton2 stay disabled until help is
                            ' dismissed here or in the Closing handler.
                            ToolBarButton1.Enabled = False
                            ToolBarButton2.Enabled = False
                        End If

                        If Not e.Button.Pushed Then
                            pnlHelp_SelectDate.Visible = False
                            ToolBarButton1.Enabled = True
                            ToolBarButton2.Enabled = True
                            swHelp = False
                        End If


                End Select
        End Select
    End Sub

    Private Sub frm_selectYearMonth_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A close request while help is shown, such as from setting DialogResult, is cancelled and
        ' only dismisses the help panel, including un-pushing ToolBarButton3.
        If Not swHelp Then
            pnlSelect.Visible = False
            pnlSelect.Enabled = True

        ElseIf swHelp Then
            swHelp = False
            pnlHelp_SelectDate.Visible = False
            ToolBarButton1.Enabled = True
            ToolBarButton2.Enabled = True
            ToolBarButton3.Pushed = False
            e.Cancel = True
        End If
    End Sub

    Private Sub advL_Year_RowSelect(ByVal sender As Object, ByVal e As Resco.Controls.RowEventArgs) Handles advL_Year.RowSelect
        idxYear = e.RowIndex
        ' choosenDate receives the formatted "yyyy-MMMM" text, so any code reading it must parse
        ' that format.
        choosenDate = e.DataRow(0)
        frmMain.swtInvoiceData = True
        ' Setting DialogResult on a modal form already ends it with OK; Close then raises Closing,
        ' where swHelp is false in the normal case.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
