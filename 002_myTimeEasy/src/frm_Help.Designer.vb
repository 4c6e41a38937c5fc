Partial Public Class frm_Help
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents mainToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents pnlHelp As System.Windows.Forms.Panel
    Friend WithEvents advl_Help As Resco.Controls.AdvancedList
    Friend WithEvents mwLbl_Help As Mooseworks.MwLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim RowTemplate1 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim ImageCell1 As New Resco.Controls.ImageCell
        Dim TextCell1 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Me.mainToolBar = New System.Windows.Forms.ToolBar
        Me.pnlHelp = New System.Windows.Forms.Panel
        Me.advl_Help = New Resco.Controls.AdvancedList
        Me.mwLbl_Help = New Mooseworks.MwLabel
        Me.pnlHelp.Controls.Add(advl_Help)
        Me.pnlHelp.Controls.Add(mwLbl_Help)
        '
        'pnlHelp
        '
        Me.pnlHelp.Size = New System.Drawing.Size(240, 270)
        '
        'advl_Help
        '
        advl_Help.Border = False
        advl_Help.Location = New System.Drawing.Point(0, 40)
        advl_Help.SelectionMode = Resco.Controls.SelectionMode.MultiSimple
        advl_Help.Size = New System.Drawing.Size(240, 230)

        ImageCell1.AutoHeight = False
        ImageCell1.AutoTransparent = True
        ImageCell1.Bounds = New System.Drawing.Rectangle(0, 0, 20, 20)
        ImageCell1.ImageList = Nothing
        TextCell1.AutoHeight = True
        TextCell1.Bounds = New System.Drawing.Rectangle(24, 0, 180, 20)
        TextCell1.TextFont = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)

        RowTemplate1.CellTemplates.Add(ImageCell1)
        RowTemplate1.CellTemplates.Add(TextCell1)
        RowTemplate1.Height = 20
        Me.advl_Help.Templates.Add(RowTemplate1)
        '
        'mwLbl_Help
        '
        Me.mwLbl_Help.AutoSize = False
        Me.mwLbl_Help.BackColor = System.Drawing.Color.Gray
        Me.mwLbl_Help.BorderColor = System.Drawing.Color.Black
        Me.mwLbl_Help.BorderShadowColor = System.Drawing.Color.LightGray
        Me.mwLbl_Help.BorderSize = CType(1, Short)
        Me.mwLbl_Help.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.mwLbl_Help.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.mwLbl_Help.Location = New System.Drawing.Point(0, 8)
        Me.mwLbl_Help.MaxLimit = 0
        Me.mwLbl_Help.MinLimit = 0
        Me.mwLbl_Help.Size = New System.Drawing.Size(240, 18)
        Me.mwLbl_Help.Tag = ""
        Me.mwLbl_Help.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'frm_Help
        '
        Me.ClientSize = New System.Drawing.Size(322, 270)
        Me.Controls.Add(Me.pnlHelp)
        Me.Controls.Add(Me.mainToolBar)
        Me.Text = "myTime easy"

    End Sub

End Class
