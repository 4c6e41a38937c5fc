' Stands in for the device's screen orientation, which modeLandscape.ChangeMode switches. The device's
' portrait screen is as large as the main window's page (pnlMain); the panels the designer places
' beside it lie off the screen.

''' <summary>
''' The screen orientation behind modMain.modeLandscape.
''' </summary>
Public Class ScreenMode

    Public Sub ChangeMode(ByVal mode As Orientation)
        If mode = Orientation.Portrait Then
            frmMain.ClientSize = frmMain.pnlMain.Size
        End If
    End Sub

End Class
