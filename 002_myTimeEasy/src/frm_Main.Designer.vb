Partial Class frm_Main
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnlControlAdvL As System.Windows.Forms.Panel
    Friend WithEvents cmdAdvL_MonthUp As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdAdvL_MonthDown As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents advL_MenuSys As Resco.Controls.AdvancedList
    Friend WithEvents sysMenuFile As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mwLbl_AdvlHeader As Mooseworks.MwLabel
    Friend WithEvents sysMenuData As System.Windows.Forms.MenuItem
    Friend WithEvents sysMenuExtras As System.Windows.Forms.MenuItem
    Friend WithEvents sysMenuInfo As System.Windows.Forms.MenuItem
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents advL_timeSheet As Resco.Controls.AdvancedList
    Friend WithEvents imgList_advList16 As System.Windows.Forms.ImageList
    Friend WithEvents cmdAdvL_MonthSelect As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents pbxLogo As New System.Windows.Forms.PictureBox
    Friend WithEvents cmdZeit As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdPlanIst As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdNew_Header As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdDuplicate_Header As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents advl_Plan As Resco.Controls.AdvancedList
    Friend WithEvents pnlPlanMonat As System.Windows.Forms.Panel
    Friend WithEvents mwLbl_Plan As Mooseworks.MwLabel
    Friend WithEvents dtlvPlanEdit As Resco.Controls.DetailView
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents MainMenu2 As System.Windows.Forms.MainMenu
    Friend WithEvents imgList24 As System.Windows.Forms.ImageList
    Friend WithEvents imgLst_Menu As System.Windows.Forms.ImageList
    Friend WithEvents SoundPlayer1 As OpenNETCF.Windows.Forms.SoundPlayer
    Friend WithEvents lblLoad As New System.Windows.Forms.Label
    Friend WithEvents cmdCancel As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdSave As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents detViewEditData As Resco.Controls.DetailView
    Friend WithEvents mainToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents pnlEditData As System.Windows.Forms.Panel
    Friend WithEvents tbar_Button1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbar_Button2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbar_Button3 As System.Windows.Forms.ToolBarButton

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Private Function InitializeComponent() As Boolean
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_Main))
        Me.imgLst_Menu = New System.Windows.Forms.ImageList
        Me.imgList_advList16 = New System.Windows.Forms.ImageList
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.sysMenuFile = New System.Windows.Forms.MenuItem
        Me.sysMenuData = New System.Windows.Forms.MenuItem
        Me.sysMenuExtras = New System.Windows.Forms.MenuItem
        Me.sysMenuInfo = New System.Windows.Forms.MenuItem
        Me.pnlControlAdvL = New System.Windows.Forms.Panel
        Me.cmdPlanIst = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdZeit = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdAdvL_MonthSelect = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdAdvL_MonthUp = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdAdvL_MonthDown = New OpenNETCF.Windows.Forms.ButtonEx
        Me.advL_MenuSys = New Resco.Controls.AdvancedList
        Me.pnlMain = New System.Windows.Forms.Panel
        Me.advL_timeSheet = New Resco.Controls.AdvancedList
        Me.cmdNew_Header = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdDuplicate_Header = New OpenNETCF.Windows.Forms.ButtonEx
        Me.mwLbl_AdvlHeader = New Mooseworks.MwLabel
        Me.imgList24 = New System.Windows.Forms.ImageList
        Me.advl_Plan = New Resco.Controls.AdvancedList
        Me.mainToolBar = New System.Windows.Forms.ToolBar
        Me.pnlPlanMonat = New System.Windows.Forms.Panel
        Me.mwLbl_Plan = New Mooseworks.MwLabel
        Me.dtlvPlanEdit = New Resco.Controls.DetailView
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.MainMenu2 = New System.Windows.Forms.MainMenu
        Me.SoundPlayer1 = New OpenNETCF.Windows.Forms.SoundPlayer
        Me.cmdCancel = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdSave = New OpenNETCF.Windows.Forms.ButtonEx
        Me.detViewEditData = New Resco.Controls.DetailView
        Me.pnlEditData = New System.Windows.Forms.Panel
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource14"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource15"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource16"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource17"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource18"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource19"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource20"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource21"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource22"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource23"), System.Drawing.Image))
        Me.imgLst_Menu.Images.Add(CType(resources.GetObject("resource24"), System.Drawing.Image))
        Me.imgLst_Menu.ImageSize = New System.Drawing.Size(24, 24)
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource25"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource26"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource27"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource28"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource29"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource30"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource31"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource32"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource33"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource34"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource35"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource36"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource37"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource38"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource39"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource40"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource41"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource42"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource43"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource44"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource45"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource46"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource47"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource48"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource49"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource50"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource51"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource52"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource53"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource54"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource55"), System.Drawing.Image))
        Me.imgList_advList16.Images.Add(CType(resources.GetObject("resource56"), System.Drawing.Image))
        Me.imgList_advList16.ImageSize = New System.Drawing.Size(16, 16)
        Me.MainMenu1.MenuItems.Add(Me.sysMenuFile)
        Me.MainMenu1.MenuItems.Add(Me.sysMenuData)
        Me.MainMenu1.MenuItems.Add(Me.sysMenuExtras)
        Me.MainMenu1.MenuItems.Add(Me.sysMenuInfo)
        Me.sysMenuFile.Text = "file"
        Me.sysMenuData.Text = "data"
        Me.sysMenuExtras.Text = "extras"
        Me.sysMenuInfo.Text = "info"
        Me.pnlControlAdvL.Controls.Add(Me.cmdPlanIst)
        Me.pnlControlAdvL.Controls.Add(Me.cmdZeit)
        Me.pnlControlAdvL.Controls.Add(Me.cmdAdvL_MonthSelect)
        Me.pnlControlAdvL.Controls.Add(Me.cmdAdvL_MonthUp)
        Me.pnlControlAdvL.Controls.Add(Me.cmdAdvL_MonthDown)
        Me.pnlControlAdvL.Size = New System.Drawing.Size(240, 36)
        Me.cmdPlanIst.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdPlanIst.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdPlanIst.Location = New System.Drawing.Point(209, 4)
        Me.cmdPlanIst.Size = New System.Drawing.Size(28, 28)
        Me.cmdZeit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdZeit.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdZeit.Location = New System.Drawing.Point(175, 4)
        Me.cmdZeit.Size = New System.Drawing.Size(28, 28)
        Me.cmdAdvL_MonthSelect.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdAdvL_MonthSelect.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdAdvL_MonthSelect.Location = New System.Drawing.Point(36, 4)
        Me.cmdAdvL_MonthSelect.Size = New System.Drawing.Size(28, 28)
        Me.cmdAdvL_MonthUp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdAdvL_MonthUp.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdAdvL_MonthUp.Location = New System.Drawing.Point(70, 4)
        Me.cmdAdvL_MonthUp.Size = New System.Drawing.Size(28, 28)
        Me.cmdAdvL_MonthDown.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdAdvL_MonthDown.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdAdvL_MonthDown.Location = New System.Drawing.Point(2, 4)
        Me.cmdAdvL_MonthDown.Size = New System.Drawing.Size(28, 28)
        Me.advL_MenuSys.GridColor = System.Drawing.Color.LightSlateGray
        Me.advL_MenuSys.Location = New System.Drawing.Point(8, 328)
        Me.advL_MenuSys.ScrollbarWidth = 1
        Me.advL_MenuSys.SelectionMode = Resco.Controls.SelectionMode.FullRow
        Me.advL_MenuSys.Size = New System.Drawing.Size(136, 48)
        Dim ImageCell1 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        ImageCell1.AutoHeight = False
        ImageCell1.AutoTransparent = True
        ImageCell1.Border = Resco.Controls.BorderType.Solid
        ImageCell1.Bounds = New System.Drawing.Rectangle(3, 3, 24, 24)
        ImageCell1.CellSource.ColumnIndex = 0
        ImageCell1.ImageList = Me.imgLst_Menu
        ImageCell1.Name = "imgCell"
        Dim TextCell1 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell1.AutoHeight = False
        TextCell1.Bounds = New System.Drawing.Rectangle(32, 8, -1, 20)
        TextCell1.Name = "txtCell"
        TextCell1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim RowTemplate7 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        RowTemplate7.CellTemplates.Add(ImageCell1)
        RowTemplate7.CellTemplates.Add(TextCell1)
        RowTemplate7.Height = 30
        RowTemplate7.Name = "systemMenu"
        Me.advL_MenuSys.Templates.Add(RowTemplate7)
        Me.advL_MenuSys.Visible = False
        Me.pnlMain.Controls.Add(Me.pnlControlAdvL)
        Me.pnlMain.Controls.Add(Me.advL_timeSheet)
        Me.pnlMain.Controls.Add(Me.cmdNew_Header)
        Me.pnlMain.Controls.Add(Me.cmdDuplicate_Header)
        Me.pnlMain.Controls.Add(Me.mwLbl_AdvlHeader)
        Me.pnlMain.Size = New System.Drawing.Size(240, 270)
        Me.advL_timeSheet.BackColor = System.Drawing.Color.Cornsilk
        Me.advL_timeSheet.Border = False
        Me.advL_timeSheet.DbConnector.SelectedTemplateIndex = 2
        Me.advL_timeSheet.DbConnector.TemplateIndex = 1
        Me.advL_timeSheet.FooterRow = New Resco.Controls.HeaderRow(4, New String() {""})
        Me.advL_timeSheet.GridColor = System.Drawing.Color.DarkSlateGray
        Me.advL_timeSheet.Location = New System.Drawing.Point(0, 56)
        Me.advL_timeSheet.SelectedTemplateIndex = 2
        Me.advL_timeSheet.SelectionMode = Resco.Controls.SelectionMode.FullRow
        Me.advL_timeSheet.ShowFooter = True
        Me.advL_timeSheet.Size = New System.Drawing.Size(240, 210)
        Me.advL_timeSheet.TemplateIndex = 1
        Dim TextCell2 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell2.AutoHeight = False
        TextCell2.Bounds = New System.Drawing.Rectangle(0, 0, -1, 16)
        TextCell2.FormatString = ""
        TextCell2.Name = "txtFiller"
        Dim TextCell3 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell3.AutoHeight = False
        TextCell3.Bounds = New System.Drawing.Rectangle(30, 0, 60, 16)
        TextCell3.FormatString = ""
        TextCell3.Name = "txtDate"
        Dim TextCell4 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell4.AutoHeight = False
        TextCell4.Bounds = New System.Drawing.Rectangle(100, 0, 30, 16)
        TextCell4.CellSource.ColumnName = "total"
        TextCell4.FormatString = ""
        TextCell4.Name = "txtTotal"
        Dim TextCell5 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell5.AutoHeight = False
        TextCell5.Bounds = New System.Drawing.Rectangle(140, 0, -1, 16)
        TextCell5.CellSource.ConstantData = "Gesamt"
        TextCell5.Name = "txtHeader"
        Dim RowTemplate1 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        RowTemplate1.CellTemplates.Add(TextCell2)
        RowTemplate1.CellTemplates.Add(TextCell3)
        RowTemplate1.CellTemplates.Add(TextCell4)
        RowTemplate1.CellTemplates.Add(TextCell5)
        RowTemplate1.Name = "Header"
        Dim RowTemplate2 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        RowTemplate2.BackColor = System.Drawing.Color.Cornsilk
        Dim ImageCell2 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        ImageCell2.AutoHeight = False
        ImageCell2.AutoTransparent = True
        ImageCell2.Bounds = New System.Drawing.Rectangle(0, 0, -1, 16)
        ImageCell2.CellSource.ConstantData = "0"
        ImageCell2.ImageIndex = 0
        ImageCell2.ImageList = Me.imgList_advList16
        ImageCell2.Name = "LadvImgNavigateDown"
        Dim TextCell11 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell11.AutoHeight = False
        TextCell11.Bounds = New System.Drawing.Rectangle(20, 0, 110, 16)
        TextCell11.CellSource.ColumnName = "fldFrom"
        TextCell11.FormatString = "{0:dd-MMM dddd}"
        TextCell11.Name = "DateTime"
        TextCell11.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell12 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell12.Alignment = Resco.Controls.Alignment.BottomLeft
        TextCell12.AutoHeight = False
        TextCell12.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell12.CellSource.ColumnName = "fldFrom"
        TextCell12.FormatString = "{0:t}"
        TextCell12.Name = "TimeFrom"
        TextCell12.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell13 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell13.AutoHeight = False
        TextCell13.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell13.CellSource.ConstantData = "-"
        Dim TextCell14 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell14.AutoHeight = False
        TextCell14.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell14.CellSource.ColumnName = "fldTo"
        TextCell14.FormatString = "{0:t}"
        TextCell14.Name = "TimeTo"
        TextCell14.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell15 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell15.Alignment = Resco.Controls.Alignment.BottomLeft
        TextCell15.AutoHeight = False
        TextCell15.Bounds = New System.Drawing.Rectangle(145, 0, 36, 16)
        TextCell15.CellSource.ColumnName = "fldTimeDiff"
        TextCell15.FormatString = "{0:t}"
        TextCell15.Name = "Diff"
        TextCell15.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim ImageCell3 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        ImageCell3.AutoHeight = False
        ImageCell3.AutoTransparent = True
        ImageCell3.Bounds = New System.Drawing.Rectangle(208, 0, -1, 16)
        ImageCell3.CellSource.ConstantData = "3"
        ImageCell3.ImageIndex = 3
        ImageCell3.ImageList = Me.imgList_advList16
        ImageCell3.Name = "LadvImgDelete"
        Dim ImageCell4 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        ImageCell4.AutoHeight = False
        ImageCell4.AutoTransparent = True
        ImageCell4.Bounds = New System.Drawing.Rectangle(189, 0, 16, 16)
        ImageCell4.CellSource.ConstantData = "4"
        ImageCell4.ImageIndex = 4
        ImageCell4.ImageList = Me.imgList_advList16
        ImageCell4.Name = "LadvImgInsert"
        RowTemplate2.CellTemplates.Add(ImageCell2)
        RowTemplate2.CellTemplates.Add(TextCell11)
        RowTemplate2.CellTemplates.Add(TextCell12)
        RowTemplate2.CellTemplates.Add(TextCell13)
        RowTemplate2.CellTemplates.Add(TextCell14)
        RowTemplate2.CellTemplates.Add(TextCell15)
        RowTemplate2.CellTemplates.Add(ImageCell3)
        RowTemplate2.CellTemplates.Add(ImageCell4)
        RowTemplate2.Name = "HdrUnselected"
        Dim RowTemplate3 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        RowTemplate3.BackColor = System.Drawing.Color.Cornsilk
        Dim ImageCell5 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        ImageCell5.AutoHeight = False
        ImageCell5.AutoTransparent = True
        ImageCell5.Bounds = New System.Drawing.Rectangle(0, 0, -1, 16)
        ImageCell5.CellSource.ConstantData = "1"
        ImageCell5.ImageIndex = 1
        ImageCell5.ImageList = Me.imgList_advList16
        ImageCell5.Name = "LadvImgNavigateUp"
        Dim TextCell21 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell21.AutoHeight = False
        TextCell21.Bounds = New System.Drawing.Rectangle(20, 0, 110, 16)
        TextCell21.CellSource.ColumnName = "fldFrom"
        TextCell21.FormatString = "{0:dd-MMM dddd}"
        TextCell21.Name = "DateTime"
        TextCell21.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell22 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell22.AutoHeight = False
        TextCell22.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell22.CellSource.ColumnName = "fldFrom"
        TextCell22.FormatString = "{0:HH:mm}"
        TextCell22.Name = "TimeFrom"
        TextCell22.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell23 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell23.AutoHeight = False
        TextCell23.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell23.CellSource.ConstantData = "-"
        TextCell23.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell24 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell24.AutoHeight = False
        TextCell24.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell24.CellSource.ColumnName = "fldTo"
        TextCell24.FormatString = "{0:HH:mm}"
        TextCell24.Name = "TimeTo"
        TextCell24.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell25 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell25.Alignment = Resco.Controls.Alignment.BottomLeft
        TextCell25.AutoHeight = False
        TextCell25.Bounds = New System.Drawing.Rectangle(145, 0, 36, 16)
        TextCell25.CellSource.ColumnName = "fldTimeDiff"
        TextCell25.FormatString = "{0:HH:mm}"
        TextCell25.Name = "Diff"
        TextCell25.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim ImageCell6 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        ImageCell6.AutoHeight = False
        ImageCell6.AutoTransparent = True
        ImageCell6.Bounds = New System.Drawing.Rectangle(208, 0, 16, 16)
        ImageCell6.CellSource.ConstantData = "3"
        ImageCell6.ImageIndex = 3
        ImageCell6.ImageList = Me.imgList_advList16
        ImageCell6.Name = "LadvImgDelete"
        Dim ImageCell7 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        ImageCell7.AutoHeight = False
        ImageCell7.AutoTransparent = True
        ImageCell7.Bounds = New System.Drawing.Rectangle(189, 0, 16, 16)
        ImageCell7.CellSource.ConstantData = "4"
        ImageCell7.ImageIndex = 4
        ImageCell7.ImageList = Me.imgList_advList16
        ImageCell7.Name = "LadvImgInsert"
        Dim ImageCell8 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        ImageCell8.AutoHeight = False
        ImageCell8.AutoTransparent = True
        ImageCell8.Bounds = New System.Drawing.Rectangle(189, 16, 16, 16)
        ImageCell8.CellSource.ConstantData = "5"
        ImageCell8.ImageIndex = 5
        ImageCell8.ImageList = Me.imgList_advList16
        ImageCell8.Name = "LadvImgDuplicate"
        RowTemplate3.CellTemplates.Add(ImageCell5)
        RowTemplate3.CellTemplates.Add(TextCell21)
        RowTemplate3.CellTemplates.Add(TextCell22)
        RowTemplate3.CellTemplates.Add(TextCell23)
        RowTemplate3.CellTemplates.Add(TextCell24)
        RowTemplate3.CellTemplates.Add(TextCell25)
        RowTemplate3.CellTemplates.Add(ImageCell6)
        RowTemplate3.CellTemplates.Add(ImageCell7)
        RowTemplate3.CellTemplates.Add(ImageCell8)
        RowTemplate3.Height = 32
        RowTemplate3.Name = "HdrSelected"
        Dim RowTemplate4 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        RowTemplate4.BackColor = System.Drawing.Color.White
        Dim TextCell31 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell31.AutoHeight = False
        TextCell31.Bounds = New System.Drawing.Rectangle(64, 16, 100, 16)
        TextCell31.CellSource.ColumnIndex = 7
        TextCell31.Name = "Kunde"
        TextCell31.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Dim TextCell32 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell32.Alignment = Resco.Controls.Alignment.BottomLeft
        TextCell32.AutoHeight = False
        TextCell32.Bounds = New System.Drawing.Rectangle(44, 0, 50, 16)
        TextCell32.CellSource.ColumnIndex = 0
        TextCell32.FormatString = "{0:HH:mm t}"
        TextCell32.Name = "TimeFrom"
        TextCell32.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Dim TextCell33 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell33.Alignment = Resco.Controls.Alignment.BottomRight
        TextCell33.AutoHeight = False
        TextCell33.Bounds = New System.Drawing.Rectangle(94, 0, 7, 16)
        TextCell33.CellSource.ConstantData = "-"
        TextCell33.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Dim TextCell34 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell34.AutoHeight = False
        TextCell34.Bounds = New System.Drawing.Rectangle(101, 0, 50, 16)
        TextCell34.CellSource.ColumnIndex = 1
        TextCell34.FormatString = "{0:HH:mm t}"
        TextCell34.Name = "TimeTo"
        TextCell34.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Dim TextCell35 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell35.Alignment = Resco.Controls.Alignment.BottomLeft
        TextCell35.AutoHeight = False
        TextCell35.Bounds = New System.Drawing.Rectangle(145, 0, 36, 16)
        TextCell35.CellSource.ColumnIndex = 2
        TextCell35.FormatString = "{0:HH:mm}"
        TextCell35.Name = "Differenz"
        TextCell35.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Dim ImageCell11 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        ImageCell11.AutoHeight = False
        ImageCell11.AutoTransparent = True
        ImageCell11.Bounds = New System.Drawing.Rectangle(208, 0, 16, 16)
        ImageCell11.CellSource.ConstantData = "3"
        ImageCell11.ImageIndex = 3
        ImageCell11.ImageList = Me.imgList_advList16
        ImageCell11.Name = "LadvImgDelete"
        Dim ImageCell12 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        ImageCell12.AutoHeight = False
        ImageCell12.AutoTransparent = True
        ImageCell12.Bounds = New System.Drawing.Rectangle(189, 0, 16, 16)
        ImageCell12.CellSource.ConstantData = "2"
        ImageCell12.ImageIndex = 2
        ImageCell12.ImageList = Me.imgList_advList16
        ImageCell12.Name = "LadvImgUpdate"
        Dim ImageCell13 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        ImageCell13.AutoHeight = False
        ImageCell13.AutoTransparent = True
        ImageCell13.Bounds = New System.Drawing.Rectangle(20, 0, 16, 16)
        ImageCell13.CellSource.ConstantData = "5"
        ImageCell13.ImageIndex = 5
        ImageCell13.ImageList = Me.imgList_advList16
        ImageCell13.Name = "LadvImgDuplicate"
        Dim TextCell36 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell36.AutoHeight = False
        TextCell36.Bounds = New System.Drawing.Rectangle(20, 32, -1, 16)
        TextCell36.CellSource.ConstantData = "Tätigk."
        TextCell36.ForeColor = System.Drawing.Color.IndianRed
        TextCell36.Name = "txtWork"
        TextCell36.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Dim TextCell37 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell37.AutoHeight = False
        TextCell37.Bounds = New System.Drawing.Rectangle(64, 32, -1, 16)
        TextCell37.CellSource.ColumnIndex = 4
        TextCell37.Name = "Work"
        TextCell37.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Dim TextCell38 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell38.AutoHeight = False
        TextCell38.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell38.CellSource.ConstantData = "Info"
        TextCell38.ForeColor = System.Drawing.Color.IndianRed
        TextCell38.Name = "txtDescription"
        TextCell38.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Dim TextCell39 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell39.AutoHeight = False
        TextCell39.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell39.CellSource.ColumnIndex = 6
        TextCell39.Name = "Beschreibung"
        TextCell39.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Dim TextCell40 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell40.AutoHeight = False
        TextCell40.Bounds = New System.Drawing.Rectangle(20, 16, -1, 16)
        TextCell40.CellSource.ConstantData = "Kunde"
        TextCell40.ForeColor = System.Drawing.Color.IndianRed
        TextCell40.Name = "txtCustomer"
        TextCell40.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Dim TextCell41 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell41.AutoHeight = False
        TextCell41.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell41.Name = "txtBreak"
        TextCell41.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        RowTemplate4.CellTemplates.Add(TextCell31)
        RowTemplate4.CellTemplates.Add(TextCell32)
        RowTemplate4.CellTemplates.Add(TextCell33)
        RowTemplate4.CellTemplates.Add(TextCell34)
        RowTemplate4.CellTemplates.Add(TextCell35)
        RowTemplate4.CellTemplates.Add(ImageCell11)
        RowTemplate4.CellTemplates.Add(ImageCell12)
        RowTemplate4.CellTemplates.Add(ImageCell13)
        RowTemplate4.CellTemplates.Add(TextCell36)
        RowTemplate4.CellTemplates.Add(TextCell37)
        RowTemplate4.CellTemplates.Add(TextCell38)
        RowTemplate4.CellTemplates.Add(TextCell39)
        RowTemplate4.CellTemplates.Add(TextCell40)
        RowTemplate4.CellTemplates.Add(TextCell41)
        RowTemplate4.Height = 48
        RowTemplate4.Name = "Position"
        Dim TextCell51 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell51.Alignment = Resco.Controls.Alignment.BottomLeft
        TextCell51.AutoHeight = False
        TextCell51.Bounds = New System.Drawing.Rectangle(135, 0, 46, 16)
        TextCell51.CellSource.ConstantData = "-1"
        TextCell51.FormatString = "{0:0.00}"
        TextCell51.Name = "fldSumme"
        TextCell51.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell52 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell52.AutoHeight = False
        TextCell52.Bounds = New System.Drawing.Rectangle(182, 0, -1, 16)
        TextCell52.Name = "txtSumme"
        TextCell52.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim RowTemplate5 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        RowTemplate5.CellTemplates.Add(TextCell51)
        RowTemplate5.CellTemplates.Add(TextCell52)
        RowTemplate5.Name = "Footer"
        Me.advL_timeSheet.Templates.Add(RowTemplate1)
        Me.advL_timeSheet.Templates.Add(RowTemplate2)
        Me.advL_timeSheet.Templates.Add(RowTemplate3)
        Me.advL_timeSheet.Templates.Add(RowTemplate4)
        Me.advL_timeSheet.Templates.Add(RowTemplate5)
        Me.cmdNew_Header.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.cmdNew_Header.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdNew_Header.Location = New System.Drawing.Point(189, 37)
        Me.cmdNew_Header.Size = New System.Drawing.Size(16, 16)
        Me.cmdDuplicate_Header.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.cmdDuplicate_Header.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdDuplicate_Header.Location = New System.Drawing.Point(208, 37)
        Me.cmdDuplicate_Header.Size = New System.Drawing.Size(16, 16)
        Me.mwLbl_AdvlHeader.AutoSize = False
        Me.mwLbl_AdvlHeader.BackColor = System.Drawing.Color.LightGray
        Me.mwLbl_AdvlHeader.BorderColor = System.Drawing.Color.Black
        Me.mwLbl_AdvlHeader.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLbl_AdvlHeader.BorderSize = CType(1, Short)
        Me.mwLbl_AdvlHeader.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLbl_AdvlHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.mwLbl_AdvlHeader.Location = New System.Drawing.Point(0, 36)
        Me.mwLbl_AdvlHeader.MaxLimit = 0
        Me.mwLbl_AdvlHeader.MinLimit = 0
        Me.mwLbl_AdvlHeader.Size = New System.Drawing.Size(240, 18)
        Me.mwLbl_AdvlHeader.Tag = ""
        Me.mwLbl_AdvlHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.imgList24.Images.Add(CType(resources.GetObject("resource57"), System.Drawing.Image))
        Me.imgList24.Images.Add(CType(resources.GetObject("resource58"), System.Drawing.Image))
        Me.imgList24.Images.Add(CType(resources.GetObject("resource59"), System.Drawing.Image))
        Me.imgList24.Images.Add(CType(resources.GetObject("resource60"), System.Drawing.Image))
        Me.imgList24.Images.Add(CType(resources.GetObject("resource61"), System.Drawing.Image))
        Me.imgList24.Images.Add(CType(resources.GetObject("resource62"), System.Drawing.Image))
        Me.imgList24.Images.Add(CType(resources.GetObject("resource63"), System.Drawing.Image))
        Me.imgList24.Images.Add(CType(resources.GetObject("resource64"), System.Drawing.Image))
        Me.imgList24.Images.Add(CType(resources.GetObject("resource65"), System.Drawing.Image))
        Me.imgList24.ImageSize = New System.Drawing.Size(24, 24)
        Me.advl_Plan.BackColor = System.Drawing.Color.LemonChiffon
        Me.advl_Plan.Border = False
        Me.advl_Plan.DbConnector.SelectedTemplateIndex = 1
        Me.advl_Plan.DbConnector.TemplateIndex = 1
        Me.advl_Plan.FooterRow = New Resco.Controls.HeaderRow(2, New String() {""})
        Me.advl_Plan.GridColor = System.Drawing.Color.DarkSlateGray
        Me.advl_Plan.HeaderRow = New Resco.Controls.HeaderRow(0, New String() {""})
        Me.advl_Plan.Location = New System.Drawing.Point(256, 8)
        Me.advl_Plan.SelectedTemplateIndex = 1
        Me.advl_Plan.SelectionMode = Resco.Controls.SelectionMode.FullRow
        Me.advl_Plan.ShowFooter = True
        Me.advl_Plan.ShowHeader = True
        Me.advl_Plan.Size = New System.Drawing.Size(240, 210)
        Me.advl_Plan.TemplateIndex = 1
        Dim TextCell6 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell6.AutoHeight = False
        TextCell6.Bounds = New System.Drawing.Rectangle(20, 0, 40, 16)
        TextCell6.CellSource.ConstantData = "txttag"
        TextCell6.Name = "txtDay"
        TextCell6.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell8 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell8.AutoHeight = False
        TextCell8.Bounds = New System.Drawing.Rectangle(75, 0, 50, 16)
        TextCell8.CellSource.ConstantData = "txtPlan"
        TextCell8.Name = "txtPlan"
        TextCell8.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell9 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell9.AutoHeight = False
        TextCell9.Bounds = New System.Drawing.Rectangle(120, 0, 40, 16)
        TextCell9.CellSource.ConstantData = "txtIst"
        TextCell9.Name = "txtIst"
        TextCell9.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell10 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell10.AutoHeight = False
        TextCell10.Bounds = New System.Drawing.Rectangle(150, 0, 50, 16)
        TextCell10.CellSource.ConstantData = "txtDiff"
        TextCell10.Name = "txtDiff"
        TextCell10.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim RowTemplate6 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        RowTemplate6.CellTemplates.Add(TextCell6)
        RowTemplate6.CellTemplates.Add(TextCell8)
        RowTemplate6.CellTemplates.Add(TextCell9)
        RowTemplate6.CellTemplates.Add(TextCell10)
        RowTemplate6.Name = "Header"
        Dim RowTemplate9 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        RowTemplate9.BackColor = System.Drawing.Color.Cornsilk
        Dim TextCell16 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell16.AutoHeight = False
        TextCell16.Bounds = New System.Drawing.Rectangle(20, 0, 44, 16)
        TextCell16.CellSource.ColumnName = "fldFrom"
        TextCell16.FormatString = "{0:dd-MMM}"
        TextCell16.Name = "DateTime"
        TextCell16.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell17 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell17.Alignment = Resco.Controls.Alignment.BottomLeft
        TextCell17.AutoHeight = False
        TextCell17.Bounds = New System.Drawing.Rectangle(64, 0, 35, 16)
        TextCell17.CellSource.ColumnName = "fldPlan"
        TextCell17.FormatString = "{0:HH:mm}"
        TextCell17.Name = "fldPlan"
        TextCell17.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell18 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell18.Alignment = Resco.Controls.Alignment.BottomLeft
        TextCell18.AutoHeight = False
        TextCell18.Bounds = New System.Drawing.Rectangle(107, 0, 36, 16)
        TextCell18.CellSource.ColumnName = "fldIst"
        TextCell18.FormatString = "{0:HH:mm}"
        TextCell18.Name = "fldIst"
        TextCell18.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell19 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell19.Alignment = Resco.Controls.Alignment.BottomLeft
        TextCell19.AutoHeight = False
        TextCell19.Bounds = New System.Drawing.Rectangle(150, 0, 40, 16)
        TextCell19.CellSource.ColumnName = "fldDiff"
        TextCell19.FormatString = "{0:HH:mm}"
        TextCell19.Name = "fldDiff"
        TextCell19.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim ImageCell9 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        ImageCell9.AutoHeight = False
        ImageCell9.AutoTransparent = True
        ImageCell9.Bounds = New System.Drawing.Rectangle(206, 0, -1, 16)
        ImageCell9.CellSource.ConstantData = "2"
        ImageCell9.ImageIndex = 2
        ImageCell9.ImageList = Me.imgList_advList16
        ImageCell9.Name = "LadvImgUpdate"
        RowTemplate9.CellTemplates.Add(TextCell16)
        RowTemplate9.CellTemplates.Add(TextCell17)
        RowTemplate9.CellTemplates.Add(TextCell18)
        RowTemplate9.CellTemplates.Add(TextCell19)
        RowTemplate9.CellTemplates.Add(ImageCell9)
        RowTemplate9.Name = "HdrUnselected"
        Dim RowTemplate11 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell26 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell26.AutoHeight = False
        TextCell26.Bounds = New System.Drawing.Rectangle(0, 0, 60, 16)
        TextCell26.CellSource.ConstantData = "txtSumme"
        TextCell26.Name = "txtSumme"
        TextCell26.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell27 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell27.Alignment = Resco.Controls.Alignment.BottomLeft
        TextCell27.AutoHeight = False
        TextCell27.Bounds = New System.Drawing.Rectangle(49, 0, 50, 16)
        TextCell27.Name = "sumPlan"
        TextCell27.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell28 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell28.Alignment = Resco.Controls.Alignment.BottomLeft
        TextCell28.AutoHeight = False
        TextCell28.Bounds = New System.Drawing.Rectangle(89, 0, 54, 16)
        TextCell28.Name = "sumIst"
        TextCell28.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim TextCell29 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        TextCell29.Alignment = Resco.Controls.Alignment.BottomLeft
        TextCell29.AutoHeight = False
        TextCell29.Bounds = New System.Drawing.Rectangle(140, 0, 50, 16)
        TextCell29.Name = "sumDiff"
        TextCell29.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        RowTemplate11.CellTemplates.Add(TextCell26)
        RowTemplate11.CellTemplates.Add(TextCell27)
        RowTemplate11.CellTemplates.Add(TextCell28)
        RowTemplate11.CellTemplates.Add(TextCell29)
        RowTemplate11.Name = "Footer"
        Me.advl_Plan.Templates.Add(RowTemplate6)
        Me.advl_Plan.Templates.Add(RowTemplate9)
        Me.advl_Plan.Templates.Add(RowTemplate11)
        Me.pnlPlanMonat.Controls.Add(Me.mwLbl_Plan)
        Me.pnlPlanMonat.Controls.Add(Me.dtlvPlanEdit)
        Me.pnlPlanMonat.Location = New System.Drawing.Point(504, 8)
        Me.pnlPlanMonat.Size = New System.Drawing.Size(240, 270)
        Me.mwLbl_Plan.AutoSize = False
        Me.mwLbl_Plan.BackColor = System.Drawing.Color.Gray
        Me.mwLbl_Plan.BorderColor = System.Drawing.Color.Black
        Me.mwLbl_Plan.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLbl_Plan.BorderSize = CType(1, Short)
        Me.mwLbl_Plan.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLbl_Plan.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.mwLbl_Plan.Location = New System.Drawing.Point(0, 8)
        Me.mwLbl_Plan.MaxLimit = 0
        Me.mwLbl_Plan.MinLimit = 0
        Me.mwLbl_Plan.Size = New System.Drawing.Size(240, 18)
        Me.mwLbl_Plan.Tag = ""
        Me.mwLbl_Plan.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.dtlvPlanEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        ItemTextBox1.Enabled = False
        ItemTextBox1.Height = 4
        ItemTextBox1.ItemBorder = Resco.Controls.ItemBorder.None
        Dim ItemNumeric1 As Resco.Controls.ItemNumeric = New Resco.Controls.ItemNumeric
        ItemNumeric1.Label = "fldYear"
        ItemNumeric1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemNumeric1.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        ItemNumeric1.Minimum = New Decimal(New Integer() {2000, 0, 0, 0})
        ItemNumeric1.Name = "fldYear"
        ItemNumeric1.NumericValue = New Decimal(New Integer() {2000, 0, 0, 0})
        ItemNumeric1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim ItemTextBox2 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        ItemTextBox2.Enabled = False
        ItemTextBox2.Height = 4
        ItemTextBox2.ItemBorder = Resco.Controls.ItemBorder.None
        Dim ItemComboBox2 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        ItemComboBox2.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox2.Label = "fldMonth"
        ItemComboBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox2.Name = "fldMonth"
        ItemComboBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim ItemTextBox3 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        ItemTextBox3.Enabled = False
        ItemTextBox3.Height = 4
        ItemTextBox3.ItemBorder = Resco.Controls.ItemBorder.None
        Dim ItemComboBox1 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        ItemComboBox1.Label = "fldPlanz"
        ItemComboBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Name = "fldPlanzeit"
        ItemComboBox1.SelectedIndex = 32
        ItemComboBox1.StringData = New String() {"00:00", "00:15", "00:30", "00:45", "01:00", "01:15", "01:30", "01:45", "02:00", "02:15", "02:30", "02:45", "03:00", "03:15", "03:30", "03:45", "04:00", "04:15", "04:30", "04:45", "05:00", "05:15", "05:30", "05:45", "06:00", "06:15", "06:30", "06:45", "07:00", "07:15", "07:30", "07:45", "08:00", "08:15", "08:30", "08:45", "09:00", "09:15", "09:30", "09:45", "10:00", "10:15", "10:30", "10:45", "11:00", "11:15", "11:30", "11:45", "12:00", "12:15", "12:30", "12:45", "13:00", "13:15", "13:30", "13:45", "14:00", "14:15", "14:30", "14:45", "15:00", "15:15", "15:30", "15:45", "16:00", "16:15", "16:30", "16:45", "17:00", "17:15", "17:30", "17:45", "18:00", "18:15", "18:30", "18:45", "19:00", "19:15", "19:30", "19:45", "20:00", "20:15", "20:30", "20:45", "21:00", "21:15", "21:30", "21:45", "22:00", "22:15", "22:30", "22:45", "23:00", "23:15", "23:30", "23:45", "24:00"}
        ItemComboBox1.Text = "00:00"
        ItemComboBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim ItemTextBox4 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        ItemTextBox4.Enabled = False
        ItemTextBox4.Height = 4
        ItemTextBox4.ItemBorder = Resco.Controls.ItemBorder.None
        Dim ItemCheckBox2 As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        ItemCheckBox2.Label = "fldSamstag"
        ItemCheckBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemCheckBox2.Name = "fldSamstag"
        ItemCheckBox2.QuickChange = True
        ItemCheckBox2.Text = ""
        ItemCheckBox2.ThreeState = False
        Dim ItemTextBox5 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        ItemTextBox5.Enabled = False
        ItemTextBox5.Height = 4
        ItemTextBox5.ItemBorder = Resco.Controls.ItemBorder.None
        Dim ItemCheckBox1 As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        ItemCheckBox1.Label = "fldSonntag"
        ItemCheckBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemCheckBox1.Name = "fldSonntag"
        ItemCheckBox1.QuickChange = True
        ItemCheckBox1.Text = ""
        ItemCheckBox1.ThreeState = False
        Me.dtlvPlanEdit.Items.Add(ItemTextBox1)
        Me.dtlvPlanEdit.Items.Add(ItemNumeric1)
        Me.dtlvPlanEdit.Items.Add(ItemTextBox2)
        Me.dtlvPlanEdit.Items.Add(ItemComboBox2)
        Me.dtlvPlanEdit.Items.Add(ItemTextBox3)
        Me.dtlvPlanEdit.Items.Add(ItemComboBox1)
        Me.dtlvPlanEdit.Items.Add(ItemTextBox4)
        Me.dtlvPlanEdit.Items.Add(ItemCheckBox2)
        Me.dtlvPlanEdit.Items.Add(ItemTextBox5)
        Me.dtlvPlanEdit.Items.Add(ItemCheckBox1)
        Me.dtlvPlanEdit.LabelWidth = 111
        Me.dtlvPlanEdit.Location = New System.Drawing.Point(8, 40)
        Me.dtlvPlanEdit.Size = New System.Drawing.Size(224, 168)
        Me.SoundPlayer1.SoundLocation = ""
        Me.cmdCancel.ActiveBackColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.ActiveForeColor = System.Drawing.Color.White
        Me.cmdCancel.BackColor = System.Drawing.Color.White
        Me.cmdCancel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdCancel.DisabledBackColor = System.Drawing.Color.White
        Me.cmdCancel.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdCancel.Location = New System.Drawing.Point(104, 56)
        Me.cmdCancel.Size = New System.Drawing.Size(88, 28)
        Me.cmdSave.ActiveBackColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.ActiveForeColor = System.Drawing.Color.White
        Me.cmdSave.BackColor = System.Drawing.Color.White
        Me.cmdSave.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdSave.DisabledBackColor = System.Drawing.Color.White
        Me.cmdSave.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdSave.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSave.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdSave.Location = New System.Drawing.Point(8, 56)
        Me.cmdSave.Size = New System.Drawing.Size(88, 28)
        Me.detViewEditData.ForeColor = System.Drawing.SystemColors.ControlText
        Dim ItemTextBox6 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        ItemTextBox6.Enabled = False
        ItemTextBox6.Height = 4
        ItemTextBox6.ItemBorder = Resco.Controls.ItemBorder.None
        Dim ItemTextBox7 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        ItemTextBox7.Enabled = False
        ItemTextBox7.Label = "fldDate"
        ItemTextBox7.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox7.Name = "fldDate"
        ItemTextBox7.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim ItemTextBox8 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        ItemTextBox8.Enabled = False
        ItemTextBox8.Height = 4
        ItemTextBox8.ItemBorder = Resco.Controls.ItemBorder.None
        ItemTextBox8.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox8.Name = "txtbx"
        ItemTextBox8.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Dim ItemComboBox3 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        ItemComboBox3.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox3.Name = "fldTime"
        ItemComboBox3.StringData = New String() {"00:00", "00:15", "00:30", "00:45", "01:00", "01:15", "01:30", "01:45", "02:00", "02:15", "02:30", "02:45", "03:00", "03:15", "03:30", "03:45", "04:00", "04:15", "04:30", "04:45", "05:00", "05:15", "05:30", "05:45", "06:00", "06:15", "06:30", "06:45", "07:00", "07:15", "07:30", "07:45", "08:00", "08:15", "08:30", "08:45", "09:00", "09:15", "09:30", "09:45", "10:00", "10:15", "10:30", "10:45", "11:00", "11:15", "11:30", "11:45", "12:00", "12:15", "12:30", "12:45", "13:00", "13:15", "13:30", "13:45", "14:00", "14:15", "14:30", "14:45", "15:00", "15:15", "15:30", "15:45", "16:00", "16:15", "16:30", "16:45", "17:00", "17:15", "17:30", "17:45", "18:00", "18:15", "18:30", "18:45", "19:00", "19:15", "19:30", "19:45", "20:00", "20:15", "20:30", "20:45", "21:00", "21:15", "21:30", "21:45", "22:00", "22:15", "22:30", "22:45", "23:00", "23:15", "23:30", "23:45", "24:00"}
        ItemComboBox3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.detViewEditData.Items.Add(ItemTextBox6)
        Me.detViewEditData.Items.Add(ItemTextBox7)
        Me.detViewEditData.Items.Add(ItemTextBox8)
        Me.detViewEditData.Items.Add(ItemComboBox3)
        Me.detViewEditData.LabelWidth = 98
        Me.detViewEditData.Location = New System.Drawing.Point(2, 2)
        Me.detViewEditData.Size = New System.Drawing.Size(196, 108)
        Me.pnlEditData.BackColor = System.Drawing.Color.White
        Me.pnlEditData.Controls.Add(Me.cmdCancel)
        Me.pnlEditData.Controls.Add(Me.cmdSave)
        Me.pnlEditData.Controls.Add(Me.detViewEditData)
        Me.pnlEditData.Location = New System.Drawing.Point(752, 40)
        Me.pnlEditData.Size = New System.Drawing.Size(200, 112)
        Me.pnlEditData.Visible = False
        Me.ClientSize = New System.Drawing.Size(240, 298)
        Me.Controls.Add(Me.pnlEditData)
        Me.Controls.Add(Me.pnlPlanMonat)
        Me.Controls.Add(Me.advl_Plan)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.advL_MenuSys)
        Me.Controls.Add(Me.mainToolBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Return True
    End Function

End Class
