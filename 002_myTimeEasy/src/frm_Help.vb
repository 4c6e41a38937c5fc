' Shows context-sensitive help as a list of rows, each built from a text entry looked up by key.
' On load the form first colors itself, aligns its header label and builds a one-button toolbar;
' only then does it fill the list, so rows are added to a list whose template is already styled.
' The set of keys is chosen by the shared value swGlobalHelp (and, for category editing,
' intCategoryIdx), which other screens set before opening this form. Pressing the single toolbar
' button closes the form, and closing always resets swGlobalHelp to Main, so each caller must set
' it again before the next opening.
Partial Public Class frm_Help

    ''' <summary>
    ''' InitializeComponent must run before any other code touches the designer-created controls
    ''' (mainToolBar, advl_Help, mwLbl_Help, pnlHelp), which the Load handler uses.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Declared WithEvents, but setToolbar replaces tbar_Button1 with a new instance on each call
    ''' and adds it as toolbar index 0, which is the index the click handler checks.
    ''' </summary>
    Friend WithEvents tbar_Button1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbar_Button2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbar_Button3 As System.Windows.Forms.ToolBarButton

#Region "Variables"
    ''' <summary>
    ''' Replaced by a fresh ImageList on every setToolbar call and holds the toolbar icon at index
    ''' 0.
    ''' </summary>
    Friend imgLst_Icons As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Created in setHelp and used there as the source of every help string, looked up by key.
    ''' </summary>
    Dim int_pW_HelpText As int_pW_LanguageText
#End Region

#Region "Form"

    ''' <summary>
    ''' Shows the wait cursor while the form is styled and the help list is filled, then restores
    ''' the default cursor.
    ''' </summary>
    Private Sub frm_Help_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Must come before setHelp so the list colors and toolbar exist before rows are added.
        initializeForm()
        setHelp()

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs the styling steps in a fixed order: colors, label alignment, then the toolbar, which
    ''' also brings itself to the front after the panels are laid out.
    ''' </summary>
    Private Sub initializeForm()
        setColor()
        setText()
        setToolbar()

    End Sub

#Region "Color"

    ''' <summary>
    ''' The header label uses the table header color while form, panel, list and the list's first
    ''' row template share the background color, so help rows blend into the form.
    ''' </summary>
    Private Sub setColor()
        Me.BackColor = retBackColor
        Me.mwLbl_Help.BackColor = retTableHeaderColor
        Me.advl_Help.BackColor = retBackColor
        Me.advl_Help.Templates(0).BackColor = retBackColor
        Me.pnlHelp.BackColor = retBackColor
    End Sub
#End Region


#Region "Text"

    ''' <summary>
    ''' Only the alignment is set here; the label's text is filled from the help resource in
    ''' setHelp.
    ''' </summary>
    Private Sub setText()
        Me.mwLbl_Help.TextAlign = ContentAlignment.TopCenter

    End Sub

#End Region


#End Region

#Region "GUI"
#Region "ToolBar"
    ''' <summary>
    ''' Clears the toolbar's buttons before adding one, so calling this again leaves exactly one
    ''' button instead of stacking duplicates.
    ''' </summary>
    Public Sub setToolbar()
        Me.MinimizeBox = False

        Me.imgLst_Icons = New System.Windows.Forms.ImageList
        ' The icon becomes image 0 of the new list, which is the ImageIndex assigned to the button
        ' below.
        Me.imgLst_Icons.Images.Add(frmMain.GetIcon("help2"))

        Me.mainToolBar.ImageList = Me.imgLst_Icons

        ' Clearing guarantees the new button lands at index 0, the only index the click handler
        ' reacts to.
        Me.mainToolBar.Buttons.Clear()

        Me.tbar_Button1 = New System.Windows.Forms.ToolBarButton
        Me.mainToolBar.Buttons.Add(Me.tbar_Button1)
        Me.mainToolBar.Buttons(0).ImageIndex = 0
        ' A pushed toggle button stays drawn as pressed while help is open; pressing it is handled
        ' as a request to close.
        Me.mainToolBar.Buttons(0).Style = ToolBarButtonStyle.ToggleButton
        Me.mainToolBar.Buttons(0).Pushed = True

        Me.mainToolBar.Visible = True

        ' On the desktop the toolbar lies in the form under the panels; it goes on top, at the bottom.
        Me.mainToolBar.Dock = DockStyle.Bottom
        Me.mainToolBar.BringToFront()
    End Sub

    ''' <summary>
    ''' Finds the clicked button's position in the toolbar's collection and acts only on index 0;
    ''' any other index, or -1 for a button not in the collection, does nothing.
    ''' </summary>
    Private Sub mainToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles mainToolBar.ButtonClick

        Dim index As Integer = Me.mainToolBar.Buttons.IndexOf(e.Button)

        Select Case index
            Case 0
                ' Closing raises the Closing event, which resets swGlobalHelp to Main.
                Me.Close()
        End Select

    End Sub
#End Region
#End Region


#Region "Help"
    ''' <summary>
    ''' Loads the help text source, sets the title from key "help", then picks a key array by
    ''' swGlobalHelp and turns each key into one list row. Every branch repeats the same steps:
    ''' clear existing rows, attach frmMain.imgList_advList16 to the first cell template, then for
    ''' each key split its message on "|" and place part 0 in cell 0 and part 1 in cell 1. If
    ''' swGlobalHelp matches no case, the list is left exactly as it was.
    ''' </summary>
    Private Sub setHelp()
        ' A new text source is built on every call, so each opening reads the help entries afresh.
        int_pW_HelpText = New int_pW_LanguageText("myTimeEasy", int_pW_LanguageText.FileType.HELP)

        mwLbl_Help.Text = int_pW_HelpText.getMessage("help")

        Dim helpArray() As String

        ' swGlobalHelp is shared state set by the calling screen; the order of keys in each array
        ' is the order of rows on screen.
        Select Case swGlobalHelp
            Case swGlobalHelpEnum.FirstRun
                ' Six keys for the first-run screen, shown top to bottom in this order.
                helpArray = New String() {"help_FirstRun", _
                                                "help_FirstRunT1", _
                                                "help_FirstRunT3", _
                                                "help_FirstRunT4", _
                                                "help_FirstRunT5", _
                                                "help_FirstRunT6"}


                ' Clearing first keeps rows from an earlier fill from remaining alongside the new
                ' ones.
                advl_Help.DataRows.Clear()
                ' Cell 0 of the template is an image cell, so it needs an image list before rows
                ' are added; the cast would fail if the first cell template were of another type.
                CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                For Each HT As String In helpArray

                    With advl_Help
                        ' Each key gets its own new row, added to the list once both cells are
                        ' set.
                        Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                        ' Each message is expected as two parts joined by "|"; for example
                        ' "2|Opens the day view" gives helpText(0) = "2" and helpText(1) = "Opens
                        ' the day view".
                        Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                        ' A failure when assigning part 0 to the image cell is caught and ignored,
                        ' so the row is still added with its text.
                        Try
                            helpRow(0) = helpText(0)
                        Catch ex As Exception

                        End Try

                        ' Unlike cell 0, this assignment is not guarded: the message must contain
                        ' at least one "|" so that index 1 exists. Anything after a second "|" is
                        ' dropped, e.g. "a|b|c" puts "b" in cell 1.
                        helpRow(1) = helpText(1)
                        ' Rows are appended in key order, so the list mirrors the array's order.
                        .DataRows.Add(helpRow)
                    End With
                Next

            ' Twelve keys for the main screen; the same row-building steps as the first-run branch
            ' follow.
            Case swGlobalHelpEnum.Main
                helpArray = New String() {"help_calender_down", _
                                                "help_calender", _
                                                "help_calender_up", _
                                                "help_zeit", _
                                                "help_plan", _
                                                "help_open_advl", _
                                                "help_close_advl", _
                                                "help_new", _
                                                "help_edit", _
                                                "help_delete", _
                                                "help_duplicate", _
                                                "help_duplicateStd"}



                advl_Help.DataRows.Clear()
                CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                For Each HT As String In helpArray

                    With advl_Help
                        Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                        Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                        Try
                            helpRow(0) = helpText(0)
                        Catch ex As Exception

                        End Try

                        helpRow(1) = helpText(1)
                        .DataRows.Add(helpRow)
                    End With
                Next

            ' Eight keys for the settings screen; help_ok, help_cancel and help_help are shared
            ' keys that several screens reuse, so their text is the same everywhere.
            Case swGlobalHelpEnum.Settings
                helpArray = New String() {"help_settings_StdZeit", _
                                                "help_settings_Samstag", _
                                                "help_settings_Sonntag", _
                                                "help_settings_Break", _
                                                "help_settings_Sound", _
                                                "help_ok", _
                                                "help_cancel", _
                                                "help_help"}

                advl_Help.DataRows.Clear()
                CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                For Each HT As String In helpArray

                    With advl_Help
                        Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                        Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                        Try
                            helpRow(0) = helpText(0)
                        Catch ex As Exception

                        End Try

                        helpRow(1) = helpText(1)
                        .DataRows.Add(helpRow)
                    End With
                Next

            ' Seven keys for the statistics screen, ending with the shared back and help entries.
            Case swGlobalHelpEnum.Statistik
                helpArray = New String() {"help_Statistik", _
                                                "help_Statistik_Customer", _
                                                "help_Statistik_Project", _
                                                "help_Statistik_Date", _
                                                "help_Statistik_Create", _
                                                "help_back", _
                                                "help_help"}

                advl_Help.DataRows.Clear()
                CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                For Each HT As String In helpArray

                    With advl_Help
                        Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                        Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                        Try
                            helpRow(0) = helpText(0)
                        Catch ex As Exception

                        End Try

                        helpRow(1) = helpText(1)
                        .DataRows.Add(helpRow)
                    End With
                Next

            ' Five keys for the export screen.
            Case swGlobalHelpEnum.Export
                helpArray = New String() {"help_expData_Area", _
                                                "help_expData_Date", _
                                                "help_expData_Export", _
                                                "help_back", _
                                                "help_help"}

                advl_Help.DataRows.Clear()
                CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                For Each HT As String In helpArray

                    With advl_Help
                        Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                        Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                        Try
                            helpRow(0) = helpText(0)
                        Catch ex As Exception

                        End Try

                        helpRow(1) = helpText(1)
                        .DataRows.Add(helpRow)
                    End With
                Next

            ' Seven keys for the save screen.
            Case swGlobalHelpEnum.Save
                helpArray = New String() {"help_save_Action", _
                                                "help_save_Path", _
                                                "help_save_Filename", _
                                                "help_save_File", _
                                                "help_ok", _
                                                "help_back", _
                                                "help_help"}

                advl_Help.DataRows.Clear()
                CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                For Each HT As String In helpArray

                    With advl_Help
                        Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                        Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                        Try
                            helpRow(0) = helpText(0)
                        Catch ex As Exception

                        End Try

                        helpRow(1) = helpText(1)
                        .DataRows.Add(helpRow)
                    End With
                Next

            ' Five keys for the info screen; the first two keys start with a capital "H", unlike
            ' most others, and are passed to getMessage exactly as written.
            Case swGlobalHelpEnum.Info
                helpArray = New String() {"Help_LicenceKey", _
                                                "Help_InfoVersion", _
                                                "help_ok", _
                                                "help_cancel", _
                                                "help_help"}

                advl_Help.DataRows.Clear()
                CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                For Each HT As String In helpArray

                    With advl_Help
                        Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                        Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                        Try
                            helpRow(0) = helpText(0)
                        Catch ex As Exception

                        End Try

                        helpRow(1) = helpText(1)
                        .DataRows.Add(helpRow)
                    End With
                Next

            ' Four keys for the registry screen, sharing Help_InfoVersion with the info screen.
            Case swGlobalHelpEnum.Registry
                helpArray = New String() {"Help_InfoVersion", _
                                                "help_ok", _
                                                "help_back", _
                                                "help_help"}

                advl_Help.DataRows.Clear()
                CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                For Each HT As String In helpArray

                    With advl_Help
                        Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                        Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                        Try
                            helpRow(0) = helpText(0)
                        Catch ex As Exception

                        End Try

                        helpRow(1) = helpText(1)
                        .DataRows.Add(helpRow)
                    End With
                Next

            ' Eight keys for editing a plan.
            Case swGlobalHelpEnum.PlanEdit
                helpArray = New String() {"help_plan_edit_jahr", _
                                                "help_plan_edit_monat", _
                                                "help_plan_edit_Zeit", _
                                                "help_plan_edit_Samstag", _
                                                "help_plan_edit_Sonntag", _
                                                "help_ok", _
                                                "help_cancel", _
                                                "help_help"}

                advl_Help.DataRows.Clear()
                CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                For Each HT As String In helpArray

                    With advl_Help
                        Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                        Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                        Try
                            helpRow(0) = helpText(0)
                        Catch ex As Exception

                        End Try

                        helpRow(1) = helpText(1)
                        .DataRows.Add(helpRow)
                    End With
                Next

            ' Seven keys for the category list, which start with the shared back entry rather than
            ' ending with it.
            Case swGlobalHelpEnum.CategoryView
                helpArray = New String() {"help_back", _
                                                "help_new_simple", _
                                                "help_choose", _
                                                "help_stdoff", _
                                                "help_stdon", _
                                                "help_edit", _
                                                "help_delete"}

                advl_Help.DataRows.Clear()
                CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                For Each HT As String In helpArray

                    With advl_Help
                        Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                        Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                        Try
                            helpRow(0) = helpText(0)
                        Catch ex As Exception

                        End Try

                        helpRow(1) = helpText(1)
                        .DataRows.Add(helpRow)
                    End With
                Next

            ' Category editing depends on a second shared value, intCategoryIdx: 0 gives eight
            ' keys, 1 gives six. Any other value matches neither inner case, so the list is not
            ' cleared or filled.
            Case swGlobalHelpEnum.CategoryEdit

                Select Case intCategoryIdx
                    Case 0
                        ' Index 0 adds company, name and work entries around the shared
                        ' stdoff/stdon keys.
                        helpArray = New String() {"help_cat_cust_company", _
                                                        "help_stdoff", _
                                                        "help_stdon", _
                                                        "help_cat_cust_nname", _
                                                        "help_cat_cust_work", _
                                                        "help_ok", _
                                                        "help_cancel", _
                                                        "help_help"}

                        advl_Help.DataRows.Clear()
                        CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                        For Each HT As String In helpArray

                            With advl_Help
                                Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                                Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                                Try
                                    helpRow(0) = helpText(0)
                                Catch ex As Exception

                                End Try

                                helpRow(1) = helpText(1)
                                .DataRows.Add(helpRow)
                            End With
                        Next

                    Case 1
                        ' Index 1 shows only the name entry plus the shared keys.
                        helpArray = New String() {"help_cat_work_name", _
                                                        "help_stdoff", _
                                                        "help_stdon", _
                                                        "help_ok", _
                                                        "help_cancel", _
                                                        "help_help"}

                        advl_Help.DataRows.Clear()
                        CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                        For Each HT As String In helpArray

                            With advl_Help
                                Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                                Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                                Try
                                    helpRow(0) = helpText(0)
                                Catch ex As Exception

                                End Try

                                helpRow(1) = helpText(1)
                                .DataRows.Add(helpRow)
                            End With
                        Next

                End Select

            ' Eight keys for entering a new time record.
            Case swGlobalHelpEnum.NewTime
                helpArray = New String() {"help_newPos_TimeFrom", _
                                                "help_newPos_TimeTo", _
                                                "help_newPos_Customer", _
                                                "help_newPos_Work", _
                                                "help_newPos_Info", _
                                                "help_ok", _
                                                "help_cancel", _
                                                "help_help"}


                advl_Help.DataRows.Clear()
                CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                For Each HT As String In helpArray

                    With advl_Help
                        Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                        Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                        Try
                            helpRow(0) = helpText(0)
                        Catch ex As Exception

                        End Try

                        helpRow(1) = helpText(1)
                        .DataRows.Add(helpRow)
                    End With
                Next

            ' Five keys for the duplicate-entry screen.
            Case swGlobalHelpEnum.DupEntry
                helpArray = New String() {"help_DupEntry_From", _
                                                "help_DupEntry_To", _
                                                "help_ok", _
                                                "help_cancel", _
                                                "help_help"}

                advl_Help.DataRows.Clear()
                CType(advl_Help.Templates(0).CellTemplates(0), Resco.Controls.ImageCell).ImageList = frmMain.imgList_advList16
                For Each HT As String In helpArray

                    With advl_Help
                        Dim helpRow As New Resco.Controls.Row(0, 0, 2)
                        Dim helpText As String() = int_pW_HelpText.getMessage(HT).Split("|"c)
                        Try
                            helpRow(0) = helpText(0)
                        Catch ex As Exception

                        End Try

                        helpRow(1) = helpText(1)
                        .DataRows.Add(helpRow)
                    End With
                Next

        End Select

    End Sub

    Private Sub pnlHelp_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlHelp.GotFocus

    End Sub
#End Region

    ''' <summary>
    ''' Runs on every close, whether started by the toolbar button or otherwise, so the next opening
    ''' shows main-screen help unless the caller sets swGlobalHelp first.
    ''' </summary>
    Private Sub frm_Help_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        swGlobalHelp = swGlobalHelpEnum.Main
    End Sub

End Class
