' Shows the program's info screen: license state, owner name, assembly version with the current
' culture, and a toolbar whose buttons depend on whether a license is registered. Load colours the
' panels, fills the license labels from License, then calls setToolbar to build the buttons. A
' toolbar button that confirms or cancels sets DialogResult, and the Closing handler then acts on
' it. On any close other than Cancel, a typed license key is registered, and an invalid key keeps
' the form open. Help is shown modally while the shared swGlobalHelp value is briefly switched to
' another context.
Imports cylaRia.dev.License

Partial Public Class frm_Info
    Inherits System.Windows.Forms.Form
    Public Sub New()
        MyBase.New()
        '
        ' Erforderlich für die Unterstützung des Windows Form-Designers.
        '
        InitializeComponent()
    End Sub

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Colours are applied in code at load, and the logo is recomputed against the panel colour it
    ''' sits on, so it has to run after pnlInfo gets its colour.
    ''' </summary>
    Private Sub frm_Info_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'Panels colorieren
        Me.pnlInfo.BackColor = retBackColor
        Me.HR_Info.BackColor = retMenuColor

        'Bildschirm licencekey hintergrund
        Me.dtvLicenseKey.BackColor = retBackColor

        'pctbxLogo
        Me.pbxLogo.Image = FakeTransparency(Me.pbxLogo.Image, Me.pnlInfo.BackColor)

        ' A registered license hides the key entry and moves the owner label up; an unregistered
        ' one shows the key entry and places the owner label lower, below it.
        If License.REGISTERED Then
            'Lizeninformation setzen
            Me.lblOwnerName.Location = New System.Drawing.Point(8, 24)

            Me.lblLicenseInfo.Text = int_pW_LanguageText.getMessage("lbl_Registered")
            Me.lblOwnerName.ForeColor = Color.Black
            Me.lblOwnerName.Text = License.OWNER_NAME
            Me.lblLicenseKey.Visible = False
            Me.dtvLicenseKey.Visible = False
        Else
            'Lizeninformation setzen
            Me.lblOwnerName.Location = New System.Drawing.Point(8, 59)

            Me.lblLicenseKey.Visible = True
            Me.dtvLicenseKey.Visible = True
            Me.lblLicenseInfo.Text = int_pW_LanguageText.getMessage("lbl_FillLicense")
            ' An empty owner name is shown as a red hint text instead of a blank label.
            If License.OWNER_NAME = "" Then
                Me.lblOwnerName.ForeColor = Color.Red
                Me.lblOwnerName.Text = int_pW_LanguageText.getMessage("msg_NoOwnerName")
            Else
                Me.lblOwnerName.ForeColor = Color.Black
                Me.lblOwnerName.Text = License.OWNER_NAME
            End If
            Me.lblLicenseKey.Text = int_pW_LanguageText.getMessage("lbl_LicenseKey")
        End If

        'Versionsnummer in lblVersNr einsetzen
        Dim strFullName As String = System.Reflection.Assembly.GetExecutingAssembly().FullName
        Dim ar() As String = strFullName.Split(","c)
        Me.lblVersNr.Text = ar(1) & " " & Globalization.CultureInfo.CurrentCulture.ToString

        'Toolbar anzeigen
        setToolbar()

        'Cursor default setzen.
        Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' sipMain is enabled whenever a key item gets focus, and both close paths in frm_Info_Closing
    ''' disable it again.
    ''' </summary>
    Private Sub dtvLicenseKey_ItemGotFocus(ByVal sender As Object, ByVal e As Resco.Controls.ItemEventArgs) Handles dtvLicenseKey.ItemGotFocus
        If Me.sipMain.Enabled = False Then
            Me.sipMain.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A Cancel result closes without any check; any other result tries to register the typed key.
    ''' </summary>
    Private Sub frm_Info_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            'Lizenznummer prüfen, wenn was drinnen steht..
            If Not dtvLicenseKey.Items("dtvtxtLicenseKey").Text = "" Then
                ' The current registration is removed before the new key is tried, so only the
                ' result of Register decides what happens next.
                License.UnRegister()
                If License.Register(dtvLicenseKey.Items("dtvtxtLicenseKey").Text) = False Then
                    'Wenn sie ungültig ist, abbrechen
                    System.Windows.Forms.MessageBox.Show(int_pW_LanguageText.getMessage("msgErr_WrongLicense"), int_pW_LanguageText.getMessage("msgCapt_Error"), Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation, Windows.Forms.MessageBoxDefaultButton.Button1)
                    ' Cancelling the close keeps the dialog open, and the whole key is selected so
                    ' the user can type over it directly.
                    e.Cancel = True
                    Me.pnlInfo.BringToFront()
                    Me.dtvLicenseKey.Items("dtvtxtLicenseKey").SetFocus()
                    CType(Me.dtvLicenseKey.Items("dtvtxtLicenseKey"), Resco.Controls.ItemTextBox).SelectionStart = 0
                    CType(Me.dtvLicenseKey.Items("dtvtxtLicenseKey"), Resco.Controls.ItemTextBox).SelectionLength = Me.dtvLicenseKey.Items("dtvtxtLicenseKey").Text.Length
                Else
                    If Me.sipMain.Enabled = True Then Me.sipMain.Enabled = False
                End If
            Else
                ' With no key entered, the result becomes Cancel so the caller does not take the
                ' close as a confirmation.
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
            End If
            Windows.Forms.Cursor.Current = Cursors.Default
        Else
            If Me.sipMain.Enabled = True Then Me.sipMain.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The button indices must match the order setToolbar adds them: registered 0 = back, 1 = help;
    ''' unregistered 0 = cancel, 1 = confirm, 2 = help.
    ''' </summary>
    Private Sub tbarMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles mainToolBar.ButtonClick
        If License.REGISTERED Then
            Select Case mainToolBar.Buttons.IndexOf(e.Button)
                Case 0
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Case 1
                    ' ShowDialog blocks, so the help form reads the Info context and Main is
                    ' restored only after it closes; Pushed is reset because the help button is a
                    ' toggle button.
                    swGlobalHelp = swGlobalHelpEnum.Info
                    frmHelp.ShowDialog()
                    swGlobalHelp = swGlobalHelpEnum.Main
                    e.Button.Pushed = False
            End Select
        Else
            Select Case mainToolBar.Buttons.IndexOf(e.Button)
                Case 0
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Case 1
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                Case 2
                    swGlobalHelp = swGlobalHelpEnum.Info
                    frmHelp.ShowDialog()
                    swGlobalHelp = swGlobalHelpEnum.Main
                    e.Button.Pushed = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Picks the help context from the license state: Info when unregistered, Registry when
    ''' registered, with Main restored after the modal help closes.
    ''' </summary>
    Private Sub GetHelp()
        If Not License.REGISTERED Then
            swGlobalHelp = swGlobalHelpEnum.Info
            frmHelp.ShowDialog()
            swGlobalHelp = swGlobalHelpEnum.Main
        Else
            swGlobalHelp = swGlobalHelpEnum.Registry
            frmHelp.ShowDialog()
            swGlobalHelp = swGlobalHelpEnum.Main
        End If
    End Sub

    ''' <summary>
    ''' Only unregisters when a license is currently registered.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If License.REGISTERED Then
            License.UnRegister()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the toolbar from scratch on every call, clearing the old buttons, so it can be
    ''' called again after the license state changes.
    ''' </summary>
    Public Sub setToolbar()
        If License.REGISTERED Then
            'Toolbar
            Me.MinimizeBox = False

            ' A new ImageList is made each time, and the images are added in the order the
            ' ImageIndex values below expect.
            Me.imgLst_Icons = New System.Windows.Forms.ImageList()
            Me.imgLst_Icons.Images.Add(frmMain.GetIcon("undo"))
            Me.imgLst_Icons.Images.Add(frmMain.GetIcon("help2"))

            Me.mainToolBar.ImageList = Me.imgLst_Icons

            'Toolbar aufbauen
            Me.mainToolBar.Buttons.Clear()
            Me.tbar_Button1 = New System.Windows.Forms.ToolBarButton
            Me.mainToolBar.Buttons.Add(Me.tbar_Button1)
            Me.tbar_Button2 = New System.Windows.Forms.ToolBarButton
            Me.mainToolBar.Buttons.Add(Me.tbar_Button2)

            ' The counter walks the buttons in the order they were added, so each button's
            ' ImageIndex matches the image at the same position.
            Dim i As Integer = 0
            'Icon1
            Me.mainToolBar.Buttons(i).ImageIndex = 0
            i += 1
            'Icon2
            Me.mainToolBar.Buttons(i).ImageIndex = 1
            Me.mainToolBar.Buttons(i).Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
            i += 1

            Me.mainToolBar.Visible = True
        Else
            'Formatierung
            Me.MinimizeBox = False

            Me.imgLst_Icons = New System.Windows.Forms.ImageList()
            Me.imgLst_Icons.Images.Add(frmMain.GetIcon("cancel"))
            Me.imgLst_Icons.Images.Add(frmMain.GetIcon("check"))
            Me.imgLst_Icons.Images.Add(frmMain.GetIcon("help2"))

            Me.mainToolBar.ImageList = Me.imgLst_Icons

            'Toolbar aufbauen
            Me.mainToolBar.Buttons.Clear()
            Me.tbar_Button1 = New System.Windows.Forms.ToolBarButton
            Me.mainToolBar.Buttons.Add(Me.tbar_Button1)
            Me.tbar_Button2 = New System.Windows.Forms.ToolBarButton
            Me.mainToolBar.Buttons.Add(Me.tbar_Button2)
            Me.tbar_Button3 = New System.Windows.Forms.ToolBarButton
            Me.mainToolBar.Buttons.Add(Me.tbar_Button3)

            Dim i As Integer = 0
            'Icon1
            Me.mainToolBar.Buttons(i).ImageIndex = 0
            i += 1
            'Icon2
            Me.mainToolBar.Buttons(i).ImageIndex = 1
            i += 1
            'Icon3
            Me.mainToolBar.Buttons(i).ImageIndex = 2
            Me.mainToolBar.Buttons(i).Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
            i += 1

            Me.mainToolBar.Visible = True
        End If
        ' On the desktop the toolbar lies in the form under the panels; it goes on top, at the bottom.
        Me.mainToolBar.Dock = DockStyle.Bottom
        Me.mainToolBar.BringToFront()
    End Sub
#End Region

End Class
