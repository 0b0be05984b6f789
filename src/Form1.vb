''' <summary>
''' Startup form. On load it reads the ini file if there is one, otherwise it sets default options
''' with shot, laser and bomb on pad bits 16, 32 and 64. The window and full-screen buttons set the
''' display mode before calling Main, and the config button opens the settings dialog.
''' </summary>
Public Class Form1

    Private Sub btnWindow_Click(sender As Object, e As EventArgs) Handles btnWindow.Click
        stConfig.Windowed = 1
        Main()
    End Sub

    Private Sub btnFullScreen_Click(sender As Object, e As EventArgs) Handles btnFullScreen.Click
        stConfig.Windowed = 0
        Main()
    End Sub

    Private Sub btnConfig_Click(sender As Object, e As EventArgs) Handles btnConfig.Click
        frmConfig.ShowDialog()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        sTitle = "OUKA"

        If IniExists() = 1 Then
            readIni()
        Else
            With stConfig
                .Atari = 0
                .AutoBomb = 0
                .ShotButton = 16
                .LaserButton = 32
                .BombButton = 64
            End With
        End If

    End Sub
End Class
