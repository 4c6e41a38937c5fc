Partial Class frm_errorDisplay
    Inherits System.Windows.Forms.Form

    Friend WithEvents advL_Error As Resco.Controls.AdvancedList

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim RowTemplate1 As Resco.Controls.RowTemplate = New Resco.Controls.RowTemplate
        Dim TextCell1 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Dim TextCell2 As Resco.Controls.TextCell = New Resco.Controls.TextCell
        Me.advL_Error = New Resco.Controls.AdvancedList
        Me.advL_Error.SelectionMode = Resco.Controls.SelectionMode.None
        Me.advL_Error.Size = New System.Drawing.Size(240, 270)
        TextCell1.AutoHeight = True
        TextCell1.Bounds = New System.Drawing.Rectangle(0, 0, 70, 16)
        TextCell1.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        TextCell2.AutoHeight = True
        TextCell2.Bounds = New System.Drawing.Rectangle(73, 0, -1, 16)
        TextCell2.TextFont = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        RowTemplate1.CellTemplates.Add(TextCell1)
        RowTemplate1.CellTemplates.Add(TextCell2)
        Me.advL_Error.Templates.Add(RowTemplate1)
        Me.Controls.Add(Me.advL_Error)
        Me.Text = "frm_errorDisplay"

    End Sub

#End Region

End Class
