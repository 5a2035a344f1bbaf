' Runs the game as a frame loop driven by the state held in Func. Each frame clears the back
' buffer, runs the step for the current state, then flips the buffer to the screen. The loop ends
' on Escape, a closed window or FUNC_QUIT. Init loads images and moves to the title, the title
' waits for a pad button, and play setup resets the counters and balls. The main step then spawns,
' moves, draws and checks hits until other code changes Func.
Option Explicit On
Imports DxLibDLL.DX

Module MainModule
    Dim vTime As Long
    Sub Main()
        Form1.Hide()
        DxInit()
        Func = FUNC_INIT

        Do
            Call ClearDrawScreen()
            Select Case Func
                Case FUNC_INIT
                    ImageLoad()
                    GameInit()
                    Func = FUNC_TITLE
                Case FUNC_TITLE
                    Title()
                Case FUNC_PLAYINIT
                    PlayInit()
                    Func = FUNC_MAIN
                Case FUNC_MAIN
                    GameMain()
                Case FUNC_CLEAR
                    Clear()
                    Func = FUNC_TITLE
                Case FUNC_GAMEOVER
                    GameOver()
                Case FUNC_QUIT
                    Exit Do

            End Select
            Call ScreenFlip()
            If CheckQuit() = 1 Then Exit Do
        Loop

        Call DxLib_End()
        End
    End Sub

    Sub DxInit()
        ' ChangeWindowMode has to run before DxLib_Init to take effect. Images are loaded only
        ' later, in FUNC_INIT, because LoadGraph needs the library to be initialized first.
        Call ChangeWindowMode(WindowMode)
        Call DxLib_Init()
        Call SetWindowText(sTitle)
        Call SetDrawScreen(DX_SCREEN_BACK)
    End Sub


    Sub ImageLoad()
        Call BackGroundLoad()
        Call SceneLoad()
        Call MyCharaLoad()
        Call BallLoad()
    End Sub
    Sub GameInit()

    End Sub
    Sub Title()
        Call SceneDraw(SCENE_TITLE)

        Dim vPad As Integer
        vPad = GetJoypadInputState(DX_INPUT_KEY_PAD1)
        If vPad And PAD_INPUT_10 Then
            Func = FUNC_PLAYINIT
        End If

    End Sub
    Sub PlayInit()
        Call MyCharaInit()
        fBallMax = 2
        fBallCnt = 0
        fScore = 0
        Call ClearBall()
    End Sub
    Sub GameMain()
        ' vTime grows by 1 per frame, so a spawn is attempted every 100 frames, for example at
        ' frames 0, 100 and 200.
        If vTime Mod 100 = 0 Then
            Call CreateBall()
        End If
        Call BackGroundDraw()
        Call MyCharaMove()
        Call MyCharaDraw()
        Call MoveBall()
        Call DrawBall()
        Call ScoreDraw()
        Call HitCheck()
        '時間を進める。
        vTime = (vTime + 1) Mod 99999
    End Sub
    Sub Clear()

    End Sub
    Sub GameOver()
        Call SceneDraw(SCENE_GAMEOVER)
        Call ScoreDraw()
        ' vWait is set elsewhere; the game-over screen stays up one frame per count until it
        ' reaches 0.
        vWait = vWait - 1
        If vWait = 0 Then
            Func = FUNC_TITLE
        End If
    End Sub
    Function CheckQuit() As Integer
        ' ProcessMessage returns -1 when the window is closed or message handling fails.
        If (ProcessMessage = -1) Or (CheckHitKey(KEY_INPUT_ESCAPE) = 1) Then
            Return (1)  'ESCキーが押されたら
        Else
            Return (0)
        End If
    End Function

End Module
