Partial Class frm_Settings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mwLbl_Settings As Mooseworks.MwLabel
    Friend WithEvents mainToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents dtlvSettingsEdit As Resco.Controls.DetailView
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim ItemTextBox3 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemComboBox1 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim ItemTextBox5 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemCheckBox2 As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemCheckBox1 As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Dim ItemTextBox2 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemComboBox2 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox
        Dim ItemTextBox4 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Dim ItemCheckBox3 As Resco.Controls.ItemCheckBox = New Resco.Controls.ItemCheckBox
        Me.mwLbl_Settings = New Mooseworks.MwLabel
        Me.mainToolBar = New System.Windows.Forms.ToolBar
        Me.dtlvSettingsEdit = New Resco.Controls.DetailView
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'mwLbl_Settings
        '
        Me.mwLbl_Settings.AutoSize = False
        Me.mwLbl_Settings.BackColor = System.Drawing.Color.Gray
        Me.mwLbl_Settings.BorderColor = System.Drawing.Color.Black
        Me.mwLbl_Settings.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLbl_Settings.BorderSize = 1
        Me.mwLbl_Settings.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLbl_Settings.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.mwLbl_Settings.Location = New System.Drawing.Point(0, 8)
        Me.mwLbl_Settings.MaxLimit = 0
        Me.mwLbl_Settings.MinLimit = 0
        Me.mwLbl_Settings.Size = New System.Drawing.Size(240, 18)
        Me.mwLbl_Settings.Tag = ""
        Me.mwLbl_Settings.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'dtlvSettingsEdit
        '
        Me.dtlvSettingsEdit.ForeColor = System.Drawing.SystemColors.ControlText
        ItemTextBox3.Enabled = False
        ItemTextBox3.Height = 4
        ItemTextBox3.ItemBorder = Resco.Controls.ItemBorder.None
        ItemComboBox1.Label = "fldPlanzeit"
        ItemComboBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Name = "fldPlanzeit"
        ItemComboBox1.StringData = New String() {"00:00", "00:15", "00:30", "00:45", "01:00", "01:15", "01:30", "01:45", "02:00", "02:15", "02:30", "02:45", "03:00", "03:15", "03:30", "03:45", "04:00", "04:15", "04:30", "04:45", "05:00", "05:15", "05:30", "05:45", "06:00", "06:15", "06:30", "06:45", "07:00", "07:15", "07:30", "07:45", "08:00", "08:15", "08:30", "08:45", "09:00", "09:15", "09:30", "09:45", "10:00", "10:15", "10:30", "10:45", "11:00", "11:15", "11:30", "11:45", "12:00", "12:15", "12:30", "12:45", "13:00", "13:15", "13:30", "13:45", "14:00", "14:15", "14:30", "14:4" & _
                "5", "15:00", "15:15", "15:30", "15:45", "16:00", "16:15", "16:30", "16:45", "17:00", "17:15", "17:30", "17:45", "18:00", "18:15", "18:30", "18:45", "19:00", "19:15", "19:30", "19:45", "20:00", "20:15", "20:30", "20:45", "21:00", "21:15", "21:30", "21:45", "22:00", "22:15", "22:30", "22:45", "23:00", "23:15", "23:30", "23:45", "24:00"}
        ItemComboBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox5.Enabled = False
        ItemTextBox5.Height = 4
        ItemTextBox5.ItemBorder = Resco.Controls.ItemBorder.None
        ItemCheckBox2.Label = "fldSamstag"
        ItemCheckBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemCheckBox2.Name = "fldSamstag"
        ItemCheckBox2.QuickChange = True
        ItemCheckBox2.Text = ""
        ItemCheckBox2.ThreeState = False
        ItemTextBox1.Enabled = False
        ItemTextBox1.Height = 4
        ItemTextBox1.ItemBorder = Resco.Controls.ItemBorder.None
        ItemCheckBox1.Label = "fldSonntag"
        ItemCheckBox1.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemCheckBox1.Name = "fldSonntag"
        ItemCheckBox1.QuickChange = True
        ItemCheckBox1.Text = ""
        ItemCheckBox1.ThreeState = False
        ItemTextBox2.Enabled = False
        ItemTextBox2.Height = 4
        ItemTextBox2.ItemBorder = Resco.Controls.ItemBorder.None
        ItemComboBox2.Label = "fldBreak"
        ItemComboBox2.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemComboBox2.Name = "fldBreak"
        ItemComboBox2.StringData = New String() {"00:00", "00:15", "00:30", "00:45", "01:00", "01:15", "01:30", "01:45", "02:00", "02:15", "02:30", "02:45", "03:00", "03:15", "03:30", "03:45", "04:00", "04:15", "04:30", "04:45", "05:00", "05:15", "05:30", "05:45", "06:00", "06:15", "06:30", "06:45", "07:00", "07:15", "07:30", "07:45", "08:00", "08:15", "08:30", "08:45", "09:00", "09:15", "09:30", "09:45", "10:00", "10:15", "10:30", "10:45", "11:00", "11:15", "11:30", "11:45", "12:00", "12:15", "12:30", "12:45", "13:00", "13:15", "13:30", "13:45", "14:00", "14:15", "14:30", "14:4" & _
                "5", "15:00", "15:15", "15:30", "15:45", "16:00", "16:15", "16:30", "16:45", "17:00", "17:15", "17:30", "17:45", "18:00", "18:15", "18:30", "18:45", "19:00", "19:15", "19:30", "19:45", "20:00", "20:15", "20:30", "20:45", "21:00", "21:15", "21:30", "21:45", "22:00", "22:15", "22:30", "22:45", "23:00", "23:15", "23:30", "23:45", "24:00"}
        ItemComboBox2.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemTextBox4.Enabled = False
        ItemTextBox4.Height = 4
        ItemTextBox4.ItemBorder = Resco.Controls.ItemBorder.None
        ItemCheckBox3.Label = "fldSound"
        ItemCheckBox3.LabelFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemCheckBox3.Name = "fldSound"
        ItemCheckBox3.QuickChange = True
        ItemCheckBox3.Text = ""
        ItemCheckBox3.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        ItemCheckBox3.ThreeState = False
        Me.dtlvSettingsEdit.Items.Add(ItemTextBox3)
        Me.dtlvSettingsEdit.Items.Add(ItemComboBox1)
        Me.dtlvSettingsEdit.Items.Add(ItemTextBox5)
        Me.dtlvSettingsEdit.Items.Add(ItemCheckBox2)
        Me.dtlvSettingsEdit.Items.Add(ItemTextBox1)
        Me.dtlvSettingsEdit.Items.Add(ItemCheckBox1)
        Me.dtlvSettingsEdit.Items.Add(ItemTextBox2)
        Me.dtlvSettingsEdit.Items.Add(ItemComboBox2)
        Me.dtlvSettingsEdit.Items.Add(ItemTextBox4)
        Me.dtlvSettingsEdit.Items.Add(ItemCheckBox3)
        Me.dtlvSettingsEdit.LabelWidth = 139
        Me.dtlvSettingsEdit.Location = New System.Drawing.Point(0, 32)
        Me.dtlvSettingsEdit.Size = New System.Drawing.Size(240, 152)
        '
        'frm_Settings
        '
        Me.Controls.Add(dtlvSettingsEdit)
        Me.Controls.Add(mwLbl_Settings)
        Me.Controls.Add(mainToolBar)
        Me.Text = "myTime"

    End Sub

End Class
