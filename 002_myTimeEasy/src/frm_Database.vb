' Lets the user back up, restore or compact the application's SQL Server CE database file from one
' dialog. Load fills the action combo and proposes a date-stamped file name. Changing the action
' or location in detView_ItemChanged refills the location list (GetPaths with FindStorageCards)
' and the list of restorable files (fileSearch), and shows or hides the matching fields. The
' toolbar only sets DialogResult; the actual work runs in the Closing handler, which calls Save
' unless the result is Cancel and keeps the form open when Save fails. Save closes the shared
' DBaseHandling.conDatabase around each operation that touches the live database file and reopens
' it afterwards.
Imports System.IO
Imports System.Data.SqlServerCe

Public Class frm_Database
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Friend WithEvents tbar_Button1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbar_Button2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbar_Button3 As System.Windows.Forms.ToolBarButton
    Friend imgLst_Icons As ImageList

    Private Backup As Boolean = False

    Private Sub frm_Database_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set form design
        Me.pnlHeader.BackColor = retBackColor
        Me.pnlControl.BackColor = retBackColor
        Me.detView.BackColor = retBackColor

        'Set language dependent items
        Me.detView.Items("cbxAction").Label = int_pW_LanguageText.getMessage("lbl_DBAction")
        Me.detView.Items("cbxLocation").Label = int_pW_LanguageText.getMessage("lbl_DBLocation")
        Me.detView.Items("cbxFiles").Label = int_pW_LanguageText.getMessage("lbl_DBChooseFile")
        Me.detView.Items("txtFileName").Label = int_pW_LanguageText.getMessage("lbl_DBFilename")

        'compile sugesstion for new filename
        Dim strFilename As String = CStr(Date.Now.Year)
        strFilename += Date.Now.Month.ToString.PadLeft(2, "0"c)
        strFilename += Date.Now.Day.ToString.PadLeft(2, "0"c)
        Me.detView.Items("txtFileName").Text = "myTeasy_" & strFilename

        'Set header
        Me.lblHeader.Text = int_pW_LanguageText.getMessage("lbl_Backup") & " / " & int_pW_LanguageText.getMessage("lbl_Restore")
        Me.lblHeader.TextAlign = ContentAlignment.TopCenter

        'fill combo backup combo
        Dim strTemp As String
        ' The order of these three entries fixes the SelectedIndex meanings used throughout: 0 is
        ' backup, 1 is restore and 2 is clean. Save and detView_ItemChanged test these numbers, so
        ' reordering the entries would break both.
        Dim itemcbx As Resco.Controls.ItemComboBox = CType(detView.Items("cbxAction"), Resco.Controls.ItemComboBox)
        With itemcbx
            .Clear()
            strTemp = int_pW_LanguageText.getMessage("lbl_Backup")
            .Add(strTemp)
            strTemp = int_pW_LanguageText.getMessage("lbl_Restore")
            .Add(strTemp)
            strTemp = int_pW_LanguageText.getMessage("lbl_CleanDB")
            .Add(strTemp)
            .SelectedIndex = 0
        End With

        Cursor.Current = Cursors.Default

        setToolbar()

    End Sub

    ''' <summary>
    ''' Entry order matters here. Index 0 is the personal folder path. Index 1 is only a label for
    ''' the program directory and not a real path, so Save and fileSearch substitute AppPath() for
    ''' it. Indexes 2 and up are paths from FindStorageCards and are used as shown.
    ''' </summary>
    Private Sub GetPaths()

        Dim StrTemp As String

        'fill combo backup combo
        Dim itemcbx As Resco.Controls.ItemComboBox = CType(detView.Items("cbxLocation"), Resco.Controls.ItemComboBox)
        With itemcbx
            .Clear()
            ' "\My Documents" on the device; the home folder under Mono
            StrTemp = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            .Add(StrTemp)
            StrTemp = "\" & int_pW_LanguageText.getMessage("lbl_ProgramDirectory")
            .Add(StrTemp)
        End With

        Dim strCard As String = ""
        For Each strCard In FindStorageCards()
            itemcbx.Add(strCard)
        Next

    End Sub

    ''' <summary>
    ''' Returns the full paths of root-level entries whose attributes include both Directory and
    ''' Temporary. When there are none, it returns a zero-length array.
    ''' </summary>
    Public Function FindStorageCards() As String()
        'Find possible accessible mediums
        'cf: http://msdn.microsoft.com/coding4fun/devices/smartdevice/article/1966409
        Dim dirRoot As New DirectoryInfo("\")
        Dim lstCards As New ArrayList
        Dim attrCard As FileAttributes = FileAttributes.Directory Or FileAttributes.Temporary

        ' Get the infos into an array
        For Each fsi As FileSystemInfo In dirRoot.GetFileSystemInfos()
            ' Verify that the filesystem is valid to be accessible
            If Not (fsi.Attributes And attrCard) <> attrCard Then
                lstCards.Add(fsi.FullName)
            End If
        Next

        ' With no matches intUpper is -1 and strCards(-1) declares an empty array, so the copy
        ' loop does not run.
        Dim intUpper As Integer = lstCards.Count - 1
        Dim strCards(intUpper) As String
        Dim i As Integer
        For i = 0 To intUpper
            strCards(i) = CStr(lstCards(i))
        Next

        Return strCards

    End Function

    ''' <summary>
    ''' Every close that leaves DialogResult other than Cancel runs Save. On failure, e.Cancel keeps
    ''' the dialog open so the user can change the choices and try again.
    ''' </summary>
    Private Sub frm_Database_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If SIP.Enabled Then
            SIP.Enabled = False
        End If

        If Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then
            Cursor.Current = Cursors.WaitCursor
            If Save() Then
                msgText = int_pW_LanguageText.getMessage("msgDBDone")
                msgHeader = int_pW_LanguageText.getMessage("msgDBHeader")
                MessageBox.Show(msgText, msgHeader, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ' Sets OK explicitly, so the caller sees success however the close was started.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                e.Cancel = True
            End If

            Cursor.Current = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Images are added in the same order as the buttons, and each button's ImageIndex equals its
    ''' position. This puts the cancel, check and help icons on buttons 0, 1 and 2, the positions
    ''' mainToolbar_ButtonClick dispatches on. Clearing the buttons first keeps repeated calls from
    ''' adding duplicates.
    ''' </summary>
    Public Sub setToolbar()

        '-- first setup toolbar images to use
        MinimizeBox = False
        imgLst_Icons = New ImageList()
        imgLst_Icons.Images.Add(frmMain.GetIcon("cancel"))
        imgLst_Icons.Images.Add(frmMain.GetIcon("check"))
        imgLst_Icons.Images.Add(frmMain.GetIcon("help2"))

        '-- add image list to toolbar
        mainToolBar.ImageList = imgLst_Icons

        '-- before adding buttons, always clear buttons from toolbar
        mainToolBar.Buttons.Clear()

        '-- next add buttons we want on toolbar
        tbar_Button1 = New ToolBarButton()
        mainToolBar.Buttons.Add(tbar_Button1)
        tbar_Button2 = New ToolBarButton()
        mainToolBar.Buttons.Add(tbar_Button2)
        tbar_Button3 = New ToolBarButton()
        mainToolBar.Buttons.Add(tbar_Button3)

        '-- set image list index for each toolbar button
        mainToolBar.Buttons(0).ImageIndex = 0
        mainToolBar.Buttons(1).ImageIndex = 1
        mainToolBar.Buttons(2).ImageIndex = 2

        ' The toggle style keeps the help button pressed while help is open; the click handler
        ' resets Pushed after the dialog returns.
        mainToolBar.Buttons(2).Style = ToolBarButtonStyle.ToggleButton

        'Show toolbar
        ' On the desktop the toolbar lies in the form under the panels; it goes on top, at the bottom.
        mainToolBar.Dock = DockStyle.Bottom
        mainToolBar.BringToFront()
        mainToolBar.Visible = True

    End Sub

    ''' <summary>
    ''' Dispatches on button position. Setting DialogResult on a modal form closes it, which runs
    ''' frm_Database_Closing: Cancel skips Save and OK triggers it.
    ''' </summary>
    Private Sub mainToolbar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles mainToolBar.ButtonClick
        Select Case mainToolBar.Buttons.IndexOf(e.Button)
            Case 0
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Case 1
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Case 2
                ' The help context is switched to Save only for the modal ShowDialog call and set
                ' back to Main once it returns.
                swGlobalHelp = swGlobalHelpEnum.Save
                frmHelp.ShowDialog()
                swGlobalHelp = swGlobalHelpEnum.Main
                e.Button.Pushed = False
        End Select
    End Sub

    Private Sub detView_ItemChanged(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles detView.ItemChanged

        If e.Name = "cbxAction" Then

            'Select Backup  
            If CType(e.item, Resco.Controls.ItemComboBox).SelectedIndex = 0 Then
                'Fill location combo
                GetPaths()

                Me.detView.Items("cbxFiles").Visible = False
                Me.detView.Items("txtFileName").Visible = True
                Me.detView.Items("cbxLocation").Visible = True

                'Select restore
            ElseIf CType(e.item, Resco.Controls.ItemComboBox).SelectedIndex = 1 Then
                GetPaths()

                Me.detView.Items("cbxLocation").Visible = True
                Me.detView.Items("cbxFiles").Visible = True
                Me.detView.Items("txtFileName").Visible = False

            Else
                Me.detView.Items("cbxLocation").Visible = False
                Me.detView.Items("cbxFiles").Visible = False
                Me.detView.Items("txtFileName").Visible = False
            End If

            ' Resets the location to the first entry after every action change, so Save and
            ' fileSearch never use an index left over from the previous mode. In clean mode the
            ' combo is hidden but still reset.
            CType(Me.detView.Items("cbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 0
        ElseIf e.Name = "cbxLocation" Then
            'Select Restore
            If CType(Me.detView.Items("cbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = 1 Then
                fileSearch()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Branches on the action index and returns True only when the chosen operation completed.
    ''' False makes the Closing handler cancel the close.
    ''' </summary>
    Private Function Save() As Boolean

        'Saving Data for main machine
        If CType(Me.detView.Items("cbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = 0 Then

            Try
                If Me.detView.Items("txtFileName").Text = "" Then
                    Dim strText As String = int_pW_LanguageText.getMessage("msgErr_Saving") & Me.detView.Items("txtFileName").Label
                    Dim strCap As String = int_pW_LanguageText.getMessage("msgCapt_Error")
                    MessageBox.Show(strText, strCap, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Return False
                End If

                ' Example: location index 0 holding "\My Documents" with name "myTeasy_X" gives
                ' "\My Documents\myTeasy_X.sdf". Index 1 gives AppPath() & "\myTeasy_X.sdf".
                Dim strBackupFile As String
                If CType(Me.detView.Items("cbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 1 Then
                    strBackupFile = AppPath() & "\"
                Else
                    strBackupFile = Me.detView.Items("cbxLocation").Text & "\"
                End If
                strBackupFile &= Me.detView.Items("txtFileName").Text & ".sdf"
                Dim strDBFile As String = AppPath() & "\db_myTimeEasy.sdf"

                If System.IO.File.Exists(strBackupFile) Then
                    If MessageBox.Show(int_pW_LanguageText.getMessage("msgQ_FileExists"), int_pW_LanguageText.getMessage("msgCapt_Error"), MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        ' The connection is closed so the database file is not held open while it
                        ' is copied. It is reopened at once so the rest of the program keeps a
                        ' working connection.
                        DBaseHandling.conDatabase.Close()
                        File.Copy(strDBFile, strBackupFile, True)
                        DBaseHandling.conDatabase.Open()
                    Else
                        ' Declining to overwrite returns False without a message, and the dialog
                        ' stays open.
                        Return False
                    End If
                Else
                    DBaseHandling.conDatabase.Close()
                    File.Copy(strDBFile, strBackupFile, True)
                    DBaseHandling.conDatabase.Open()
                End If
                ' Compacts the new copy, not the live database, which is why the connection is
                ' already open again. A failure here returns False even though the copy already
                ' exists.
                If CleanDB(strBackupFile, "emiTym") = False Then
                    Return False
                End If

                Return True
            Catch ex As Exception
                ' Reopens only when the exception left the connection closed, so the program is
                ' not left without one.
                If DBaseHandling.conDatabase.State = ConnectionState.Closed Then DBaseHandling.conDatabase.Open()
                MessageBox.Show(int_pW_LanguageText.getMessage("msgErr_MakeBackup"), int_pW_LanguageText.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Return False
            End Try
        ElseIf CType(Me.detView.Items("cbxAction"), Resco.Controls.ItemComboBox).SelectedIndex = 1 Then 'Saving Data for hand set
            Try

                If Me.detView.Items("cbxFiles").Text = "" Then
                    Dim strText As String = int_pW_LanguageText.getMessage("msgErr_Saving") & Me.detView.Items("cbxFiles").Label
                    Dim strCap As String = int_pW_LanguageText.getMessage("msgCapt_Error")
                    MessageBox.Show(strText, strCap, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Return False
                End If

                Dim strBackupFile As String
                If CType(Me.detView.Items("cbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 1 Then
                    strBackupFile = AppPath() & "\"
                Else
                    strBackupFile = Me.detView.Items("cbxLocation").Text & "\"
                End If
                ' cbxFiles holds bare file names that already end in .sdf, so no extension is
                ' appended here, unlike in the backup branch.
                strBackupFile &= Me.detView.Items("cbxFiles").Text
                Dim strDBFile As String = AppPath() & "\db_myTimeEasy.sdf"

                DBaseHandling.conDatabase.Close()
                ' The current database is copied aside as "_temp" and deleted only after the
                ' restore copy succeeds. If copying the backup throws, control goes to Catch and
                ' the _temp file stays beside the database.
                File.Copy(strDBFile, strDBFile & "_temp", True)
                File.Copy(strBackupFile, strDBFile, True)
                File.Delete(strDBFile & "_temp")
                DBaseHandling.conDatabase.Open()

                Return True
            Catch ex As Exception
                If DBaseHandling.conDatabase.State = ConnectionState.Closed Then DBaseHandling.conDatabase.Open()
                MessageBox.Show(int_pW_LanguageText.getMessage("msgErr_RestoreBackup"), int_pW_LanguageText.getMessage("msgCapt_Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Return False
            End Try
        Else
            'Clean database only
            Dim strDBFile As String = AppPath() & "\db_myTimeEasy.sdf"
            DBaseHandling.conDatabase.Close()
            If CleanDB(strDBFile, "emiTym") = True Then
                DBaseHandling.conDatabase.Open()
                Return True
            Else
                DBaseHandling.conDatabase.Open()
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Lists the *.sdf files in the chosen location by bare name. The list is cleared first, so an
    ''' error shown by the Catch leaves it empty or partly filled.
    ''' </summary>
    Private Sub fileSearch()

        'Fill comboFiles with backup files
        Try
            Dim itemcbx As Resco.Controls.ItemComboBox = CType(Me.detView.Items("cbxFiles"), Resco.Controls.ItemComboBox)
            itemcbx.Clear()

            Dim dirInfo As DirectoryInfo
            ' Location index 1 is the program-directory label, so it maps to AppPath() here, as in
            ' Save.
            If CType(Me.detView.Items("cbxLocation"), Resco.Controls.ItemComboBox).SelectedIndex = 1 Then
                dirInfo = New DirectoryInfo(AppPath())
            Else
                dirInfo = New DirectoryInfo(CStr(Me.detView.Items("cbxLocation").Value))
            End If
            Dim files() As FileInfo
            files = dirInfo.GetFiles("*.sdf")
            Dim intCount As Integer = files.GetUpperBound(0)
            ' Bare names, as FileInfo.ToString gives them on the device (Mono gives full paths).
            For intLoop As Integer = 0 To intCount
                ' The live database is hidden only when listing the program directory itself,
                ' matched by exact string equality of dirInfo.FullName and AppPath(). This keeps
                ' restore from offering the live file as its own source.
                If dirInfo.FullName = AppPath() Then
                    If files(intLoop).Name = "db_myTimeEasy.sdf" Then
                        Continue For
                    Else
                        itemcbx.Add(files(intLoop).Name)
                    End If
                Else
                    itemcbx.Add(files(intLoop).Name)
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Compacts the file at strFilePath into strFilePath &amp; ".tmp" with the same password,
    ''' deletes the original and renames the compacted copy back. For example, "db_myTimeEasy.sdf"
    ''' becomes "db_myTimeEasy.sdf.tmp" and then takes the original name again. The Using block
    ''' disposes the engine before Delete runs. Only SqlCeException is caught, so errors from Delete
    ''' or Move reach the caller.
    ''' </summary>
    Public Function CleanDB(ByVal strFilePath As String, ByVal strPass As String) As Boolean

        Try
            Using objSQLCE As New SqlCeEngine("Data Source = " & strFilePath & "; password = " & strPass)
                objSQLCE.Compact("Data Source=" & strFilePath & ".tmp;password=" & strPass)
            End Using
            File.Delete(strFilePath)
            File.Move(strFilePath & ".tmp", strFilePath)

            Return True
        Catch ex As SqlCeException
            ' A SqlCeException with an empty message is not shown, but the method still returns
            ' False.
            If ex.Message <> "" Then
                MessageBox.Show(ex.Message)
            End If
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Setting OK closes the dialog, so the Closing handler runs Save for whatever action is
    ''' selected.
    ''' </summary>
    Private Sub cmdExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'save data
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub detView_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles detView.ItemGotFocus
    End Sub
End Class
