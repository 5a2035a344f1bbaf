''' <summary>
''' Jobs 4 to 7 and the rules under them, in-process and frame by frame as Main's loop calls them,
''' with the DxLib stand-in's game window open on the tests' X display. Keys, balls and the player
''' are set from here through the private fields that hold them.
''' </summary>
Public Class GameTests
    ''' <summary>
    ''' Reaches non-public shared fields only; the instance fields fVX and fVY need
    ''' BindingFlags.Instance, as the bound-ball test passes.
    ''' </summary>
    Private Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Static

    ''' <summary>
    ''' Runs once before the first test; windowed mode gives the stub's fixed 640x480 window, and
    ''' this title is what ClosingTheGameWindowQuits looks for among the open forms.
    ''' </summary>
    Shared Sub New()
        WindowMode = 1
        sTitle = "タイトル"
        DxInit()
        ImageLoad()
    End Sub

    ''' <summary>
    ''' Replaces the stub's whole key set, so keys from an earlier test are dropped, and a call with
    ''' no arguments leaves nothing held.
    ''' </summary>
    Private Shared Sub HoldKeys(ParamArray keys() As Keys)
        Dim held = CType(GetType(DX).GetField("keysDown", Hidden).GetValue(Nothing), HashSet(Of Keys))
        held.Clear()
        held.UnionWith(keys)
    End Sub

    Private Shared Function Balls() As Ball()
        Return CType(GetType(BallModule).GetField("oBall", Hidden).GetValue(Nothing), Ball())
    End Function

    Private Shared Function Player() As MyChara
        Return CType(GetType(MyCharaModule).GetField("oMyChara", Hidden).GetValue(Nothing), MyChara)
    End Function

    ''' <summary>
    ''' Reads slot 0, so the new ball is expected to land there because that slot is free.
    ''' </summary>
    Private Shared Function PlaceBall(x As Integer, y As Integer) As Ball
        CreateBall()
        Dim ball As Ball = Balls()(0)
        ball.X = x
        ball.Y = y
        Return ball
    End Function

    <Fact>
    Public Sub TitleStartsPlayOnlyWhileSpaceIsHeld()
        Func = FUNC_TITLE
        HoldKeys(Keys.Left)
        Title()
        Assert.Equal(FUNC_TITLE, Func)
        HoldKeys(Keys.Space)
        Title()
        Assert.Equal(FUNC_PLAYINIT, Func)
    End Sub

    ''' <summary>
    ''' After 100 idle frames exactly one ball must exist; with Left held for one frame the player
    ''' goes from 320 to 316, four pixels per frame.
    ''' </summary>
    <Fact>
    Public Sub PlaySpawnsAndMovesBallsAndPlayerOnScreen()
        HoldKeys()
        PlayInit()
        Assert.Equal(DTRUE, Player().Revise)
        For frame As Integer = 1 To 100
            GameMain()
        Next
        Assert.Equal(1, fBallCnt)
        Dim ball As Ball = Balls().Single(Function(b) b IsNot Nothing)
        ball.X = 300
        Dim ballY As Double = ball.Y
        HoldKeys(Keys.Left)
        GameMain()
        ' Math.Abs is used because the ball's horizontal direction is not set by the test, only
        ' that it moves two pixels.
        Assert.Equal(2.0, Math.Abs(ball.X - 300))
        Assert.Equal(ballY + 2, ball.Y)
        Assert.Equal(SCREEN_W / 2 - 4, Player().X)
        Dim shown = CType(GetType(DX).GetField("backBuffer", Hidden).GetValue(Nothing), Drawing.Bitmap)
        ' Reads the stub's back buffer directly: the pixel 16 right of the player's X on row 464
        ' must be red, proving the player was drawn this frame.
        Assert.Equal(Drawing.Color.Red.ToArgb(), shown.GetPixel(CInt(Player().X) + 16, 464).ToArgb())
        For frame As Integer = 1 To 90
            GameMain()
        Next
        ' Unclamped, 90 more frames would give 316 - 90 * 4 = -44, so 0 shows the player is held
        ' at the left edge.
        Assert.Equal(0.0, Player().X)
    End Sub

    <Fact>
    Public Sub SameColourTouchScoresAndRaisesMaximumUpTo30()
        PlayInit()
        Func = FUNC_MAIN
        ' The cap rises 2 to 3, but from 30 it stays at 30; each hit adds one to the score, giving
        ' 2 after both passes.
        For Each max As Integer In {2, 30}
            fBallMax = max
            Dim ball As Ball = PlaceBall(CInt(Player().X) + 23, CInt(Player().Y))
            Dim colour As Integer = Player().Color
            ' Terminates because colours cycle through 0 to 4, as the wrap test checks.
            While ball.Color <> colour
                ball.NextColor()
            End While
            HitCheck()
            Assert.Null(Balls()(0))
            Assert.Equal(0, fBallCnt)
            Assert.Equal(Math.Min(max + 1, 30), fBallMax)
            Assert.Equal(colour + 1, Player().Color)
        Next
        Assert.Equal(2, fScore)
        Assert.Equal(FUNC_MAIN, Func)
    End Sub

    <Fact>
    Public Sub OtherColourTouchEndsGameAndReturnsToTitleAfter500Frames()
        PlayInit()
        Func = FUNC_MAIN
        ' The ball's top sits 15 above the player, so its 16-pixel height overlaps by one row, the
        ' edge case IsHit's test pins down.
        Dim ball As Ball = PlaceBall(CInt(Player().X), CInt(Player().Y) - 15)
        If ball.Color = Player().Color Then ball.NextColor()
        HitCheck()
        Assert.Equal(FUNC_GAMEOVER, Func)
        Assert.Equal(0, fScore)
        ' The game-over screen must last exactly 500 GameOver calls: 499 keep FUNC_GAMEOVER and
        ' the 500th returns to the title.
        For frame As Integer = 1 To 499
            GameOver()
        Next
        Assert.Equal(FUNC_GAMEOVER, Func)
        GameOver()
        Assert.Equal(FUNC_TITLE, Func)
    End Sub

    <Fact>
    Public Sub ClosingTheGameWindowQuits()
        HoldKeys()
        Assert.Equal(0, CheckQuit())
        ' Close sets the stub's windowClosed flag, which ProcessMessage then reports as -1, and
        ' CheckQuit must turn that into 1.
        Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "タイトル").Close()
        Assert.Equal(1, CheckQuit())
    End Sub

    <Fact>
    Public Sub MoveKeepsReviseSpriteOnScreenAndFlagsOthersOut()
        Dim sprite As New MyChara()
        sprite.InitColor()
        sprite.Revise = DTRUE
        ' With Revise set, 620,470 moved by 4,4 would be 624,474, but is clamped to 608,448, that
        ' is 640 - 32 and 480 - 32.
        sprite.SetLocate(620, 470)
        sprite.Move(4, 4)
        Assert.Equal({608.0, 448.0, 0}, {sprite.X, sprite.Y, sprite.Out})
        sprite.Revise = DFALSE
        ' With Revise off, 608 - 610 = -2 stays off-screen and Out is set; 4 more gives 2 and
        ' clears it.
        sprite.Move(-610, 0)
        Assert.Equal({-2.0, DTRUE}, {sprite.X, sprite.Out})
        sprite.Move(4, 0)
        Assert.Equal(DFALSE, sprite.Out)
    End Sub

    <Fact>
    Public Sub BoundBallSnapsBackReversesAndStepsColourOnce()
        ClearBall()
        fBallMax = 1
        ' Each row is a start position and the expected snapped position: -3,-3 snaps to 0,0, and
        ' 700,500 to 624,464, which is 640 - 16 by 480 - 16.
        For Each corner As Integer() In {New Integer() {-3, -3, 0, 0}, New Integer() {700, 500, 624, 464}}
            Dim ball As Ball = PlaceBall(corner(0), corner(1))
            Dim colour As Integer = ball.Color
            Dim speed As Double() = {CDbl(GetType(Ball).GetField("fVX", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(ball)),
                                     CDbl(GetType(Ball).GetField("fVY", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(ball))}
            BoundBall(0)
            Assert.Equal({CDbl(corner(2)), CDbl(corner(3))}, {ball.X, ball.Y})
            Assert.Equal((colour + 1) Mod 5, ball.Color)
            ball.MoveEx()
            ' Moving back by exactly the old speed shows both velocity components were negated.
            Assert.Equal({corner(2) - speed(0), corner(3) - speed(1)}, {ball.X, ball.Y})
            ClearBall()
        Next
    End Sub

    <Fact>
    Public Sub ColoursWrapFrom4To0AndImagesFollow()
        Dim ball As New Ball()
        ball.InitEx()
        While ball.Color <> 4
            ball.NextColor()
        End While
        ball.NextColor()
        Assert.Equal({0, GetBallHandle(0)}, {ball.Color, ball.Handle})
        Dim chara As New MyChara()
        chara.InitColor()
        For turn As Integer = 1 To 5
            chara.NextColor()
        Next
        ' Five steps make a full cycle of five colours, so the expected 0 means InitColor starts
        ' at colour 0.
        Assert.Equal({0, GetMyCharaHandle(0)}, {chara.Color, chara.Handle})
    End Sub

    <Fact>
    Public Sub CreateBallStopsAtMaximumAndWhenSlotsRunOutAndClearBallEmptiesAll()
        ClearBall()
        fBallMax = 2
        For attempt As Integer = 1 To 3
            CreateBall()
        Next
        Assert.Equal(2, fBallCnt)
        fBallMax = 100
        For attempt As Integer = 1 To BALL_MAX + 2
            CreateBall()
        Next
        ' BALL_MAX + 2 attempts fill BALL_MAX + 1 slots, and BallID then reports -1 for no free
        ' slot.
        Assert.Equal(BALL_MAX + 1, fBallCnt)
        Assert.Equal(-1, BallID())
        ClearBall()
        Assert.Equal(0, fBallCnt)
        Assert.All(Balls(), Sub(b) Assert.Null(b))
    End Sub

    <Fact>
    Public Sub IsHitOnlyWhereTopLeftPlacedSpritesOverlap()
        ' Edges are exclusive: a 32-wide sprite at 100 covers 100 to 131, so 131 overlaps and 132
        ' does not; vertically, 85 plus 16 reaches row 100 but 84 does not.
        Assert.True(IsHit(100, 100, 32, 32, 131, 100, 16, 16))
        Assert.False(IsHit(100, 100, 32, 32, 132, 100, 16, 16))
        Assert.True(IsHit(100, 100, 32, 32, 100, 85, 16, 16))
        Assert.False(IsHit(100, 100, 32, 32, 100, 84, 16, 16))
    End Sub
End Class
