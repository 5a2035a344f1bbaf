' Stand-in for DxLib's .NET wrapper (DxLibDLL.DX), which drives a native Windows game library.
' It is not DxLib: it holds only the members PanicBall calls and does their work with Windows
' Forms and System.Drawing: one game window, a 640x480 back buffer shown at ScreenFlip, and pad 1
' and Esc read from the game window's keyboard.
Public NotInheritable Class DX
    Public Const DX_SCREEN_BACK As Integer = -2
    Public Const DX_INPUT_PAD1 As Integer = &H1
    Public Const DX_INPUT_KEY_PAD1 As Integer = &H1001
    Public Const PAD_INPUT_LEFT As Integer = &H2
    Public Const PAD_INPUT_RIGHT As Integer = &H4
    Public Const PAD_INPUT_10 As Integer = &H2000
    Public Const KEY_INPUT_ESCAPE As Integer = &H1

    Private Const SCREEN_W As Integer = 640
    Private Const SCREEN_H As Integer = 480
    Private Const FRAME_MS As Integer = 1000 \ 60

    Private Shared windowMode As Integer = 1
    Private Shared window As GameWindow
    Private Shared windowClosed As Boolean
    Private Shared ReadOnly backBuffer As New Bitmap(SCREEN_W, SCREEN_H)
    Private Shared canvas As Graphics
    Private Shared ReadOnly graphs As New List(Of Image)
    Private Shared ReadOnly keysDown As New HashSet(Of Keys)
    Private Shared ReadOnly frameClock As Stopwatch = Stopwatch.StartNew()
    Private Shared ReadOnly randomizer As New Random()

    ''' <summary>The game window: records its keys and shows the back buffer, stretched to fill it.</summary>
    Private Class GameWindow
        Inherits Form

        Public Sub New()
            Me.DoubleBuffered = True
        End Sub
        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            ' Arrow keys reach OnKeyDown instead of moving focus.
            Return True
        End Function
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            keysDown.Add(e.KeyCode)
        End Sub
        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            keysDown.Remove(e.KeyCode)
        End Sub
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.DrawImage(backBuffer, Me.ClientRectangle)
        End Sub
        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            windowClosed = True
            MyBase.OnFormClosed(e)
        End Sub
    End Class

    Public Shared Function ChangeWindowMode(flag As Integer) As Integer
        windowMode = flag
        Return 0
    End Function

    Public Shared Function DxLib_Init() As Integer
        window = New GameWindow()
        If windowMode = 0 Then
            window.FormBorderStyle = FormBorderStyle.None
            window.StartPosition = FormStartPosition.Manual
            window.Bounds = Screen.PrimaryScreen.Bounds
            window.WindowState = FormWindowState.Maximized
        Else
            window.FormBorderStyle = FormBorderStyle.FixedSingle
            window.ClientSize = New Size(SCREEN_W, SCREEN_H)
        End If
        window.Show()
        window.Activate()
        Return 0
    End Function

    Public Shared Function DxLib_End() As Integer
        window.Dispose()
        Return 0
    End Function

    Public Shared Function SetWindowText(text As String) As Integer
        window.Text = text
        Return 0
    End Function

    ''' <summary>
    ''' The screen argument is ignored and every call targets the 640x480 back buffer, whereas
    ''' DxLib's SetDrawScreen switches the draw target, for example to the front screen.
    ''' </summary>
    Public Shared Function SetDrawScreen(screen As Integer) As Integer
        canvas = Graphics.FromImage(backBuffer)
        Return 0
    End Function

    Public Shared Function ClearDrawScreen() As Integer
        canvas.Clear(Color.Black)
        Return 0
    End Function

    Public Shared Function ScreenFlip() As Integer
        window.Invalidate()
        window.Update()
        Dim rest As Long = FRAME_MS - frameClock.ElapsedMilliseconds
        If rest > 0 Then Threading.Thread.Sleep(CInt(rest))
        frameClock.Restart()
        Return 0
    End Function

    Public Shared Function ProcessMessage() As Integer
        Application.DoEvents()
        Return If(windowClosed, -1, 0)
    End Function

    Public Shared Function LoadGraph(path As String) As Integer
        Try
            graphs.Add(New Bitmap(path.Replace("\"c, IO.Path.DirectorySeparatorChar)))
        Catch ex As ArgumentException
            Return -1
        End Try
        Return graphs.Count - 1
    End Function

    Public Shared Function GetGraphSize(handle As Integer, ByRef sizeX As Integer, ByRef sizeY As Integer) As Integer
        If handle < 0 OrElse handle >= graphs.Count Then Return -1
        sizeX = graphs(handle).Width
        sizeY = graphs(handle).Height
        Return 0
    End Function

    Public Shared Function DrawGraph(x As Integer, y As Integer, handle As Integer, transFlag As Integer) As Integer
        If handle < 0 OrElse handle >= graphs.Count Then Return -1
        canvas.CompositingMode = If(transFlag = 0, CompositingMode.SourceCopy, CompositingMode.SourceOver)
        canvas.DrawImage(graphs(handle), x, y, graphs(handle).Width, graphs(handle).Height)
        Return 0
    End Function

    Public Shared Function GetColor(red As Integer, green As Integer, blue As Integer) As Integer
        Return Color.FromArgb(red, green, blue).ToArgb()
    End Function

    Public Shared Function DrawString(x As Integer, y As Integer, text As String, color As Integer) As Integer
        canvas.CompositingMode = CompositingMode.SourceOver
        Using brush As New SolidBrush(Drawing.Color.FromArgb(color))
            canvas.DrawString(text, SystemFonts.DefaultFont, brush, x, y)
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' inputType is ignored and only the keyboard's Left, Right and Space are read, whereas DxLib
    ''' reads the devices that inputType names, such as keyboard plus joypad 1 for
    ''' DX_INPUT_KEY_PAD1.
    ''' </summary>
    Public Shared Function GetJoypadInputState(inputType As Integer) As Integer
        Dim state As Integer = 0
        If keysDown.Contains(Keys.Left) Then state = state Or PAD_INPUT_LEFT
        If keysDown.Contains(Keys.Right) Then state = state Or PAD_INPUT_RIGHT
        If keysDown.Contains(Keys.Space) Then state = state Or PAD_INPUT_10
        Return state
    End Function

    ''' <summary>
    ''' Only Esc is recognised and any other key code gives 0 even while held, unlike DxLib, which
    ''' checks whichever key the code names.
    ''' </summary>
    Public Shared Function CheckHitKey(keyCode As Integer) As Integer
        Return If(keyCode = KEY_INPUT_ESCAPE AndAlso keysDown.Contains(Keys.Escape), 1, 0)
    End Function

    Public Shared Function GetRand(maxValue As Integer) As Integer
        Return randomizer.Next(maxValue + 1)
    End Function
End Class
