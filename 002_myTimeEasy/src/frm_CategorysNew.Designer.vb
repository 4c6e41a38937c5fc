<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_CategorysNew
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlChoice As System.Windows.Forms.Panel
    Friend WithEvents advl_Choice As Resco.Controls.AdvancedList
    Friend WithEvents cmdChoiceBack As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdChoiceNew As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents mwLbl_ChoiceHeader As Mooseworks.MwLabel
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents pnlInsertChoice As System.Windows.Forms.Panel
    Friend WithEvents mwTxtChoiceNewValue As Mooseworks.MwTextBox
    Friend WithEvents mwLbl_InsertChoiceData As Mooseworks.MwLabel
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolBar_Control As System.Windows.Forms.ToolBar
    Friend WithEvents imgLst_AdvList As System.Windows.Forms.ImageList
    Friend WithEvents imgLst_AdvList16 As System.Windows.Forms.ImageList
    Friend WithEvents mwLbl_OptionalChoiceData As Mooseworks.MwLabel
    Friend WithEvents inputPanel As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlCustomer As System.Windows.Forms.Panel
    Friend WithEvents pnlWork As System.Windows.Forms.Panel
    Friend WithEvents cmdStandard As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents dtlvWorkEdit As Resco.Controls.DetailView
    Friend WithEvents dtlvCustomerEdit As Resco.Controls.DetailView
    Friend WithEvents mwLblb_new As Mooseworks.MwLabel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_CategorysNew))
        Dim tmplControl As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim ImageCell10 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell6 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim SeparatorCell1 As Resco.Controls.SeparatorCell = New Resco.Controls.SeparatorCell
        Dim TextCell8 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell12 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim tmplData As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell5 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell4 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell3 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell5 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell6 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell1 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim tmplData16 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell15 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell11 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell14 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ImageCell3 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell7 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell8 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim ImageCell2 As Resco.Controls.ImageCell = New Resco.Controls.ImageCell
        Dim TextCell16 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell10 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemCheckBox1 As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Dim ItemTextBox2 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemTextBox3 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemTextBox4 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemCheckBox2 As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Dim ItemTextBox5 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemCheckBox3 As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Me.imgLst_AdvList = New System.Windows.Forms.ImageList
        Me.imgLst_AdvList16 = New System.Windows.Forms.ImageList
        Me.pnlChoice = New System.Windows.Forms.Panel
        Me.advl_Choice = New Resco.Controls.AdvancedList
        Me.cmdChoiceBack = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdChoiceNew = New OpenNETCF.Windows.Forms.ButtonEx
        Me.mwLbl_ChoiceHeader = New Mooseworks.MwLabel
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.pnlInsertChoice = New System.Windows.Forms.Panel
        Me.mwLbl_OptionalChoiceData = New Mooseworks.MwLabel
        Me.mwLbl_InsertChoiceData = New Mooseworks.MwLabel
        Me.mwTxtChoiceNewValue = New Mooseworks.MwTextBox
        Me.mwLblb_new = New Mooseworks.MwLabel
        Me.toolBar_Control = New System.Windows.Forms.ToolBar
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.inputPanel = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlCustomer = New System.Windows.Forms.Panel
        Me.dtlvCustomerEdit = New Resco.Controls.DetailView
        Me.pnlWork = New System.Windows.Forms.Panel
        Me.dtlvWorkEdit = New Resco.Controls.DetailView
        Me.cmdStandard = New OpenNETCF.Windows.Forms.ButtonEx
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.imgLst_AdvList.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.imgLst_AdvList.ImageSize = New System.Drawing.Size(24, 24)
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource14"), System.Drawing.Image))
        Me.imgLst_AdvList16.Images.Add(CType(resources.GetObject("resource15"), System.Drawing.Image))
        Me.imgLst_AdvList16.ImageSize = New System.Drawing.Size(16, 16)
        '
        'pnlChoice
        '
        Me.pnlChoice.BackColor = System.Drawing.Color.LightGray
        Me.pnlChoice.Controls.Add(Me.advl_Choice)
        Me.pnlChoice.Controls.Add(Me.cmdChoiceBack)
        Me.pnlChoice.Controls.Add(Me.cmdChoiceNew)
        Me.pnlChoice.Controls.Add(Me.mwLbl_ChoiceHeader)
        Me.pnlChoice.Size = New System.Drawing.Size(240, 270)
        '
        'advl_Choice
        '
        Me.advl_Choice.Border = False
        Me.advl_Choice.Location = New System.Drawing.Point(4, 55)
        Me.advl_Choice.SelectionMode = CType(2, Resco.Controls.SelectionMode)
        Me.advl_Choice.Size = New System.Drawing.Size(230, 201)
        tmplControl.BackColor = System.Drawing.Color.Transparent
        ImageCell10.AutoHeight = False
        ImageCell10.AutoTransparent = True
        ImageCell10.Bounds = New System.Drawing.Rectangle(4, 4, 28, 28)
        ImageCell10.CellSource.ConstantData = "0"
        ImageCell10.ImageIndex = 0
        ImageCell10.ImageList = Nothing
        TextCell6.AutoHeight = False
        TextCell6.Bounds = New System.Drawing.Rectangle(28, 10, 60, 28)
        TextCell6.CellSource.ConstantData = "zurück"
        TextCell6.Name = "back"
        TextCell6.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        SeparatorCell1.AutoHeight = False
        SeparatorCell1.Bounds = New System.Drawing.Rectangle(74, 2, 4, 28)
        TextCell8.AutoHeight = False
        TextCell8.Bounds = New System.Drawing.Rectangle(90, 10, -1, 16)
        TextCell8.CellSource.ConstantData = "neu"
        TextCell8.Name = "newEntry"
        TextCell8.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell12.AutoHeight = False
        ImageCell12.AutoTransparent = True
        ImageCell12.Bounds = New System.Drawing.Rectangle(120, 4, 28, 28)
        ImageCell12.CellSource.ConstantData = "1"
        ImageCell12.ImageIndex = 1
        ImageCell12.ImageList = Nothing
        tmplControl.CellTemplates.Add(ImageCell10)
        tmplControl.CellTemplates.Add(TextCell6)
        tmplControl.CellTemplates.Add(SeparatorCell1)
        tmplControl.CellTemplates.Add(TextCell8)
        tmplControl.CellTemplates.Add(ImageCell12)
        tmplControl.Height = 0
        tmplControl.Name = "tmplControl"
        tmplData.BackColor = System.Drawing.Color.Transparent
        TextCell5.AutoHeight = False
        TextCell5.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell5.Name = "choiceKey"
        TextCell5.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell4.AutoHeight = False
        ImageCell4.AutoTransparent = True
        ImageCell4.Bounds = New System.Drawing.Rectangle(0, 2, 28, 28)
        ImageCell4.CellSource.ConstantData = "4"
        ImageCell4.ImageIndex = 4
        ImageCell4.ImageList = Me.imgLst_AdvList
        TextCell3.AutoHeight = False
        TextCell3.Bounds = New System.Drawing.Rectangle(28, 8, 100, 20)
        TextCell3.Name = "choiceName"
        TextCell3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell5.AutoHeight = False
        ImageCell5.AutoTransparent = True
        ImageCell5.Bounds = New System.Drawing.Rectangle(170, 2, 28, 28)
        ImageCell5.CellSource.ConstantData = "2"
        ImageCell5.ImageIndex = 2
        ImageCell5.ImageList = Me.imgLst_AdvList
        ImageCell6.AutoHeight = False
        ImageCell6.AutoTransparent = True
        ImageCell6.Bounds = New System.Drawing.Rectangle(202, 2, 28, 28)
        ImageCell6.CellSource.ConstantData = "3"
        ImageCell6.ImageIndex = 3
        ImageCell6.ImageList = Me.imgLst_AdvList
        ImageCell1.AutoHeight = False
        ImageCell1.AutoTransparent = True
        ImageCell1.Bounds = New System.Drawing.Rectangle(140, 2, 28, 28)
        ImageCell1.CellSource.ColumnIndex = 5
        ImageCell1.ImageList = Me.imgLst_AdvList
        ImageCell1.Name = "Standard"
        tmplData.CellTemplates.Add(TextCell5)
        tmplData.CellTemplates.Add(ImageCell4)
        tmplData.CellTemplates.Add(TextCell3)
        tmplData.CellTemplates.Add(ImageCell5)
        tmplData.CellTemplates.Add(ImageCell6)
        tmplData.CellTemplates.Add(ImageCell1)
        tmplData.Height = 30
        tmplData.Name = "tmplData"
        TextCell15.AutoHeight = False
        TextCell15.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell15.Name = "choiceKey"
        ImageCell11.AutoHeight = False
        ImageCell11.AutoTransparent = True
        ImageCell11.Bounds = New System.Drawing.Rectangle(0, 0, 20, 20)
        ImageCell11.CellSource.ConstantData = "14"
        ImageCell11.ImageIndex = 14
        ImageCell11.ImageList = Nothing
        TextCell14.AutoHeight = False
        TextCell14.Bounds = New System.Drawing.Rectangle(22, 2, 100, 18)
        TextCell14.Name = "choiceName"
        TextCell14.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ImageCell3.AutoHeight = False
        ImageCell3.AutoTransparent = True
        ImageCell3.Bounds = New System.Drawing.Rectangle(180, 0, 20, 20)
        ImageCell3.CellSource.ConstantData = "2"
        ImageCell3.ImageIndex = 2
        ImageCell3.ImageList = Nothing
        ImageCell7.AutoHeight = False
        ImageCell7.AutoTransparent = True
        ImageCell7.Bounds = New System.Drawing.Rectangle(202, 0, 20, 20)
        ImageCell7.CellSource.ConstantData = "3"
        ImageCell7.ImageIndex = 3
        ImageCell7.ImageList = Nothing
        ImageCell8.AutoHeight = False
        ImageCell8.AutoTransparent = True
        ImageCell8.Bounds = New System.Drawing.Rectangle(158, 0, 20, 20)
        ImageCell8.CellSource.ColumnIndex = 5
        ImageCell8.ImageList = Me.imgLst_AdvList16
        ImageCell8.Name = "Standard"
        ImageCell2.AutoHeight = False
        ImageCell2.AutoTransparent = True
        ImageCell2.Bounds = New System.Drawing.Rectangle(138, 0, 20, 20)
        ImageCell2.CellSource.ConstantData = "-1"
        ImageCell2.ImageList = Nothing
        TextCell16.AutoHeight = False
        TextCell16.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell16.Name = "fldBetrag"
        TextCell10.AutoHeight = False
        TextCell10.Bounds = New System.Drawing.Rectangle(0, 0, 0, 0)
        TextCell10.Name = "fldInvoice"
        TextCell10.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        tmplData16.CellTemplates.Add(TextCell15)
        tmplData16.CellTemplates.Add(ImageCell11)
        tmplData16.CellTemplates.Add(TextCell14)
        tmplData16.CellTemplates.Add(ImageCell3)
        tmplData16.CellTemplates.Add(ImageCell7)
        tmplData16.CellTemplates.Add(ImageCell8)
        tmplData16.CellTemplates.Add(ImageCell2)
        tmplData16.CellTemplates.Add(TextCell16)
        tmplData16.CellTemplates.Add(TextCell10)
        tmplData16.Height = 20
        tmplData16.Name = "tmplData16"
        Me.advl_Choice.Templates.Add(tmplControl)
        Me.advl_Choice.Templates.Add(tmplData)
        Me.advl_Choice.Templates.Add(tmplData16)
        '
        'cmdChoiceBack
        '
        Me.cmdChoiceBack.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdChoiceBack.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdChoiceBack.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdChoiceBack.Location = New System.Drawing.Point(4, 4)
        Me.cmdChoiceBack.Size = New System.Drawing.Size(112, 28)
        Me.cmdChoiceBack.Text = "zur"
        '
        'cmdChoiceNew
        '
        Me.cmdChoiceNew.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdChoiceNew.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdChoiceNew.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdChoiceNew.Location = New System.Drawing.Point(122, 4)
        Me.cmdChoiceNew.Size = New System.Drawing.Size(112, 28)
        Me.cmdChoiceNew.Text = "  neu"
        '
        'mwLbl_ChoiceHeader
        '
        Me.mwLbl_ChoiceHeader.AutoSize = False
        Me.mwLbl_ChoiceHeader.BackColor = System.Drawing.Color.Gray
        Me.mwLbl_ChoiceHeader.BorderColor = System.Drawing.Color.Black
        Me.mwLbl_ChoiceHeader.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLbl_ChoiceHeader.BorderSize = CType(1, Short)
        Me.mwLbl_ChoiceHeader.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLbl_ChoiceHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.mwLbl_ChoiceHeader.Location = New System.Drawing.Point(4, 36)
        Me.mwLbl_ChoiceHeader.MaxLimit = 0
        Me.mwLbl_ChoiceHeader.MinLimit = 0
        Me.mwLbl_ChoiceHeader.Size = New System.Drawing.Size(230, 18)
        Me.mwLbl_ChoiceHeader.Tag = ""
        Me.mwLbl_ChoiceHeader.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'pnlInsertChoice
        '
        Me.pnlInsertChoice.Controls.Add(Me.mwLbl_OptionalChoiceData)
        Me.pnlInsertChoice.Controls.Add(Me.mwLbl_InsertChoiceData)
        Me.pnlInsertChoice.Controls.Add(Me.mwTxtChoiceNewValue)
        Me.pnlInsertChoice.Controls.Add(Me.mwLblb_new)
        Me.pnlInsertChoice.Location = New System.Drawing.Point(256, 0)
        Me.pnlInsertChoice.Size = New System.Drawing.Size(240, 272)
        '
        'mwLbl_OptionalChoiceData
        '
        Me.mwLbl_OptionalChoiceData.AutoSize = False
        Me.mwLbl_OptionalChoiceData.BackColor = System.Drawing.Color.Gray
        Me.mwLbl_OptionalChoiceData.BorderColor = System.Drawing.Color.Black
        Me.mwLbl_OptionalChoiceData.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLbl_OptionalChoiceData.BorderSize = CType(1, Short)
        Me.mwLbl_OptionalChoiceData.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLbl_OptionalChoiceData.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.mwLbl_OptionalChoiceData.Location = New System.Drawing.Point(4, 56)
        Me.mwLbl_OptionalChoiceData.MaxLimit = 0
        Me.mwLbl_OptionalChoiceData.MinLimit = 0
        Me.mwLbl_OptionalChoiceData.Size = New System.Drawing.Size(232, 18)
        Me.mwLbl_OptionalChoiceData.Tag = ""
        Me.mwLbl_OptionalChoiceData.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'mwLbl_InsertChoiceData
        '
        Me.mwLbl_InsertChoiceData.AutoSize = False
        Me.mwLbl_InsertChoiceData.BackColor = System.Drawing.Color.Gray
        Me.mwLbl_InsertChoiceData.BorderColor = System.Drawing.Color.Black
        Me.mwLbl_InsertChoiceData.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLbl_InsertChoiceData.BorderSize = CType(1, Short)
        Me.mwLbl_InsertChoiceData.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLbl_InsertChoiceData.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.mwLbl_InsertChoiceData.Location = New System.Drawing.Point(4, 8)
        Me.mwLbl_InsertChoiceData.MaxLimit = 0
        Me.mwLbl_InsertChoiceData.MinLimit = 0
        Me.mwLbl_InsertChoiceData.Size = New System.Drawing.Size(232, 18)
        Me.mwLbl_InsertChoiceData.Tag = ""
        Me.mwLbl_InsertChoiceData.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'mwTxtChoiceNewValue
        '
        Me.mwTxtChoiceNewValue.AcceptsReturn = False
        Me.mwTxtChoiceNewValue.AcceptsTab = False
        Me.mwTxtChoiceNewValue.AutoSize = False
        Me.mwTxtChoiceNewValue.BorderColor = System.Drawing.Color.Black
        Me.mwTxtChoiceNewValue.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwTxtChoiceNewValue.BorderSize = CType(1, Short)
        Me.mwTxtChoiceNewValue.BorderStyle = CType(3, Mooseworks.MwBorderStyle)
        Me.mwTxtChoiceNewValue.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.mwTxtChoiceNewValue.Location = New System.Drawing.Point(104, 32)
        Me.mwTxtChoiceNewValue.MaxLength = 100
        Me.mwTxtChoiceNewValue.MaxLimit = 0
        Me.mwTxtChoiceNewValue.MinLimit = 0
        Me.mwTxtChoiceNewValue.Multiline = False
        Me.mwTxtChoiceNewValue.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.mwTxtChoiceNewValue.ReadOnlyText = False
        Me.mwTxtChoiceNewValue.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.mwTxtChoiceNewValue.Size = New System.Drawing.Size(128, 20)
        Me.mwTxtChoiceNewValue.Tag = ""
        Me.mwTxtChoiceNewValue.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.mwTxtChoiceNewValue.WordWrap = True
        '
        'mwLblb_new
        '
        Me.mwLblb_new.AutoSize = False
        Me.mwLblb_new.BorderColor = System.Drawing.Color.Black
        Me.mwLblb_new.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLblb_new.BorderSize = CType(1, Short)
        Me.mwLblb_new.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLblb_new.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.mwLblb_new.Location = New System.Drawing.Point(8, 32)
        Me.mwLblb_new.MaxLimit = 0
        Me.mwLblb_new.MinLimit = 0
        Me.mwLblb_new.Size = New System.Drawing.Size(88, 16)
        Me.mwLblb_new.Tag = ""
        Me.mwLblb_new.Text = "mwLbl_new"
        Me.mwLblb_new.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'toolBar_Control
        '
        Me.toolBar_Control.Buttons.Add(Me.ToolBarButton1)
        Me.toolBar_Control.Buttons.Add(Me.ToolBarButton2)
        Me.toolBar_Control.Buttons.Add(Me.ToolBarButton3)
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        '
        'pnlCustomer
        '
        Me.pnlCustomer.Controls.Add(Me.dtlvCustomerEdit)
        Me.pnlCustomer.Location = New System.Drawing.Point(0, 288)
        Me.pnlCustomer.Size = New System.Drawing.Size(236, 192)
        '
        'dtlvCustomerEdit
        '
        Me.dtlvCustomerEdit.ForeColor = System.Drawing.SystemColors.ControlText
        ItemTextBox1.Enabled = False
        ItemTextBox1.Height = 4
        ItemTextBox1.ItemBorder = Resco.Controls.ItemBorder.None
        ItemCheckBox1.Height = 20
        ItemCheckBox1.ItemBorder = Resco.Controls.ItemBorder.None
        ItemCheckBox1.Label = "fldStandard"
        ItemCheckBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemCheckBox1.Name = "fldStandard"
        ItemCheckBox1.Text = ""
        ItemCheckBox1.ThreeState = False
        ItemTextBox2.Enabled = False
        ItemTextBox2.Height = 4
        ItemTextBox2.ItemBorder = Resco.Controls.ItemBorder.None
        ItemTextBox3.Label = "fldLastName"
        ItemTextBox3.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox3.MaxLength = 100
        ItemTextBox3.Name = "fldLastName"
        ItemTextBox3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox4.Enabled = False
        ItemTextBox4.Height = 4
        ItemTextBox4.ItemBorder = Resco.Controls.ItemBorder.None
        ItemCheckBox2.Label = "fldArbeit"
        ItemCheckBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemCheckBox2.Name = "fldArbeit"
        ItemCheckBox2.QuickChange = True
        ItemCheckBox2.Text = ""
        ItemCheckBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemCheckBox2.ThreeState = False
        Me.dtlvCustomerEdit.Items.Add(ItemTextBox1)
        Me.dtlvCustomerEdit.Items.Add(ItemCheckBox1)
        Me.dtlvCustomerEdit.Items.Add(ItemTextBox2)
        Me.dtlvCustomerEdit.Items.Add(ItemTextBox3)
        Me.dtlvCustomerEdit.Items.Add(ItemTextBox4)
        Me.dtlvCustomerEdit.Items.Add(ItemCheckBox2)
        Me.dtlvCustomerEdit.LabelWidth = 87
        Me.dtlvCustomerEdit.Location = New System.Drawing.Point(8, 8)
        Me.dtlvCustomerEdit.Size = New System.Drawing.Size(224, 88)
        '
        'pnlWork
        '
        Me.pnlWork.Controls.Add(Me.dtlvWorkEdit)
        Me.pnlWork.Location = New System.Drawing.Point(256, 288)
        Me.pnlWork.Size = New System.Drawing.Size(236, 136)
        '
        'dtlvWorkEdit
        '
        Me.dtlvWorkEdit.ForeColor = System.Drawing.SystemColors.ControlText
        ItemTextBox5.Enabled = False
        ItemTextBox5.Height = 4
        ItemTextBox5.ItemBorder = Resco.Controls.ItemBorder.None
        ItemCheckBox3.Height = 20
        ItemCheckBox3.ItemBorder = Resco.Controls.ItemBorder.None
        ItemCheckBox3.Label = "fldStandard"
        ItemCheckBox3.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemCheckBox3.Name = "fldStandard"
        ItemCheckBox3.Text = ""
        ItemCheckBox3.ThreeState = False
        Me.dtlvWorkEdit.Items.Add(ItemTextBox5)
        Me.dtlvWorkEdit.Items.Add(ItemCheckBox3)
        Me.dtlvWorkEdit.LabelWidth = 87
        Me.dtlvWorkEdit.Location = New System.Drawing.Point(8, 8)
        Me.dtlvWorkEdit.Size = New System.Drawing.Size(224, 112)
        '
        'cmdStandard
        '
        Me.cmdStandard.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdStandard.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdStandard.Location = New System.Drawing.Point(504, 16)
        Me.cmdStandard.Size = New System.Drawing.Size(20, 20)
        '
        'frm_CategorysNew
        '
        Me.ClientSize = New System.Drawing.Size(240, 298)
        Me.Controls.Add(Me.pnlChoice)
        Me.Controls.Add(Me.pnlInsertChoice)
        Me.Controls.Add(Me.pnlCustomer)
        Me.Controls.Add(Me.pnlWork)
        Me.Controls.Add(Me.cmdStandard)
        Me.Controls.Add(Me.toolBar_Control)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "myTime"

    End Sub

#End Region

End Class
