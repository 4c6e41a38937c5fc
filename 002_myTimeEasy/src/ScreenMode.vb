' Stands in for the device's screen orientation, which modeLandscape.ChangeMode switches. The device's
' portrait screen is as large as the main window's page (pnlMain) with the toolbar below it; the panels
' the designer places beside it lie off the screen.

''' <summary>
''' The screen orientation behind modMain.modeLandscape.
''' </summary>
Public Class ScreenMode

    Public Sub ChangeMode(ByVal mode As Orientation)
        If mode = Orientation.Portrait Then
            frmMain.ClientSize = New Size(frmMain.pnlMain.Width, frmMain.pnlMain.Height + frmMain.mainToolBar.Height)
        End If
    End Sub

End Class
