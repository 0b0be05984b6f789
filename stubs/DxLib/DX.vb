' Stand-in for the DX Library's .NET wrapper (DxLibDLL.DX), which needs Windows and DirectX.
' Only the members that the game calls: it draws into a 640 x 480 back buffer shown in a
' WinForms window, reads the keyboard of the X display as pad 1, and plays no sound.
Imports System.Drawing.Imaging

Public Class DX
    Public Const [TRUE] As Integer = 1
    Public Const DX_SCREEN_BACK As Integer = -2
    Public Const DX_PLAYTYPE_LOOP As Integer = 3

    Private Shared sWindowed As Integer = 1
    Private Shared sTitle As String = ""
    Private Shared sWindow As GameWindow
    Private Shared sBack As New Bitmap(640, 480)
    Private Shared sDraw As Graphics = Graphics.FromImage(sBack)
    Private Shared sBright As New ImageAttributes()
    Private Shared sBrightKeyed As New ImageAttributes()
    Private Shared sGraphs As New List(Of Bitmap)
    Private Shared sSounds As Integer
    Private Shared sRandom As New Random()
    Private Shared sFont As New Font(FontFamily.GenericMonospace, 12, GraphicsUnit.Pixel)

    ' Pad bits of GetJoypadInputState(4097), read off the keyboard: the X key symbols of Down,
    ' Left, Right, Up, Z, X, C, A, S, D, Q, W, (none) and Space.
    Private Shared ReadOnly sPadKeys As Integer() = {&HFF54, &HFF51, &HFF53, &HFF52, &H7A, &H78, &H63, &H61, &H73, &H64, &H71, &H77, 0, &H20}

    ' As the DX Library does, the keys are read off the keyboard at each call, whether or not
    ' the program's messages are being handled: from the X server, through a connection of its own.
    Private Shared sDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)

    <Runtime.InteropServices.DllImport("libX11")>
    Private Shared Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function

    <Runtime.InteropServices.DllImport("libX11")>
    Private Shared Function XQueryKeymap(display As IntPtr, keys As Byte()) As Integer
    End Function

    <Runtime.InteropServices.DllImport("libX11")>
    Private Shared Function XKeysymToKeycode(display As IntPtr, keysym As IntPtr) As Byte
    End Function

    ' Whether the key is held now, over any window.
    Private Shared Function Held(keysym As Integer) As Boolean
        If sDisplay = IntPtr.Zero OrElse keysym = 0 Then Return False
        Dim map(31) As Byte
        XQueryKeymap(sDisplay, map)
        Dim code As Integer = XKeysymToKeycode(sDisplay, New IntPtr(keysym))
        Return (map(code \ 8) And (1 << (code Mod 8))) <> 0
    End Function

    Shared Sub New()
        sBrightKeyed.SetColorKey(Color.Black, Color.Black)
    End Sub

    Public Shared Function ChangeWindowMode(flag As Integer) As Integer
        sWindowed = flag
        Return 0
    End Function

    Public Shared Function SetWindowText(text As String) As Integer
        sTitle = text
        Return 0
    End Function

    Public Shared Function SetMainWindowText(text As String) As Integer
        Return SetWindowText(text)
    End Function

    Public Shared Function DxLib_Init() As Integer
        sWindow = New GameWindow()
        sWindow.Text = sTitle
        If sWindowed = 1 Then
            sWindow.ClientSize = New Size(640, 480)
        Else
            sWindow.FormBorderStyle = FormBorderStyle.None
            sWindow.Bounds = Screen.PrimaryScreen.Bounds
        End If
        sWindow.Show()
        sWindow.Activate()
        Application.DoEvents()
        Return 0
    End Function

    Public Shared Function DxLib_End() As Integer
        If sWindow IsNot Nothing AndAlso Not sWindow.IsDisposed Then sWindow.Close()
        Return 0
    End Function

    Public Shared Function ProcessMessage() As Integer
        Application.DoEvents()
        If sWindow IsNot Nothing AndAlso sWindow.IsDisposed Then Return -1
        Return 0
    End Function

    ''' <summary>
    ''' The screen argument is ignored and drawing always goes to the back bitmap. The DX Library
    ''' switches its drawing target to the screen named.
    ''' </summary>
    Public Shared Function SetDrawScreen(screen As Integer) As Integer
        Return 0
    End Function

    Public Shared Function ClearDrawScreen() As Integer
        sDraw.Clear(Color.Black)
        Return 0
    End Function

    Public Shared Function ScreenFlip() As Integer
        If sWindow Is Nothing OrElse sWindow.IsDisposed Then Return 0
        Using g = Graphics.FromImage(sWindow.Front)
            g.DrawImageUnscaled(sBack, 0, 0)
        End Using
        sWindow.Invalidate()
        sWindow.Update()
        Return 0
    End Function

    Public Shared Function LoadGraph(file As String) As Integer
        file = file.Replace("\", "/")
        If Not IO.File.Exists(file) Then Return -1
        Using img = Image.FromFile(file)
            sGraphs.Add(New Bitmap(img))
        End Using
        Return sGraphs.Count - 1
    End Function

    Public Shared Function InitGraph() As Integer
        For Each g In sGraphs
            g.Dispose()
        Next
        sGraphs.Clear()
        Return 0
    End Function

    Public Shared Function GetGraphSize(handle As Integer, ByRef w As Integer, ByRef h As Integer) As Integer
        If Not Valid(handle) Then Return -1
        w = sGraphs(handle).Width
        h = sGraphs(handle).Height
        Return 0
    End Function

    Private Shared Function Valid(handle As Integer) As Boolean
        Return handle >= 0 AndAlso handle < sGraphs.Count
    End Function

    ' Draws a part of a graph into the destination rectangle; trans 1 leaves pure black undrawn.
    Private Shared Function Blit(handle As Integer, dest As Rectangle, src As Rectangle, trans As Integer) As Integer
        sDraw.DrawImage(sGraphs(handle), dest, src.X, src.Y, src.Width, src.Height, GraphicsUnit.Pixel, If(trans = [TRUE], sBrightKeyed, sBright))
        Return 0
    End Function

    Public Shared Function DrawGraph(x As Integer, y As Integer, handle As Integer, trans As Integer) As Integer
        If Not Valid(handle) Then Return -1
        Dim size = sGraphs(handle).Size
        Return Blit(handle, New Rectangle(New Point(x, y), size), New Rectangle(Point.Empty, size), trans)
    End Function

    Public Shared Function DrawExtendGraph(x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, handle As Integer, trans As Integer) As Integer
        If Not Valid(handle) Then Return -1
        Return Blit(handle, Rectangle.FromLTRB(x1, y1, x2, y2), New Rectangle(Point.Empty, sGraphs(handle).Size), trans)
    End Function

    Public Shared Function DrawRotaGraph(x As Integer, y As Integer, extRate As Double, angle As Double, handle As Integer, trans As Integer, turn As Integer) As Integer
        If Not Valid(handle) Then Return -1
        Dim size = sGraphs(handle).Size
        Dim state = sDraw.Save()
        sDraw.TranslateTransform(x, y)
        sDraw.RotateTransform(CSng(angle * 180 / Math.PI))
        sDraw.ScaleTransform(CSng(If(turn = 0, extRate, -extRate)), CSng(extRate))
        Blit(handle, New Rectangle(-size.Width \ 2, -size.Height \ 2, size.Width, size.Height), New Rectangle(Point.Empty, size), trans)
        sDraw.Restore(state)
        Return 0
    End Function

    Public Shared Function DrawRectGraph(destX As Integer, destY As Integer, srcX As Integer, srcY As Integer, w As Integer, h As Integer, handle As Integer, trans As Integer, turn As Integer) As Integer
        If Not Valid(handle) Then Return -1
        Dim src = Rectangle.Intersect(New Rectangle(srcX, srcY, w, h), New Rectangle(Point.Empty, sGraphs(handle).Size))
        Dim dest = New Rectangle(destX, destY, src.Width, src.Height)
        If turn <> 0 Then dest = New Rectangle(destX + src.Width, destY, -src.Width, src.Height)
        Return Blit(handle, dest, src, trans)
    End Function

    Public Shared Function SetDrawBright(r As Integer, g As Integer, b As Integer) As Integer
        Dim matrix As New ColorMatrix()
        matrix.Matrix00 = r / 255.0F
        matrix.Matrix11 = g / 255.0F
        matrix.Matrix22 = b / 255.0F
        sBright.SetColorMatrix(matrix)
        sBrightKeyed.SetColorMatrix(matrix)
        Return 0
    End Function

    Public Shared Function GetColor(r As Integer, g As Integer, b As Integer) As Integer
        Return (r << 16) Or (g << 8) Or b
    End Function

    Public Shared Function DrawString(x As Integer, y As Integer, text As String, colour As Integer) As Integer
        Using brush As New SolidBrush(Color.FromArgb(255, Color.FromArgb(colour)))
            sDraw.DrawString(text, sFont, brush, x, y)
        End Using
        Return 0
    End Function

    Public Shared Function GetDrawStringWidth(text As String, length As Integer) As Integer
        Return CInt(sDraw.MeasureString(text.Substring(0, Math.Min(length, text.Length)), sFont).Width)
    End Function

    Public Shared Function DrawCircle(x As Integer, y As Integer, r As Integer, colour As Integer) As Integer
        Using brush As New SolidBrush(Color.FromArgb(255, Color.FromArgb(colour)))
            sDraw.FillEllipse(brush, x - r, y - r, r * 2, r * 2)
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' inputType is ignored here and no joypad is read: only the keyboard sets bits. The DX Library
    ''' reads the devices that inputType names.
    ''' </summary>
    Public Shared Function GetJoypadInputState(inputType As Integer) As Integer
        Dim mask As Integer = 0
        For i = 0 To sPadKeys.Length - 1
            If Held(sPadKeys(i)) Then mask = mask Or (1 << i)
        Next
        Return mask
    End Function

    ''' <summary>
    ''' Only Escape and Return are mapped, and every other key code gives 0. The DX Library reports
    ''' every key.
    ''' </summary>
    Public Shared Function CheckHitKey(code As Integer) As Integer
        Select Case code
            Case &H1
                Return If(Held(&HFF1B), 1, 0) ' Escape
            Case &H1C
                Return If(Held(&HFF0D), 1, 0) ' Return
        End Select
        Return 0
    End Function

    Public Shared Function GetNowCount() As Integer
        Return Environment.TickCount And Integer.MaxValue
    End Function

    Public Shared Function WaitTimer(ms As Integer) As Integer
        Threading.Thread.Sleep(ms)
        Return 0
    End Function

    Public Shared Function GetRand(n As Integer) As Integer
        Return sRandom.Next(0, n + 1)
    End Function

    ' No audio device here: sounds get handles and play nothing.
    Public Shared Function LoadSoundMem(file As String) As Integer
        sSounds += 1
        Return sSounds
    End Function

    Public Shared Function InitSoundMem() As Integer
        sSounds = 0
        Return 0
    End Function

    Public Shared Function PlaySoundMem(handle As Integer, playType As Integer) As Integer
        Return 0
    End Function

    Public Shared Function StopSoundMem(handle As Integer) As Integer
        Return 0
    End Function

    Public Shared Function ChangeVolumeSoundMem(volume As Integer, handle As Integer) As Integer
        Return 0
    End Function

    ' The game window: shows the front buffer stretched to its client area.
    Private Class GameWindow
        Inherits Form

        Public ReadOnly Front As New Bitmap(640, 480)

        Public Sub New()
            DoubleBuffered = True
            StartPosition = FormStartPosition.CenterScreen
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.DrawImage(Front, ClientRectangle)
        End Sub
    End Class
End Class
