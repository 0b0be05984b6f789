' Holds the game loop to 60 frames per second. FPS_Wait, called once per frame, sleeps until frame
' n of the current 60-frame cycle is due and records each frame's interval. Once per cycle it
' averages those intervals, and DrawFps shows 1000 divided by that average.
Imports DxLibDLL

Public Class FPSCtrl
    Private Const FLAME As Integer = 60

    Private vFpsCnt As Integer
    Private vCnt0T As Integer
    Private vFlag As Integer
    Dim f(FLAME) As Integer

    Dim vAve As Double

    Public Sub FPS_Wait()
        Dim vCnt1T As Integer
        Dim vWait As Integer

        If vFpsCnt = 0 Then
            ' At the start of a cycle it waits until one second after the previous cycle began. On
            ' the very first call vFlag is still 0, so there is no wait.
            If vFlag = 0 Then vWait = 0 Else vWait = vCnt0T + 1000 - DX.GetNowCount()
        Else
            ' Frame n is due at cycle start + n × 16.67 ms; for example, frame 30 is due at +500
            ' ms.
            vWait = vCnt0T + vFpsCnt * (1000 / 60) - DX.GetNowCount()
        End If

        If vWait > 0 Then EWait(vWait)

        vCnt1T = DX.GetNowCount()

        If vFpsCnt = 0 Then vCnt0T = vCnt1T
        f(vFpsCnt) = vCnt1T - vFlag
        vFlag = vCnt1T

        If vFpsCnt = FLAME - 1 Then
            vAve = 0
            For i = 0 To FLAME - 1
                vAve = vAve + f(i)
            Next i
            vAve /= FLAME
        End If
        vFpsCnt = (vFpsCnt + 1) Mod FLAME

    End Sub

    Public Sub DrawFps()
        Dim fps As Double

        ' Nothing is shown until the first full cycle has been averaged.
        If vAve = 0 Then Exit Sub
        fps = 1000 / vAve

        EWrite(485, 400, Format(fps, "000.0"), DX.GetColor(255, 255, 255))
    End Sub

End Class
