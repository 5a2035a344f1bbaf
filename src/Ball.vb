' A ball sprite whose image follows a color index from 0 to 4. InitEx places and launches it,
' MoveEx steps it by its velocity each frame, and BallModule flips a velocity component and
' advances the color whenever it leaves the screen.
Imports DxLibDLL.DX

Public Class Ball
    Inherits Sprite

    Dim cColor As Integer
    Dim fVX As Double
    Dim fVY As Double
    Const COLOR_MIN As Integer = 0
    Const COLOR_MAX As Integer = 4
    Public Sub New()

    End Sub
    ''' <summary>
    ''' GetRand(n) returns 0 through n, so the color is 0–4 and fVX is -2 or 2; the ball starts at Y
    ''' = 1 moving down at 2 per frame.
    ''' </summary>
    Public Sub InitEx()
        Dim vRange As Integer
        Dim vDir As Integer
        Dim vDirs() As Integer = {-1, 1}
        Me.cColor = GetRand(COLOR_MAX)
        Me.SetHandleEx()
        vRange = 608
        Me.X = SCREEN_X + GetRand(vRange)
        Me.Y = 1
        vDir = GetRand(1)
        Me.fVX = vDirs(vDir) * 2
        Me.fVY = 2
        Me.Revise = DFALSE
    End Sub
    Public Sub MoveEx()
        Me.Move(Me.fVX, Me.fVY)
    End Sub
    Public Sub BoundX()
        Me.fVX = -Me.fVX
    End Sub
    Public Sub BoundY()
        Me.fVY = -Me.fVY
    End Sub
    Public Sub NextColor()
        Me.cColor = Me.cColor + 1
        If Me.cColor > Ball.COLOR_MAX Then Me.cColor = Ball.COLOR_MIN
        Me.SetHandleEx()
    End Sub
    Public ReadOnly Property Color() As Object
        Get
            Return Me.cColor
        End Get
    End Property
    Public Sub SetHandleEx()
        Me.Handle = BallModule.GetBallHandle(Me.cColor)
    End Sub
End Class
