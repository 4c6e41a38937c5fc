' Shows the stored time settings (planned time, Saturday and Sunday flags, break, sound) in a
' detail view, and writes them back to the settings table when the form closes. On Load,
' initializeForm runs setColor, setText, setToolbar and setScreenData in that order, filling the
' view from the global act* values. The toolbar buttons and the Closing handler share the swtEnd
' field to decide between discarding and saving. When saving, updateSettings updates the single
' row with fldKey 1 and only then copies the edited values back into the globals.
Imports Resco.Controls
Imports System.Data.SqlServerCe
Public Class frm_Settings
    Inherits System.Windows.Forms.Form

    Friend WithEvents tbar_Button1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbar_Button2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbar_Button3 As System.Windows.Forms.ToolBarButton

    ''' <summary>
    ''' Close mode read by frm_Settings_Closing: OK means validate and save, Cancel means close
    ''' without writing anything.
    ''' </summary>
    Private swtEnd As DialogResult

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frm_Settings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        initializeForm()

        ' OK is the default, so any close other than the return button, such as the form's own
        ' close box, also goes through the save path.
        swtEnd = DialogResult.OK
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

#Region "Form Initalizing"
    ''' <summary>
    ''' setToolbar must run before any button click, because the click handler relies on the button
    ''' order it builds.
    ''' </summary>
    Private Sub initializeForm()
        setColor()
        setText()
        setToolbar()
        setScreenData()
    End Sub
#Region "Coloring"
    Private Sub setColor()
        Me.BackColor = retBackColor
        mwLbl_Settings.BackColor = retTableHeaderColor
        dtlvSettingsEdit.BackColor = retBackColor
    End Sub
#End Region
#Region "Language Setting"
    Private Sub setText()
        'Labels, etc.
        Me.Text = int_pW_LanguageText.getMessage("Header")

        mwLbl_Settings.Text = int_pW_LanguageText.getMessage("mwLbl_Settings")
        mwLbl_Settings.TextAlign = ContentAlignment.TopCenter
        '
        'DetailView
        '
        dtlvSettingsEdit.Items.Item("fldPlanzeit").Label = int_pW_LanguageText.getMessage("fldPlanzeit")
        dtlvSettingsEdit.Items.Item("fldSamstag").Label = int_pW_LanguageText.getMessage("fldSamstag")
        dtlvSettingsEdit.Items.Item("fldSonntag").Label = int_pW_LanguageText.getMessage("fldSonntag")
        dtlvSettingsEdit.Items.Item("fldBreak").Label = int_pW_LanguageText.getMessage("fldBreak")
        dtlvSettingsEdit.Items.Item("fldSound").Label = int_pW_LanguageText.getMessage("fldSound")


    End Sub
#End Region
#Region "Setting the Toolbar"
    '*** set the toolbar
    Friend imgLst_Icons As ImageList

    ''' <summary>
    ''' Rebuilds the toolbar from scratch each time the form loads; Buttons.Clear removes any
    ''' designer buttons so that index 0, 1 and 2 are cancel, save and help.
    ''' </summary>
    Sub setToolbar()

        MinimizeBox = False
        '
        imgLst_Icons = New ImageList
        imgLst_Icons.Images.Add(frmMain.GetIcon("cancel"))
        imgLst_Icons.Images.Add(frmMain.GetIcon("check"))
        imgLst_Icons.Images.Add(frmMain.GetIcon("help2"))
        '
        mainToolBar.ImageList = imgLst_Icons
        mainToolBar.Buttons.Clear()
        '
        tbar_Button1 = New System.Windows.Forms.ToolBarButton
        mainToolBar.Buttons.Add(tbar_Button1)
        tbar_Button2 = New System.Windows.Forms.ToolBarButton
        mainToolBar.Buttons.Add(tbar_Button2)
        tbar_Button3 = New System.Windows.Forms.ToolBarButton
        mainToolBar.Buttons.Add(tbar_Button3)
        '
        mainToolBar.Buttons(0).ImageIndex = 0
        mainToolBar.Buttons(1).ImageIndex = 1
        mainToolBar.Buttons(2).ImageIndex = 2
        ' Help is a toggle button, so the click handler has to release it again after the help
        ' dialog closes.
        mainToolBar.Buttons(2).Style = ToolBarButtonStyle.ToggleButton

        ' On the desktop the toolbar lies in the form under the panels; it goes on top, at the bottom.
        mainToolBar.Dock = DockStyle.Bottom
        mainToolBar.BringToFront()
        mainToolBar.Visible = True

    End Sub
#End Region

    ''' <summary>
    ''' Both time fields are shown as HH:mm with a colon whatever the culture; for example, if the
    ''' current time separator is ".", Format gives "08.00" and the Replace turns it into "08:00".
    ''' </summary>
    Public Sub setScreenData()
        dtlvSettingsEdit.Items.Item("fldPlanzeit").Text = _
           Format(CType(actPlanZeit, Date), "HH:mm").Replace(System.Globalization.DateTimeFormatInfo.CurrentInfo.TimeSeparator, ":")
        dtlvSettingsEdit.Items.Item("fldSamstag").Value = actPlanSamstag
        dtlvSettingsEdit.Items.Item("fldSonntag").Value = actPlanSonntag
        dtlvSettingsEdit.Items.Item("fldBreak").Text = _
           Format(CType(actBreak, Date), "HH:mm").Replace(System.Globalization.DateTimeFormatInfo.CurrentInfo.TimeSeparator, ":")
        dtlvSettingsEdit.Items.Item("fldSound").Value = actSound

    End Sub
#End Region
#Region "Toolbaritem Clicked"
    Private Sub mainToolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles mainToolBar.ButtonClick

        ' Buttons are told apart by their position in the collection, so changing the Add order in
        ' setToolbar changes what each button does.
        Select Case mainToolBar.Buttons.IndexOf(e.Button)
            Case 0 'return
                swtEnd = DialogResult.Cancel
                Me.Close()
            Case 1 'save
                swtEnd = DialogResult.OK
                Me.Close()
            Case 2 'Help
                ' The global help selector tells frmHelp which topic to show before it opens
                ' modally.
                swGlobalHelp = swGlobalHelpEnum.Settings
                frmHelp.ShowDialog()
                e.Button.Pushed = False
        End Select
    End Sub
#End Region
#Region "Save Data"
    Private Sub frm_Settings_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Only the OK mode validates and saves; a Cancel close skips straight to turning off the
        ' input panel.
        Select Case swtEnd
            Case DialogResult.OK
                If Me.checkData = True Then
                    Me.updateSettings()
                    If InputPanel1.Enabled Then InputPanel1.Enabled = False
                Else
                    If Not InputPanel1.Enabled Then InputPanel1.Enabled = True
                    ' Cancelling the close keeps the form open, and the input panel stays enabled
                    ' for correction.
                    e.Cancel = True
                End If
        End Select
        'Cancel editing
        If InputPanel1.Enabled AndAlso Not e.Cancel Then InputPanel1.Enabled = False
    End Sub
#Region "Check the saving conditions"
    ''' <summary>
    ''' Returns True unconditionally, so a close in OK mode always proceeds to updateSettings.
    ''' </summary>
    Function checkData() As Boolean
        Return True
    End Function

#End Region
#Region "Save the data"
    ''' <summary>
    ''' Booleans from the detail view are stored as the strings '1' or '0', and the two time texts
    ''' are passed as SQL parameters.
    ''' </summary>
    Function updateSettings()

        Dim sqlCmd As SqlCeCommand
        Dim strCmd As String

        Dim wkSamstag As Integer = 0
        Dim wkSound As Integer
        Dim wkSonntag As Integer = 0
        wkSound = 0

        If dtlvSettingsEdit.Items.Item("fldSamstag").Value = True Then wkSamstag = 1
        If dtlvSettingsEdit.Items.Item("fldSonntag").Value = True Then wkSonntag = 1
        If dtlvSettingsEdit.Items.Item("fldSound").Value = True Then wkSound = 1

        Try
            strCmd = "UPDATE tblSettings "
            strCmd += "set flddefTime = @defTime"
            ' Tax is always written as the money value of "0,00" and fldInvoice as 0, whatever
            ' they held before.
            strCmd += ", fldTax = '" & frmMain.MakeDBMoney("0,00") & "'"
            strCmd += ", fldSaturday = '" & CStr(wkSamstag) & "'"
            strCmd += ", fldSunday = '" & CStr(wkSonntag) & "'"
            strCmd += ", fldBreak = @break"
            strCmd += ", fldSound = '" & CStr(wkSound) & "'"
            strCmd += ", fldInvoice = '" & CStr(0) & "'"
            strCmd = strCmd + " where fldKey = 1"

            sqlCmd = New SqlCeCommand(strCmd, DBaseHandling.conDatabase)
            ' Appending "" turns a Nothing Text into an empty string, so the parameter is never
            ' given Nothing.
            sqlCmd.Parameters.Add(New SqlCeParameter("@defTime", dtlvSettingsEdit.Items.Item("fldPlanzeit").Text & ""))
            sqlCmd.Parameters.Add(New SqlCeParameter("@break", dtlvSettingsEdit.Items.Item("fldBreak").Text & ""))
            sqlCmd.ExecuteNonQuery()

            'Actualize global definitions
            actPlanZeit = dtlvSettingsEdit.Items.Item("fldPlanzeit").Text
            ' The globals change only after ExecuteNonQuery succeeds; on a SQL error they keep
            ' their old values.
            actPlanSamstag = CBool(dtlvSettingsEdit.Items.Item("fldSamstag").Value)
            actPlanSonntag = CBool(dtlvSettingsEdit.Items.Item("fldSonntag").Value)
            actBreak = dtlvSettingsEdit.Items.Item("fldBreak").Text
            actSound = CBool(dtlvSettingsEdit.Items.Item("fldSound").Value)

        Catch SqlExc As SqlCeException
            ' Module, action and exception are stored in globals for frmError to show; the form
            ' still closes afterwards.
            wkExceptionModule = Me.GetType.FullName
            wkExceptionAction = "update tblSettings"
            wkSQLException = SqlExc
            frmError.ShowDialog()
        Finally
            ' sqlCmd is Nothing if the failure happened before the command was created, hence the
            ' check.
            If sqlCmd IsNot Nothing Then sqlCmd.Dispose()
        End Try


    End Function
#End Region
#End Region


End Class
