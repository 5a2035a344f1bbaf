<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Jobs 1, 2, 3 and 8 end the process, so they run on the built program as a player does: the
''' launcher's button is pressed with xdotool on the tests' X display, then Esc ends the game.
''' </summary>
Public Class LauncherTests

    ''' <summary>
    ''' Runs once per launcher button; the full-screen case expects the game window to match the
    ''' display size.
    ''' </summary>
    <Theory>
    <InlineData("ウィンドウ", False)>
    <InlineData("フルスクリーン", True)>
    Public Sub LauncherButtonOpensGameWindowAndEscEndsIt(button As String, fullScreen As Boolean)
        Dim start As New ProcessStartInfo("mono", "PanicBall.exe") With {
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, .UseShellExecute = False}
        Using game As Process = Process.Start(start)
            Try
                ' Waits for the launcher's button before checking that its startup window is also
                ' visible.
                Dim buttonId As String = FindWindow(button)
                Assert.NotEmpty(WindowIds("スタートアップ"))
                Xdo("mousemove", "--window", buttonId, "10", "10", "click", "1")
                Dim gameId As String = FindWindow("タイトル")
                ' After the click the startup window must be gone and only the game window
                ' remains.
                Assert.Empty(WindowIds("スタートアップ"))
                ' getdisplaygeometry prints width and height separated by whitespace, which Split
                ' turns into the first two items.
                Dim screen() As String = Xdo("getdisplaygeometry").Split()
                Dim expected As String = If(fullScreen, screen(0) & "x" & screen(1), "640x480")
                Assert.Contains("Geometry: " & expected, Xdo("getwindowgeometry", gameId))
                ' The game window is focused and Esc held, as a player does, until the frame loop reads it.
                Xdo("windowfocus", gameId)
                Xdo("keydown", "Escape")
                Assert.True(game.WaitForExit(10000))
                Xdo("keyup", "Escape")
                Assert.Equal(0, game.ExitCode)
            Finally
                ' Kills a game left running after a failed assertion so it cannot hold the display
                ' for the next case.
                If Not game.HasExited Then game.Kill() : game.WaitForExit()
            End Try
        End Using
    End Sub

    Private Shared Function FindWindow(name As String) As String
        ' Polls up to 100 times at 100 ms, roughly ten seconds, before failing.
        For attempt As Integer = 1 To 100
            Dim ids As List(Of String) = WindowIds(name)
            If ids.Count > 0 Then Return ids(0)
            Threading.Thread.Sleep(100)
        Next
        Throw New Xunit.Sdk.XunitException("no visible window named " & name)
    End Function

    Private Shared Function WindowIds(name As String) As List(Of String)
        ' The pattern "." matches any window with a non-empty name; exact title matching is done
        ' afterwards through getwindowname.
        Dim ids = Xdo("search", "--onlyvisible", "--name", ".").Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        Return ids.Where(Function(id) Xdo("getwindowname", id).Trim() = name).ToList()
    End Function

    Private Shared Function Xdo(ParamArray args() As String) As String
        ' Arguments are joined with spaces and no quoting, so each one must be free of spaces.
        Dim start As New ProcessStartInfo("xdotool", String.Join(" ", args)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Using xdotool As Process = Process.Start(start)
            Dim output As String = xdotool.StandardOutput.ReadToEnd()
            xdotool.WaitForExit()
            Return output
        End Using
    End Function
End Class
