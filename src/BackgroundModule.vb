' Loads the background image once and draws it at the screen's top-left corner.
Option Explicit On
Option Strict On
Imports DxLibDLL.DX

Module BackgroundModule
    Dim hndBack As Integer
    Public Sub BackGroundLoad()
        hndBack = LoadGraph("arc\back.png")
    End Sub
    Public Sub BackGroundDraw()
        DrawGraph(0, 0, hndBack, 0)
    End Sub
End Module
