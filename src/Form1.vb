''' <summary>
''' Each button stores the window mode, 1 for windowed or 0 for full screen, then starts the game
''' loop in Main; loading the form sets the window title.
''' </summary>
Public Class Form1

    Private Sub btnWindow_Click(sender As Object, e As EventArgs) Handles btnWindow.Click
        WindowMode = 1
        Call Main()
    End Sub

    Private Sub btnFullScreen_Click(sender As Object, e As EventArgs) Handles btnFullScreen.Click
        WindowMode = 0
        Call Main()
    End Sub

    Private Sub btnConfig_Click(sender As Object, e As EventArgs) Handles btnConfig.Click

    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        sTitle = ("タイトル")
    End Sub
End Class
