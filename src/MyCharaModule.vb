''' <summary>
''' Loads five player-character images, creates the player near the bottom of the screen, moves it
''' sideways from pad input and tests it against every ball each frame. MyCharaInit creates
''' oMyChara, so it must run before MyCharaDraw, MyCharaMove or HitCheck. In HitCheck, touching a
''' ball of the player's own colour scores a point, erases the ball, raises fBallMax up to 30 and
''' advances the colour. Touching a ball of any other colour sets vWait and switches Func to the
''' game-over state.
''' </summary>
Module MyCharaModule
	Private oMyChara As MyChara
	''' <summary>
	''' There are six slots, but MyCharaLoad fills only 0 to 4, and GetMyCharaHandle uses the colour
	''' number as the index.
	''' </summary>
	Private hndMyChara(5) As Integer

	Private Const MOVE_SPEED As Integer = 4

	Public Sub MyCharaLoad()

		hndMyChara(0) = DxLibDLL.DX.LoadGraph("arc\my_r.png")
		hndMyChara(1) = DxLibDLL.DX.LoadGraph("arc\my_g.png")
		hndMyChara(2) = DxLibDLL.DX.LoadGraph("arc\my_b.png")
		hndMyChara(3) = DxLibDLL.DX.LoadGraph("arc\my_y.png")
		hndMyChara(4) = DxLibDLL.DX.LoadGraph("arc\my_w.png")

	End Sub

	Public Sub MyCharaInit()
		oMyChara = New MyChara
		oMyChara.Revise = DTRUE
		oMyChara.InitColor()
		oMyChara.SetLocate(SCREEN_W / 2, 448)

	End Sub

	Public Function GetMyCharaHandle(pColor As Integer) As Integer
		Return hndMyChara(pColor)

	End Function

	Public Sub MyCharaDraw()
		oMyChara.Draw()

	End Sub

	Public Sub MyCharaMove()
		Dim fStick As Integer

		' Left and right are checked independently, so holding both moves -4 then +4 and leaves
		' the player in place.
		fStick = DxLibDLL.DX.GetJoypadInputState(DxLibDLL.DX.DX_INPUT_PAD1)
		If (fStick And DxLibDLL.DX.PAD_INPUT_LEFT) <> 0 Then
			oMyChara.Move(-MOVE_SPEED, 0)
		End If
		If (fStick And DxLibDLL.DX.PAD_INPUT_RIGHT) <> 0 Then
			oMyChara.Move(MOVE_SPEED, 0)
		End If

	End Sub

	Public Sub HitCheck()
		Dim fMyX As Integer = oMyChara.X
		Dim fMyY As Integer = oMyChara.Y
		Dim fMyW As Integer = oMyChara.Width
		Dim fMyH As Integer = oMyChara.Height

		Dim fX As Integer
		Dim fY As Integer
		Dim fW As Integer
		Dim fH As Integer
		' The upper bound is inclusive, so index BALL_MAX itself is checked.
		For ii As Integer = 0 To BALL_MAX
			If BallExists(ii) Then
				fX = GetBallX(ii)
				fY = GetBallY(ii)
				fW = GetBallW(ii)
				fH = GetBallH(ii)
				If IsHit(fMyX, fMyY, fMyW, fMyH, fX, fY, fW, fH) = True Then
					If oMyChara.Color = GetBallC(ii) Then
						fScore = fScore + 1
						EraseBall(ii)
						fBallMax = fBallMax + 1
						' Each caught ball raises the limit by one, but it never goes above 30.
						If fBallMax > 30 Then
							fBallMax = 30
						End If
						
						oMyChara.NextColor()

					Else
						' The loop is not left here, so later balls are still checked in the same
						' call.
						vWait = 500
						Func = FUNC_GAMEOVER
						
					End If

				End If

			End If

		Next

	End Sub

	Public Function IsHit(pX1 As Integer, pY1 As Integer, pW1 As Integer, pH1 As Integer, pX2 As Integer, pY2 As Integer, pW2 As Integer, pH2 As Integer) As Boolean
		' Division here is floating-point, and the result rounds when stored, so an odd width such
		' as 33 gives a centre offset of 16.5.
		Dim fSubX As Integer = System.Math.Abs((pX1 + pW1 / 2) - (pX2 + pW2 / 2))
		Dim fSubY As Integer = System.Math.Abs((pY1 + pH1 / 2) - (pY2 + pH2 / 2))
		' Positions are top-left corners, so centres are compared. Hit extents are half-size sums:
		' widths 32 and 16 give 24, so the centres must differ by less than 24 in X.
		Dim fHitX As Integer = pW1 / 2 + pW2 / 2
		Dim fHitY As Integer = pH1 / 2 + pH2 / 2

		' The comparison is strict, so centres exactly 24 apart in X do not count as a hit.
		If fSubX < fHitX And fSubY < fHitY Then
			Return True

		Else
			Return False

		End If

	End Function

End Module
