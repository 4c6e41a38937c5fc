Partial Class frm_Export
    Inherits System.Windows.Forms.Form

    Friend WithEvents pnlExport As System.Windows.Forms.Panel
    Friend WithEvents mwLbl_Export As Mooseworks.MwLabel
    Friend imgLst_Icons As System.Windows.Forms.ImageList
    Friend WithEvents tbar_Button1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbar_Button2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbar_Button3 As System.Windows.Forms.ToolBarButton

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    Friend WithEvents dtlvExport As Resco.Controls.DetailView
    Friend WithEvents cmdDate As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents cmdExport As OpenNETCF.Windows.Forms.ButtonEx
    Friend WithEvents mainToolbar As System.Windows.Forms.ToolBar
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim ItemTextBox1 As Resco.Controls.ItemTextBox = New Resco.Controls.ItemTextBox
        Me.pnlExport = New System.Windows.Forms.Panel
        Me.cmdExport = New OpenNETCF.Windows.Forms.ButtonEx
        Me.cmdDate = New OpenNETCF.Windows.Forms.ButtonEx
        Me.mwLbl_Export = New Mooseworks.MwLabel
        Me.dtlvExport = New Resco.Controls.DetailView
        Me.mainToolbar = New System.Windows.Forms.ToolBar
        Me.pnlExport.BackColor = System.Drawing.Color.White
        Me.pnlExport.Controls.Add(Me.cmdExport)
        Me.pnlExport.Controls.Add(Me.cmdDate)
        Me.pnlExport.Controls.Add(Me.mwLbl_Export)
        Me.pnlExport.Controls.Add(Me.dtlvExport)
        Me.pnlExport.Size = New System.Drawing.Size(240, 270)
        '
        'cmdExport
        '
        Me.cmdExport.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdExport.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdExport.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdExport.Location = New System.Drawing.Point(8, 113)
        Me.cmdExport.Size = New System.Drawing.Size(224, 28)
        Me.cmdExport.Visible = False
        '
        'cmdDate
        '
        Me.cmdDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cmdDate.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.cmdDate.ImageAlign = OpenNETCF.Drawing.ContentAlignment.MiddleCenter
        Me.cmdDate.Location = New System.Drawing.Point(8, 40)
        Me.cmdDate.Size = New System.Drawing.Size(224, 28)
        '
        'mwLbl_Export
        '
        Me.mwLbl_Export.AutoSize = False
        Me.mwLbl_Export.BackColor = System.Drawing.Color.Gray
        Me.mwLbl_Export.BorderColor = System.Drawing.Color.Black
        Me.mwLbl_Export.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLbl_Export.BorderSize = CType(1, Short)
        Me.mwLbl_Export.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLbl_Export.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.mwLbl_Export.Location = New System.Drawing.Point(0, 8)
        Me.mwLbl_Export.MaxLimit = 0.0R
        Me.mwLbl_Export.MinLimit = 0.0R
        Me.mwLbl_Export.Size = New System.Drawing.Size(240, 18)
        Me.mwLbl_Export.Tag = ""
        Me.mwLbl_Export.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'dtlvExport
        '
        Me.dtlvExport.ForeColor = System.Drawing.SystemColors.ControlText
        ItemTextBox1.Enabled = False
        ItemTextBox1.Height = 18
        ItemTextBox1.LabelFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        ItemTextBox1.Name = "fldDatum"
        ItemTextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        ItemTextBox1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.dtlvExport.Items.Add(ItemTextBox1)
        Me.dtlvExport.LabelWidth = 0
        Me.dtlvExport.Location = New System.Drawing.Point(64, 80)
        Me.dtlvExport.Size = New System.Drawing.Size(112, 24)
        '
        'frm_Export
        '
        Me.ClientSize = New System.Drawing.Size(642, 376)
        Me.Controls.Add(Me.pnlExport)
        Me.Controls.Add(Me.mainToolbar)

    End Sub

#End Region

End Class
