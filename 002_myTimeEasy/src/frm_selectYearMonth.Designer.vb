Partial Class frm_selectYearMonth
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form Designer generierter Code "

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu

    'Das Formular überschreibt den Löschvorgang von Dispose, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolBar_Control As System.Windows.Forms.ToolBar
    Friend WithEvents imgLst_AdvList As System.Windows.Forms.ImageList
    Friend WithEvents imgLst_AdvList16 As System.Windows.Forms.ImageList
    Friend WithEvents mwLbl_HelpSelectDate As Mooseworks.MwLabel
    Friend WithEvents inputPanel As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlHelp_SelectDate As System.Windows.Forms.Panel
    Friend WithEvents advL_Year As Resco.Controls.AdvancedList
    Friend WithEvents mwLbl_YearMonth As Mooseworks.MwLabel
    Friend WithEvents pnlSelect As System.Windows.Forms.Panel

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_selectYearMonth))
        Dim RowTemplate1 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate()
        Dim TextCell1 As Resco.Controls.TextCell = New Resco.Controls.TextCell()
        Dim RowTemplate2 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate()
        Dim TextCell2 As Resco.Controls.TextCell = New Resco.Controls.TextCell()
        Me.imgLst_AdvList = New System.Windows.Forms.ImageList
        Me.imgLst_AdvList16 = New System.Windows.Forms.ImageList
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.toolBar_Control = New System.Windows.Forms.ToolBar
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.inputPanel = New Microsoft.WindowsCE.Forms.InputPanel
        Me.mwLbl_YearMonth = New Mooseworks.MwLabel
        Me.pnlSelect = New System.Windows.Forms.Panel
        Me.advL_Year = New Resco.Controls.AdvancedList
        Me.pnlHelp_SelectDate = New System.Windows.Forms.Panel
        Me.mwLbl_HelpSelectDate = New Mooseworks.MwLabel
        '
        'imgLst_AdvList
        '
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.imgLst_AdvList.ImageSize = New System.Drawing.Size(24, 24)
        '
        'imgLst_AdvList16
        '
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
        Me.imgLst_AdvList16.ImageSize = New System.Drawing.Size(16, 16)
        '
        'toolBar_Control
        '
        Me.toolBar_Control.Buttons.Add(Me.ToolBarButton1)
        Me.toolBar_Control.Buttons.Add(Me.ToolBarButton2)
        Me.toolBar_Control.Buttons.Add(Me.ToolBarButton3)
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        '
        'mwLbl_YearMonth
        '
        Me.mwLbl_YearMonth.AutoSize = False
        Me.mwLbl_YearMonth.BackColor = System.Drawing.Color.Gray
        Me.mwLbl_YearMonth.BorderColor = System.Drawing.Color.Black
        Me.mwLbl_YearMonth.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLbl_YearMonth.BorderSize = CType(1, Short)
        Me.mwLbl_YearMonth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLbl_YearMonth.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.mwLbl_YearMonth.Location = New System.Drawing.Point(4, 8)
        Me.mwLbl_YearMonth.MaxLimit = 0
        Me.mwLbl_YearMonth.MinLimit = 0
        Me.mwLbl_YearMonth.Size = New System.Drawing.Size(230, 18)
        Me.mwLbl_YearMonth.Tag = ""
        Me.mwLbl_YearMonth.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'pnlSelect
        '
        Me.pnlSelect.BackColor = System.Drawing.Color.LightGray
        Me.pnlSelect.Controls.Add(Me.mwLbl_YearMonth)
        Me.pnlSelect.Controls.Add(Me.advL_Year)
        Me.pnlSelect.Size = New System.Drawing.Size(240, 270)
        '
        'advL_Year
        '
        Me.advL_Year.Border = False
        Me.advL_Year.DbConnector.SelectedTemplateIndex = 1
        Me.advL_Year.GridColor = System.Drawing.Color.LightGray
        Me.advL_Year.Location = New System.Drawing.Point(4, 32)
        Me.advL_Year.SelectedTemplateIndex = 1
        Me.advL_Year.SelectionMode = Resco.Controls.SelectionMode.MultiProgress
        Me.advL_Year.Size = New System.Drawing.Size(230, 224)
        RowTemplate1.BackColor = System.Drawing.Color.Transparent
        TextCell1.Alignment = Resco.Controls.Alignment.MiddleLeft
        TextCell1.AutoHeight = False
        TextCell1.Bounds = New System.Drawing.Rectangle(0, 0, -1, 18)
        TextCell1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        RowTemplate1.CellTemplates.Add(TextCell1)
        RowTemplate1.Height = 18
        RowTemplate1.Name = "rowYear"
        RowTemplate2.BackColor = System.Drawing.Color.Transparent
        TextCell2.Alignment = Resco.Controls.Alignment.MiddleLeft
        TextCell2.AutoHeight = False
        TextCell2.Bounds = New System.Drawing.Rectangle(0, 0, -1, 18)
        TextCell2.Name = "Year"
        TextCell2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        RowTemplate2.CellTemplates.Add(TextCell2)
        RowTemplate2.Height = 18
        RowTemplate2.Name = "rowYearSelected"
        Me.advL_Year.Templates.Add(RowTemplate1)
        Me.advL_Year.Templates.Add(RowTemplate2)
        '
        'pnlHelp_SelectDate
        '
        Me.pnlHelp_SelectDate.Controls.Add(Me.mwLbl_HelpSelectDate)
        Me.pnlHelp_SelectDate.Location = New System.Drawing.Point(264, 0)
        Me.pnlHelp_SelectDate.Size = New System.Drawing.Size(240, 270)
        '
        'mwLbl_HelpSelectDate
        '
        Me.mwLbl_HelpSelectDate.AutoSize = False
        Me.mwLbl_HelpSelectDate.BackColor = System.Drawing.Color.Gray
        Me.mwLbl_HelpSelectDate.BorderColor = System.Drawing.Color.Black
        Me.mwLbl_HelpSelectDate.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLbl_HelpSelectDate.BorderSize = CType(1, Short)
        Me.mwLbl_HelpSelectDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLbl_HelpSelectDate.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.mwLbl_HelpSelectDate.Location = New System.Drawing.Point(4, 8)
        Me.mwLbl_HelpSelectDate.MaxLimit = 0
        Me.mwLbl_HelpSelectDate.MinLimit = 0
        Me.mwLbl_HelpSelectDate.Size = New System.Drawing.Size(230, 18)
        Me.mwLbl_HelpSelectDate.Tag = ""
        Me.mwLbl_HelpSelectDate.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'frm_selectYear
        '
        Me.ClientSize = New System.Drawing.Size(240, 298)
        Me.Controls.Add(Me.pnlHelp_SelectDate)
        Me.Controls.Add(Me.pnlSelect)
        Me.Controls.Add(Me.toolBar_Control)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False

    End Sub

#End Region

End Class
