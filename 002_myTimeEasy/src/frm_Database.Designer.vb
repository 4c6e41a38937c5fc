Partial Public Class frm_Database

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents sipMain As Microsoft.WindowsCE.Forms.InputPanel
    Public WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents SIP As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents detView As Resco.Controls.DetailView
    Friend WithEvents pnlControl As System.Windows.Forms.Panel 'Main Area Panel
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents mainToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents lblHeader As Mooseworks.MwLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim ItemComboBox1 As Resco.Controls.ItemComboBox = New Resco.Controls.ItemComboBox()
        Dim ItemComboBox2 As Resco.Controls.ItemComboBox
        Dim ItemComboBox3 As Resco.Controls.ItemComboBox
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox()
        ItemComboBox2 = New Resco.Controls.ItemComboBox()
        Dim ItemTextBox2 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox()
        ItemComboBox3 = New Resco.Controls.ItemComboBox()
        Dim ItemTextBox3 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox()

        Me.sipMain = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.mnuMain = New System.Windows.Forms.MainMenu()
        Me.mainToolBar = New System.Windows.Forms.ToolBar()
        Me.SIP = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.pnlControl = New System.Windows.Forms.Panel()
        Me.lblHeader = New Mooseworks.MwLabel()
        Me.detView = New Resco.Controls.DetailView()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.pnlControl.Controls.Add(Me.lblHeader)
        Me.pnlControl.Controls.Add(Me.detView)
        Me.pnlControl.Controls.Add(Me.pnlHeader)
        Me.pnlControl.Size = New System.Drawing.Size(240, 270)
        Me.lblHeader.AutoSize = False
        Me.lblHeader.BackColor = System.Drawing.Color.Gray
        Me.lblHeader.BorderColor = System.Drawing.Color.Black
        Me.lblHeader.BorderShadowColor = System.Drawing.Color.LightGray
        Me.lblHeader.BorderSize = CType(1, Short)
        Me.lblHeader.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Bold)
        Me.lblHeader.Location = New System.Drawing.Point(0, 8)
        Me.lblHeader.MaxLimit = 0
        Me.lblHeader.MinLimit = 0
        Me.lblHeader.Size = New System.Drawing.Size(240, 18)
        Me.lblHeader.Tag = ""
        Me.lblHeader.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.detView.ForeColor = System.Drawing.SystemColors.ControlText
        ItemComboBox1.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox1.Label = "action"
        ItemComboBox1.LabelFont = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Regular)
        ItemComboBox1.Name = "cbxAction"
        ItemComboBox1.TextFont = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.Height = 4
        ItemTextBox1.ItemBorder = Resco.Controls.ItemBorder.None
        ItemComboBox2.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox2.Label = "location"
        ItemComboBox2.LabelFont = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Regular)
        ItemComboBox2.Name = "cbxLocation"
        ItemComboBox2.TextFont = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Regular)
        ItemTextBox2.Height = 4
        ItemTextBox2.ItemBorder = Resco.Controls.ItemBorder.None
        ItemComboBox3.DropDownStyle = Resco.Controls.RescoComboBoxStyle.DropDownList
        ItemComboBox3.Label = "file"
        ItemComboBox3.LabelFont = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Regular)
        ItemComboBox3.Name = "cbxFiles"
        ItemComboBox3.TextFont = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Regular)
        ItemTextBox3.Label = "filename"
        ItemTextBox3.LabelFont = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Regular)
        ItemTextBox3.Name = "txtFileName"
        ItemTextBox3.TextFont = New System.Drawing.Font("Tahoma", 9!, System.Drawing.FontStyle.Regular)
        Me.detView.Items.Add(ItemComboBox1)
        Me.detView.Items.Add(ItemTextBox1)
        Me.detView.Items.Add(ItemComboBox2)
        Me.detView.Items.Add(ItemTextBox2)
        Me.detView.Items.Add(ItemComboBox3)
        Me.detView.Items.Add(ItemTextBox3)
        Me.detView.LabelWidth = 105
        Me.detView.Location = New System.Drawing.Point(0, 40)
        Me.detView.Size = New System.Drawing.Size(240, 88)
        Me.pnlHeader.Size = New System.Drawing.Size(240, 24)
        Me.ClientSize = New System.Drawing.Size(530, 273)
        Me.Controls.Add(Me.pnlControl)
        Me.Controls.Add(Me.mainToolBar)
        Me.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.MaximizeBox = False
        Me.Menu = Me.mnuMain
        Me.MinimizeBox = False
        Me.Text = "myTime"

    End Sub

End Class
