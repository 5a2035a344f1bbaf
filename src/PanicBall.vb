''' <summary>
''' Holds the shared screen size, the integer true/false flags, the game-state codes kept in Func
''' and the counters that gameplay code updates. SceneModule loads the title and game-over images,
''' draws one full-screen by scene index, and prints fScore. Sprite keeps an image handle, a
''' position and the image's size. Each Move either clamps the sprite to the 640×480 screen when
''' Revise is DTRUE, or else only sets Out.
''' </summary>
Module ValiableAndConstModule
	Public WindowMode As Integer
	Public sTitle As String
	Public Const SCREEN_X As Integer = 0
	Public Const SCREEN_Y As Integer = 0
	Public Const SCREEN_W As Integer = 640
	Public Const SCREEN_H As Integer = 480

	Public Const DTRUE As Integer = 1
	Public Const DFALSE As Integer = 0

	Public Const FUNC_INIT As Integer = 0
	Public Const FUNC_TITLE As Integer = 100
	Public Const FUNC_PLAYINIT As Integer = 200
	Public Const FUNC_MAIN As Integer = 300
	Public Const FUNC_CLEAR As Integer = 400
	Public Const FUNC_GAMEOVER As Integer = 500
	Public Const FUNC_QUIT As Integer = 600
	Public Const SCENE_TITLE As Integer = 0
	Public Const SCENE_GAMEOVER As Integer = 1

	''' <summary>
	''' This holds one of the FUNC_* codes, and HitCheck sets it to FUNC_GAMEOVER.
	''' </summary>
	Public Func As Integer

	Public fBallMax As Integer
	Public fBallCnt As Integer
	Public vWait As Integer
	Public fScore As Integer

End Module

Module SceneModule
	''' <summary>
	''' Only slots 0 and 1 are loaded, matching SCENE_TITLE and SCENE_GAMEOVER.
	''' </summary>
	Private hndScene(2) As Integer

	Public Sub SceneLoad()
		hndScene(0) = DxLibDLL.DX.LoadGraph("arc\title.jpg")
		hndScene(1) = DxLibDLL.DX.LoadGraph("arc\gameover.jpg")

	End Sub
	Public Sub SceneDraw(pSc As Integer)
		' A transparency flag of 0 draws the background opaquely over the whole screen.
		DxLibDLL.DX.DrawGraph(0, 0, hndScene(pSc), 0)

	End Sub
	Public Sub ScoreDraw()
		DxLibDLL.DX.DrawString(5, 5, "●:" & fScore, DxLibDLL.DX.GetColor(255, 255, 255))
	End Sub

End Module

Public Class Sprite
	Private fHandle As Integer
	Private fX As Double
	Private fY As Double
	Private fW As Double
	Private fH As Double

	Private fHosei As Integer
	Private fOut As Integer

	Public Sub Draw()
		DxLibDLL.DX.DrawGraph(fX, fY, fHandle, 1)

	End Sub

	Public Sub Move(pVX As Double, pVY As Double)
		fX = fX + pVX
		fY = fY + pVY
		' Out is cleared on every call, so it reports only the latest step.
		fOut = DFALSE

		If fX < 0 Then
			If fHosei = DTRUE Then
				fX = 0
			Else
				fOut = DTRUE
			End If
		End If

		' With fW 32 and fX 620, 652 exceeds 640, so clamping sets fX to 608.
		If fX + fW > SCREEN_W Then
			If fHosei = DTRUE Then
				fX = SCREEN_W - fW
			Else
				fOut = DTRUE
			End If
		End If

		If fY < 0 Then
			If fHosei = DTRUE Then
				fY = 0
			Else
				fOut = DTRUE
			End If
		End If

		If fY + fH > SCREEN_H Then
			If fHosei = DTRUE Then
				fY = SCREEN_H - fH
			Else
				fOut = DTRUE
			End If
		End If

	End Sub

	Public Property Handle
		Get
			Return fHandle
		End Get
		Set(value)
			fHandle = value
			' Width and Height stay zero until a handle is assigned, which would break the right
			' and bottom checks in Move.
			DxLibDLL.DX.GetGraphSize(fHandle, fW, fH)

		End Set
	End Property

	Public Property X
		Get
			Return fX
		End Get
		Set(value)
			fX = value

		End Set
	End Property

	Public Property Y
		Get
			Return fY
		End Get
		Set(value)
			fY = value

		End Set
	End Property

	Public ReadOnly Property Width
		Get
			Return fW
		End Get
	End Property

	Public ReadOnly Property Height
		Get
			Return fH
		End Get
	End Property

	Public Property Revise
		Get
			Return fHosei
		End Get
		Set(value)
			fHosei = value
		End Set
	End Property

	Public ReadOnly Property Out
		Get
			Return fOut
		End Get
	End Property

End Class
