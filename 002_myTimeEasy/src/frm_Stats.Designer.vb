Partial Class frm_Stats
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend imgLst_Icons As System.Windows.Forms.ImageList
    Friend WithEvents mwLbl_Stats As Mooseworks.MwLabel
    Friend WithEvents tbar_Button1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbar_Button2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbar_Button3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents mainToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents dtlV_Statistics As Resco.Controls.DetailView
    Friend WithEvents advL_Statistics As Resco.Controls.AdvancedList
    Friend WithEvents cmdCreateStats As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents pnlStatistics As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim ImgCell21 As New Resco.Controls.ImageCell
        Dim ItemComboBox21 As New Resco.Controls.ItemComboBox
        Dim ItemComboBox22 As New Resco.Controls.ItemComboBox
        Dim ItemTextBox21 As New Resco.Controls.ItemTextBox
        Dim ItemComboBox23 As New Resco.Controls.ItemComboBox
        Dim ItemTextBox22 As New Resco.Controls.ItemTextBox
        Dim rowTemplate21 As New Resco.Controls.RowTemplate
        Dim imgCell22 As New Resco.Controls.ImageCell
        Dim rowTemplate22 As New Resco.Controls.RowTemplate
        Dim rowTemplate23 As New Resco.Controls.RowTemplate
        Dim rowTemplate24 As New Resco.Controls.RowTemplate
        Dim textCell28 As New Resco.Controls.TextCell
        Dim textCell29 As New Resco.Controls.TextCell
        Dim textCell30 As New Resco.Controls.TextCell
        Dim textCell31 As New Resco.Controls.TextCell
        Dim textCell32 As New Resco.Controls.TextCell
        Dim textCell33 As New Resco.Controls.TextCell
        Dim textCell34 As New Resco.Controls.TextCell
        Dim textCell35 As New Resco.Controls.TextCell
        Dim textCell36 As New Resco.Controls.TextCell
        Dim textCell37 As New Resco.Controls.TextCell
        Dim textCell38 As New Resco.Controls.TextCell
        Dim textCell39 As New Resco.Controls.TextCell
        Dim rowTemplate25 As New Resco.Controls.RowTemplate
        Dim textCell40 As New Resco.Controls.TextCell
        Dim textCell41 As New Resco.Controls.TextCell
        Dim textCell42 As New Resco.Controls.TextCell
        Dim textCell43 As New Resco.Controls.TextCell
        Dim textCell44 As New Resco.Controls.TextCell
        Dim textCell45 As New Resco.Controls.TextCell
        Dim textCell46 As New Resco.Controls.TextCell
        Dim textCell47 As New Resco.Controls.TextCell
        Dim textCell48 As New Resco.Controls.TextCell
        Dim textCell49 As New Resco.Controls.TextCell
        Me.mwLbl_Stats = New Mooseworks.MwLabel()
        Me.mainToolBar = New System.Windows.Forms.ToolBar()
        Me.dtlV_Statistics = New Resco.Controls.DetailView()
        Me.advL_Statistics = New Resco.Controls.AdvancedList()
        Me.cmdCreateStats = New OpenNETCF.Windows.Forms.ButtonEx()
        Me.pnlStatistics = New System.Windows.Forms.Panel()
        '
        'mwLbl_Stats
        '
        Me.mwLbl_Stats.AutoSize = False
        Me.mwLbl_Stats.BackColor = System.Drawing.Color.Gray
        Me.mwLbl_Stats.BorderColor = System.Drawing.Color.Black
        Me.mwLbl_Stats.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLbl_Stats.BorderSize = CType(1, Short)
        Me.mwLbl_Stats.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLbl_Stats.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.mwLbl_Stats.MaxLimit = 0
        Me.mwLbl_Stats.MinLimit = 0
        Me.mwLbl_Stats.Size = New System.Drawing.Size(240, 18)
        Me.mwLbl_Stats.Tag = ""
        Me.mwLbl_Stats.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'dtlV_Statistics
        '
        Me.dtlV_Statistics.ForeColor = System.Drawing.SystemColors.ControlText
        ItemComboBox21.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox21.Label = "fldCustomer"
        ItemComboBox21.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox21.Name = "fldCustomer"
        ItemComboBox21.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox21.Enabled = False
        ItemTextBox21.Height = 2
        ItemTextBox21.ItemBorder = Resco.Controls.ItemBorder.None
        ItemComboBox22.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox22.Label = "fldWork"
        ItemComboBox22.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox22.Name = "fldWork"
        ItemComboBox22.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox22.Enabled = False
        ItemTextBox22.Height = 2
        ItemTextBox22.ItemBorder = Resco.Controls.ItemBorder.None
        ItemComboBox23.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox23.Label = "fldDate"
        ItemComboBox23.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox23.Name = "fldDate"
        ItemComboBox23.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtlV_Statistics.Items.Add(ItemComboBox21)
        Me.dtlV_Statistics.Items.Add(ItemTextBox21)
        Me.dtlV_Statistics.Items.Add(ItemComboBox22)
        Me.dtlV_Statistics.Items.Add(ItemTextBox22)
        Me.dtlV_Statistics.Items.Add(ItemComboBox23)
        Me.dtlV_Statistics.LabelWidth = 59
        Me.dtlV_Statistics.Location = New System.Drawing.Point(0, 20)
        Me.dtlV_Statistics.Size = New System.Drawing.Size(168, 58)
        '
        'advL_Statistics
        '
        Me.advL_Statistics.Border = False
        Me.advL_Statistics.DbConnector.SelectedTemplateIndex = 1
        Me.advL_Statistics.FooterRow = New Resco.Controls.HeaderRow(4, New String() {""})
        Me.advL_Statistics.HeaderRow = New Resco.Controls.HeaderRow(3, New String() {""})
        Me.advL_Statistics.Location = New System.Drawing.Point(0, 80)
        Me.advL_Statistics.SelectedTemplateIndex = 1
        Me.advL_Statistics.SelectionMode = Resco.Controls.SelectionMode.MultiRows
        Me.advL_Statistics.ShowFooter = True
        Me.advL_Statistics.ShowHeader = True
        Me.advL_Statistics.Size = New System.Drawing.Size(240, 190)
        ImgCell21.AutoHeight = False
        ImgCell21.AutoTransparent = True
        ImgCell21.Bounds = New System.Drawing.Rectangle(0, 0, 16, 16)
        ImgCell21.ImageList = Nothing
        ImgCell21.Name = "LadvImgNavigateDown"
        textCell28.AutoHeight = False
        textCell28.Bounds = New System.Drawing.Rectangle(20, 0, 100, 16)
        textCell28.ForeColor = System.Drawing.Color.IndianRed
        textCell28.Name = "lblCustomer"
        textCell28.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell29.AutoHeight = False
        textCell29.Bounds = New System.Drawing.Rectangle(120, 0, 110, 16)
        textCell29.CellSource.ColumnName = "fldCustomer"
        textCell29.Name = "fldCustomer"
        textCell29.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell30.AutoHeight = False
        textCell30.Bounds = New System.Drawing.Rectangle(20, 16, 100, 16)
        textCell30.ForeColor = System.Drawing.Color.IndianRed
        textCell30.Name = "lblWork"
        textCell30.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell31.AutoHeight = False
        textCell31.Bounds = New System.Drawing.Rectangle(120, 16, 110, 16)
        textCell31.CellSource.ColumnName = "fldWork"
        textCell31.Name = "fldWork"
        textCell31.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell32.AutoHeight = False
        textCell32.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        textCell32.CellSource.ConstantData = "-1"
        textCell32.ForeColor = System.Drawing.Color.IndianRed
        textCell32.Name = "lblMoney"
        textCell32.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell33.AutoHeight = False
        textCell33.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        textCell33.CellSource.ColumnIndex = 4
        textCell33.FormatString = "{0:0.00}"
        textCell33.Name = "fldNetto"
        textCell33.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell34.AutoHeight = False
        textCell34.Bounds = New System.Drawing.Rectangle(20, 32, 100, 16)
        textCell34.CellSource.ConstantData = "tst"
        textCell34.ForeColor = System.Drawing.Color.IndianRed
        textCell34.Name = "lblTime"
        textCell34.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell35.AutoHeight = False
        textCell35.Bounds = New System.Drawing.Rectangle(120, 32, 120, 16)
        textCell35.CellSource.ColumnIndex = 5
        textCell35.FormatString = "{0:0.00}"
        textCell35.Name = "fldTime"
        textCell35.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        rowTemplate21.CellTemplates.Add(ImgCell21)
        rowTemplate21.CellTemplates.Add(textCell28)
        rowTemplate21.CellTemplates.Add(textCell29)
        rowTemplate21.CellTemplates.Add(textCell30)
        rowTemplate21.CellTemplates.Add(textCell31)
        rowTemplate21.CellTemplates.Add(textCell32)
        rowTemplate21.CellTemplates.Add(textCell33)
        rowTemplate21.CellTemplates.Add(textCell34)
        rowTemplate21.CellTemplates.Add(textCell35)
        rowTemplate21.Height = 48
        rowTemplate21.Name = "advlHeader"
        imgCell22.AutoHeight = False
        imgCell22.AutoTransparent = True
        imgCell22.Bounds = New System.Drawing.Rectangle(0, 0, 16, 16)
        imgCell22.ImageList = Nothing
        imgCell22.Name = "LadvImgNavigateUp"
        textCell36.AutoHeight = False
        textCell36.Bounds = New System.Drawing.Rectangle(20, 0, 100, 16)
        textCell36.ForeColor = System.Drawing.Color.IndianRed
        textCell36.Name = "lblCustomer"
        textCell36.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell37.AutoHeight = False
        textCell37.Bounds = New System.Drawing.Rectangle(120, 0, 110, 16)
        textCell37.CellSource.ColumnName = "fldCustomer"
        textCell37.Name = "fldCustomer"
        textCell37.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell38.AutoHeight = False
        textCell38.Bounds = New System.Drawing.Rectangle(20, 16, 100, 16)
        textCell38.ForeColor = System.Drawing.Color.IndianRed
        textCell38.Name = "lblWork"
        textCell38.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell39.AutoHeight = False
        textCell39.Bounds = New System.Drawing.Rectangle(120, 16, 110, 16)
        textCell39.CellSource.ColumnName = "fldWork"
        textCell39.Name = "fldWork"
        textCell39.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell40.AutoHeight = False
        textCell40.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        textCell40.ForeColor = System.Drawing.Color.IndianRed
        textCell40.Name = "lblMoney"
        textCell40.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell41.AutoHeight = False
        textCell41.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        textCell41.CellSource.ColumnIndex = 4
        textCell41.FormatString = "{0:0.00}"
        textCell41.Name = "fldNetto"
        textCell41.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell42.AutoHeight = False
        textCell42.Bounds = New System.Drawing.Rectangle(20, 32, 100, 96)
        textCell42.ForeColor = System.Drawing.Color.IndianRed
        textCell42.Name = "lblTime"
        textCell42.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell43.AutoHeight = False
        textCell43.Bounds = New System.Drawing.Rectangle(120, 32, 50, 16)
        textCell43.CellSource.ColumnName = "fldTime"
        textCell43.FormatString = "{0:0.00}"
        textCell43.Name = "fldTime"
        textCell43.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        rowTemplate22.CellTemplates.Add(imgCell22)
        rowTemplate22.CellTemplates.Add(textCell36)
        rowTemplate22.CellTemplates.Add(textCell37)
        rowTemplate22.CellTemplates.Add(textCell38)
        rowTemplate22.CellTemplates.Add(textCell39)
        rowTemplate22.CellTemplates.Add(textCell40)
        rowTemplate22.CellTemplates.Add(textCell41)
        rowTemplate22.CellTemplates.Add(textCell42)
        rowTemplate22.CellTemplates.Add(textCell43)
        rowTemplate22.Height = 48
        rowTemplate22.Name = "advlHeaderSelected"
        textCell44.AutoHeight = False
        textCell44.Bounds = New System.Drawing.Rectangle(20, 0, 100, 16)
        textCell44.CellSource.ColumnIndex = 7
        textCell44.Name = "fldDate"
        textCell44.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell45.AutoHeight = False
        textCell45.Bounds = New System.Drawing.Rectangle(120, 0, 60, 16)
        textCell45.CellSource.ColumnIndex = 8
        textCell45.FormatString = "{0:0.00}"
        textCell45.Name = "fldTime"
        textCell45.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell46.Alignment = Resco.Controls.Alignment.BottomRight
        textCell46.AutoHeight = False
        textCell46.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        textCell46.CellSource.ColumnIndex = 6
        textCell46.FormatString = "{0:0.00}"
        textCell46.Name = "fldNetto"
        textCell46.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        rowTemplate23.CellTemplates.Add(textCell44)
        rowTemplate23.CellTemplates.Add(textCell45)
        rowTemplate23.CellTemplates.Add(textCell46)
        rowTemplate23.Name = "advlDetails"
        textCell47.AutoHeight = False
        textCell47.BackColor = System.Drawing.Color.DarkGray
        textCell47.Bounds = New System.Drawing.Rectangle(0, 0, 240, 1)
        rowTemplate24.CellTemplates.Add(textCell47)
        rowTemplate24.Height = 1
        textCell48.Alignment = Resco.Controls.Alignment.BottomRight
        textCell48.AutoHeight = False
        textCell48.Bounds = New System.Drawing.Rectangle(120, 0, 46, 16)
        textCell48.Name = "fldSumme"
        textCell48.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        textCell49.AutoHeight = False
        textCell49.Bounds = New System.Drawing.Rectangle(170, 0, -1, 16)
        textCell49.Name = "txtSumme"
        textCell49.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        rowTemplate25.CellTemplates.Add(textCell48)
        rowTemplate25.CellTemplates.Add(textCell49)
        rowTemplate25.Height = 18
        rowTemplate25.Name = "advL_Footer"
        Me.advL_Statistics.Templates.Add(rowTemplate21)
        Me.advL_Statistics.Templates.Add(rowTemplate22)
        Me.advL_Statistics.Templates.Add(rowTemplate23)
        Me.advL_Statistics.Templates.Add(rowTemplate24)
        Me.advL_Statistics.Templates.Add(rowTemplate25)
        '
        'cmdCreateStats
        '
        Me.cmdCreateStats.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdCreateStats.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdCreateStats.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdCreateStats.Location = New System.Drawing.Point(176, 20)
        Me.cmdCreateStats.Size = New System.Drawing.Size(56, 56)
        '
        'pnlStatistics
        '
        Me.pnlStatistics.BackColor = System.Drawing.Color.Transparent
        Me.pnlStatistics.Controls.Add(Me.mwLbl_Stats)
        Me.pnlStatistics.Controls.Add(Me.dtlV_Statistics)
        Me.pnlStatistics.Controls.Add(Me.cmdCreateStats)
        Me.pnlStatistics.Controls.Add(Me.advL_Statistics)
        Me.pnlStatistics.Size = New System.Drawing.Size(240, 270)
        '
        'frm_Stats
        '
        Me.ClientSize = New System.Drawing.Size(370, 416)
        Me.Controls.Add(Me.pnlStatistics)
        Me.Controls.Add(Me.mainToolBar)
        Me.Text = "myTime"

    End Sub

#End Region

End Class
