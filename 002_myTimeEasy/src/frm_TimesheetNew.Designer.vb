Partial Class frm_TimesheetNew
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents pnlDuplicateDay As System.Windows.Forms.Panel
    Friend WithEvents toolBar_Control As System.Windows.Forms.ToolBar
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmdChoice_customer As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents dtlV_Duplicate As Resco.Controls.DetailView
    Friend WithEvents inputPanel As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents mwLbl_TimesheetNewHeader As Mooseworks.MwLabel
    Friend WithEvents pnlTimesheetNew As System.Windows.Forms.Panel
    Friend WithEvents dtlV_newTime As Resco.Controls.DetailView
    Friend WithEvents cmdChoice_work As OpenNETCF.Windows.Forms.ButtonEx

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich
    'Das Bearbeiten ist mit diesem nicht möglich.  Hier können allgemeine Änderungen der MDI-form vorgenommen werden.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim ItemDateTime1 As Resco.Controls.ItemDateTime = New Resco.Controls.ItemDateTime
        Dim ItemDateTime2 As Resco.Controls.ItemDateTime = New Resco.Controls.ItemDateTime
        Dim ItemComboBox1 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim ItemDateTime3 As Resco.Controls.ItemDateTime
        Dim ItemDateTime4 As Resco.Controls.ItemDateTime
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemTextBox2 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemTextBox3 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemTextBox4 As Resco.Controls.ItemTextBox
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frm_TimesheetNew))
        ItemDateTime3 = New Resco.Controls.ItemDateTime
        ItemTextBox4 = New Resco.Controls.ItemTextBox
        ItemDateTime4 = New Resco.Controls.ItemDateTime
        Me.dtlV_newTime = New Resco.Controls.DetailView
        Me.pnlTimesheetNew = New System.Windows.Forms.Panel
        Me.mwLbl_TimesheetNewHeader = New Mooseworks.MwLabel
        Me.cmdChoice_customer = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdChoice_work = New OpenNETCF.Windows.Forms.ButtonEx
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.toolBar_Control = New System.Windows.Forms.ToolBar
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.inputPanel = New Microsoft.WindowsCE.Forms.InputPanel
        Me.pnlDuplicateDay = New System.Windows.Forms.Panel
        Me.dtlV_Duplicate = New Resco.Controls.DetailView
        Me.dtlV_newTime.BackColor = System.Drawing.Color.Cornsilk
        Me.dtlV_newTime.ForeColor = System.Drawing.SystemColors.ControlText
        ItemDateTime1.Height = 18
        ItemDateTime1.Label = "from"
        ItemDateTime1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemDateTime1.Name = "DateTimeFrom"
        ItemDateTime1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemDateTime2.Height = 18
        ItemDateTime2.Label = "to"
        ItemDateTime2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemDateTime2.Name = "DateTimeTo"
        ItemDateTime2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Height = 18
        ItemComboBox1.Label = "fldBreak"
        ItemComboBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Name = "fldBreak"
        ItemComboBox1.SelectedIndex = 0
        ItemComboBox1.StringData = New String() {"00:00", "00:15", "00:30", "00:45", "01:00", "01:15", "01:30", "01:45", "02:00", "02:15", "02:30", "02:45", "03:00", "03:15", "03:30", "03:45", "04:00", "04:15", "04:30", "04:45", "05:00", "05:15", "05:30", "05:45", "06:00", "06:15", "06:30", "06:45", "07:00", "07:15", "07:30", "07:45", "08:00", "08:15", "08:30", "08:45", "09:00", "09:15", "09:30", "09:45", "10:00", "10:15", "10:30", "10:45", "11:00", "11:15", "11:30", "11:45", "12:00", "12:15", "12:30", "12:45", "13:00", "13:15", "13:30", "13:45", "14:00", "14:15", "14:30", "14:45", "15:00", "15:15", "15:30", "15:45", "16:00", "16:15", "16:30", "16:45", "17:00", "17:15", "17:30", "17:45", "18:00", "18:15", "18:30", "18:45", "19:00", "19:15", "19:30", "19:45", "20:00", "20:15", "20:30", "20:45", "21:00", "21:15", "21:30", "21:45", "22:00", "22:15", "22:30", "22:45", "23:00", "23:15", "23:30", "23:45", "24:00"}
        ItemComboBox1.Text = "00:00"
        ItemComboBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.Enabled = False
        ItemTextBox1.Height = 18
        ItemTextBox1.Label = "Customer"
        ItemTextBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.MaxLength = 100
        ItemTextBox1.Name = "Customer"
        ItemTextBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.Enabled = False
        ItemTextBox2.Height = 18
        ItemTextBox2.Label = "Work"
        ItemTextBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.MaxLength = 100
        ItemTextBox2.Name = "Work"
        ItemTextBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox3.Height = 18
        ItemTextBox3.Label = "description"
        ItemTextBox3.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox3.MaxLength = 200
        ItemTextBox3.MultiLine = True
        ItemTextBox3.Name = "description"
        ItemTextBox3.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        ItemTextBox3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtlV_newTime.Items.Add(ItemDateTime1)
        Me.dtlV_newTime.Items.Add(ItemDateTime2)
        Me.dtlV_newTime.Items.Add(ItemComboBox1)
        Me.dtlV_newTime.Items.Add(ItemTextBox1)
        Me.dtlV_newTime.Items.Add(ItemTextBox2)
        Me.dtlV_newTime.Items.Add(ItemTextBox3)
        Me.dtlV_newTime.LabelWidth = 74
        Me.dtlV_newTime.Location = New System.Drawing.Point(0, 24)
        Me.dtlV_newTime.SeparatorWidth = 4
        Me.dtlV_newTime.Size = New System.Drawing.Size(240, 208)
        Me.pnlTimesheetNew.Controls.Add(Me.mwLbl_TimesheetNewHeader)
        Me.pnlTimesheetNew.Controls.Add(Me.cmdChoice_customer)
        Me.pnlTimesheetNew.Controls.Add(Me.cmdChoice_work)
        Me.pnlTimesheetNew.Controls.Add(Me.dtlV_newTime)
        Me.pnlTimesheetNew.Size = New System.Drawing.Size(240, 240)
        Me.mwLbl_TimesheetNewHeader.AutoSize = False
        Me.mwLbl_TimesheetNewHeader.BackColor = System.Drawing.Color.LightGray
        Me.mwLbl_TimesheetNewHeader.BorderColor = System.Drawing.Color.Black
        Me.mwLbl_TimesheetNewHeader.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLbl_TimesheetNewHeader.BorderSize = CType(1, Short)
        Me.mwLbl_TimesheetNewHeader.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLbl_TimesheetNewHeader.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.mwLbl_TimesheetNewHeader.Location = New System.Drawing.Point(0, 2)
        Me.mwLbl_TimesheetNewHeader.MaxLimit = 0
        Me.mwLbl_TimesheetNewHeader.MinLimit = 0
        Me.mwLbl_TimesheetNewHeader.Size = New System.Drawing.Size(240, 18)
        Me.mwLbl_TimesheetNewHeader.Tag = ""
        Me.mwLbl_TimesheetNewHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdChoice_customer.BackColor = System.Drawing.Color.Transparent
        Me.cmdChoice_customer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdChoice_customer.Image = CType(resources.GetObject("cmdChoice_customer.Image"), System.Drawing.Image)
        Me.cmdChoice_customer.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdChoice_customer.Location = New System.Drawing.Point(217, 80)
        Me.cmdChoice_customer.Size = New System.Drawing.Size(16, 16)
        Me.cmdChoice_work.BackColor = System.Drawing.Color.Transparent
        Me.cmdChoice_work.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdChoice_work.Image = CType(resources.GetObject("cmdChoice_work.Image"), System.Drawing.Image)
        Me.cmdChoice_work.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdChoice_work.Location = New System.Drawing.Point(217, 98)
        Me.cmdChoice_work.Size = New System.Drawing.Size(16, 16)
        Me.toolBar_Control.Buttons.Add(Me.ToolBarButton1)
        Me.toolBar_Control.Buttons.Add(Me.ToolBarButton2)
        Me.toolBar_Control.Buttons.Add(Me.ToolBarButton3)
        Me.pnlDuplicateDay.Controls.Add(Me.dtlV_Duplicate)
        Me.pnlDuplicateDay.Location = New System.Drawing.Point(264, 0)
        Me.pnlDuplicateDay.Size = New System.Drawing.Size(240, 240)
        Me.dtlV_Duplicate.BackColor = System.Drawing.Color.Cornsilk
        Me.dtlV_Duplicate.ForeColor = System.Drawing.SystemColors.ControlText
        ItemDateTime3.DateTimeStyle = Resco.Controls.RescoDateTimePickerStyle.Time
        ItemDateTime3.Height = 20
        ItemDateTime3.Label = "from"
        ItemDateTime3.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemDateTime3.Name = "DateTimeFrom"
        ItemDateTime3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox4.Enabled = False
        ItemTextBox4.Height = 4
        ItemTextBox4.ItemBorder = Resco.Controls.ItemBorder.None
        ItemTextBox4.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox4.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemDateTime4.DateTimeStyle = Resco.Controls.RescoDateTimePickerStyle.Time
        ItemDateTime4.Label = "to"
        ItemDateTime4.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemDateTime4.Name = "DateTimeTo"
        ItemDateTime4.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtlV_Duplicate.Items.Add(ItemDateTime3)
        Me.dtlV_Duplicate.Items.Add(ItemTextBox4)
        Me.dtlV_Duplicate.Items.Add(ItemDateTime4)
        Me.dtlV_Duplicate.LabelWidth = 125
        Me.dtlV_Duplicate.Location = New System.Drawing.Point(0, 2)
        Me.dtlV_Duplicate.Size = New System.Drawing.Size(240, 81)
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.pnlDuplicateDay)
        Me.Controls.Add(Me.pnlTimesheetNew)
        Me.Controls.Add(Me.toolBar_Control)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False

    End Sub

End Class
