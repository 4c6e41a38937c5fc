' Stands in for the colour selector pocketWorks.int.ColorSelector.frm_pWColorSelector: a dialog that shows the
' colours of the XML file it is given (<colors><color name="retBackColor">#RRGGBB</color>...</colors>),
' lets the user pick new ones and writes the file back on OK. Cancel leaves the file as it is.

Imports System.Xml

Namespace pocketWorks.int.ColorSelector

    Public Class frm_pWColorSelector
        Inherits Form

        Private ReadOnly xmlPath As String
        Private ReadOnly doc As New XmlDocument()

        Public Sub New(xmlPath As String)
            Me.xmlPath = xmlPath
            doc.Load(xmlPath)

            Text = "Colors"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MinimizeBox = False
            MaximizeBox = False
            StartPosition = FormStartPosition.CenterParent

            Dim y As Integer = 8
            For Each node As XmlElement In doc.SelectNodes("/colors/color")
                Dim lbl As New Label()
                lbl.Text = node.GetAttribute("name")
                lbl.Location = New Point(8, y + 4)
                lbl.Size = New Size(150, 20)
                Dim swatch As New Button()
                swatch.FlatStyle = FlatStyle.Flat
                swatch.BackColor = ColorTranslator.FromHtml(node.InnerText.Trim())
                swatch.Location = New Point(164, y)
                swatch.Size = New Size(60, 24)
                swatch.Tag = node
                AddHandler swatch.Click, AddressOf swatch_Click
                Controls.Add(lbl)
                Controls.Add(swatch)
                y += 30
            Next

            Dim cmdOK As New Button()
            cmdOK.Text = "OK"
            cmdOK.Location = New Point(68, y + 8)
            AddHandler cmdOK.Click, AddressOf cmdOK_Click
            Dim cmdCancel As New Button()
            cmdCancel.Text = "Cancel"
            cmdCancel.DialogResult = DialogResult.Cancel
            cmdCancel.Location = New Point(149, y + 8)
            Controls.Add(cmdOK)
            Controls.Add(cmdCancel)
            AcceptButton = cmdOK
            CancelButton = cmdCancel
            ClientSize = New Size(232, y + 40)
        End Sub

        Private Sub swatch_Click(sender As Object, e As EventArgs)
            Dim swatch As Button = CType(sender, Button)
            Using dlg As New ColorDialog()
                dlg.Color = swatch.BackColor
                If dlg.ShowDialog(Me) = DialogResult.OK Then
                    swatch.BackColor = dlg.Color
                    CType(swatch.Tag, XmlElement).InnerText = String.Format("#{0:X2}{1:X2}{2:X2}", dlg.Color.R, dlg.Color.G, dlg.Color.B)
                End If
            End Using
        End Sub

        Private Sub cmdOK_Click(sender As Object, e As EventArgs)
            doc.Save(xmlPath)
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
