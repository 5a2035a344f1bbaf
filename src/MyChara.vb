' A player sprite that keeps a color index from 0 to 4 and takes its image for that index from
' MyCharaModule, refreshing the image whenever the index is reset or advanced.
Option Explicit On
Option Strict On
Public Class MyChara
    Inherits Sprite

    Dim cColor As Integer
    Const COLOR_MIN As Integer = 0
    Const COLOR_MAX As Integer = 4
    Public Sub New()

    End Sub
    Public Sub SetLocate(ByVal pX As Double, pY As Double)
        Me.X = pX
        Me.Y = pY
    End Sub
    Public Sub InitColor()
        Me.cColor = 0
        Me.SetHandleEx()
    End Sub
    Public Sub NextColor()
        Me.cColor = Me.cColor + 1
        ' Advancing past 4 wraps back to 0.
        If Me.cColor > MyChara.COLOR_MAX Then Me.cColor = MyChara.COLOR_MIN
        Me.SetHandleEx()
    End Sub
    Public ReadOnly Property Color() As Object
        Get
            Return Me.cColor
        End Get
    End Property
    Public Sub SetHandleEx()
        Me.Handle = MyCharaModule.GetMyCharaHandle(Me.cColor)
    End Sub
End Class
