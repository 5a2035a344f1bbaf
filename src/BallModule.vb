' Owns a fixed pool of ball slots and the five color images they share. CreateBall fills the first
' free slot while fBallCnt is below fBallMax. MoveBall and DrawBall walk every slot each frame.
' BoundBall pushes a ball that left the screen back inside, reverses the crossed axis and advances
' its color. The Get accessors read one slot and expect it to be filled.
Option Explicit On
Imports DxLibDLL.DX

Module BallModule
    Public Const BALL_MAX As Integer = 50
    ''' <summary>
    ''' Indices 0 to 4 match Ball's color range, so a ball's color index selects its image directly.
    ''' </summary>
    Dim hndBall(4) As Integer
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 51 slots, 0 through BALL_MAX; a slot holding
    ''' Nothing is free.
    ''' </summary>
    Dim oBall(BALL_MAX) As Ball
    Public Sub BallLoad()
        hndBall(0) = LoadGraph("arc\ball_r.png")
        hndBall(1) = LoadGraph("arc\ball_g.png")
        hndBall(2) = LoadGraph("arc\ball_b.png")
        hndBall(3) = LoadGraph("arc\ball_y.png")
        hndBall(4) = LoadGraph("arc\ball_w.png")
    End Sub
    Public Function GetBallHandle(ByVal pColor As Integer) As Integer
        Return (hndBall(pColor))
    End Function

    Public Function BallExists(ByVal pId As Integer) As Boolean

        If Not (oBall(pId) Is Nothing) Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Sub CreateBall()
        '一個作成する
        Dim vID As Integer
        ' The limit comes from fBallMax, which PlayInit sets to 2 at the start of each play.
        If fBallCnt >= fBallMax Then Exit Sub
        vID = BallID()
        ' BallID gives -1 when every slot is taken, so no ball is made and the count stays
        ' unchanged.
        If vID = -1 Then Exit Sub
        oBall(vID) = New PanicBall.Ball()
        oBall(vID).InitEx()
        fBallCnt = fBallCnt + 1
    End Sub
    Public Sub EraseBall(ByVal pId As Integer)
        oBall(pId) = Nothing
        fBallCnt = fBallCnt - 1
    End Sub
    Public Sub ClearBall()
        Dim i As Integer
        For i = 0 To BallModule.BALL_MAX
            BallModule.EraseBall(i)
        Next
        ' EraseBall decremented the count once for every slot, including empty ones, so the count
        ' is set back to 0 here.
        fBallCnt = 0
    End Sub
    Public Sub MoveBall()
        Dim i As Integer
        For i = 0 To BallModule.BALL_MAX
            If BallExists(i) Then
                oBall(i).MoveEx()
                If oBall(i).Out = DTRUE Then
                    BoundBall(i)
                End If
            End If
        Next
    End Sub
    Public Sub BoundBall(pid As Integer)
        ' Each edge is checked on its own, so a ball leaving through a corner reverses both axes;
        ' for example, X = -2 with fVX = -2 becomes X = 0 with fVX = 2.
        If oBall(pid).X < 0 Then
            oBall(pid).X = 0
            oBall(pid).BoundX()
        End If
        If oBall(pid).X + oBall(pid).Width > SCREEN_W Then
            oBall(pid).X = SCREEN_W - oBall(pid).Width
            oBall(pid).BoundX()
        End If
        If oBall(pid).Y < 0 Then
            oBall(pid).Y = 0
            oBall(pid).BoundY()
        End If
        If oBall(pid).Y + oBall(pid).Height > SCREEN_H Then
            oBall(pid).Y = SCREEN_H - oBall(pid).Height
            oBall(pid).BoundY()
        End If
        ' The color advances once per call, wrapping from 4 back to 0.
        oBall(pid).NextColor()
    End Sub
    Public Sub DrawBall()
        Dim i As Integer
        For i = 0 To BallModule.BALL_MAX
            If BallExists(i) Then oBall(i).Draw()
        Next
    End Sub
    ''' <summary>
    ''' Linear scan that returns the lowest empty slot, or -1 when all 51 slots are filled.
    ''' </summary>
    Public Function BallID() As Integer
        Dim vCnt As Integer
        Dim vID As Integer = -1
        For vCnt = 0 To BALL_MAX
            If oBall(vCnt) Is Nothing Then
                vID = vCnt
                Exit For
            End If
        Next
        Return vID
    End Function

    Public Function GetBallX(ByVal pid As Integer) As Integer
        Return (oBall(pid).X)
    End Function
    Public Function GetBallY(ByVal pid As Integer) As Integer
        Return (oBall(pid).Y)
    End Function

    Public Function GetBallW(ByVal pid As Integer) As Integer
        Return (oBall(pid).Width)
    End Function
    Public Function GetBallH(ByVal pid As Integer) As Integer
        Return (oBall(pid).Height)
    End Function
    ''' <summary>
    ''' Color is typed Object, so the boxed index is converted back to Integer when it is returned.
    ''' </summary>
    Public Function GetBallC(ByVal pid As Integer) As Integer
        Return (oBall(pid).Color)
    End Function
End Module
