''' <summary>
''' The boss's end: for 120 frames, an explosion every fourth frame scattered within 60 of the
''' boss's centre. DrawExplode draws them and starts the fade once beErase is 1.
''' </summary>
Public Class BossExplode
    Dim fX As Double
    Dim fY As Double
    Dim fErase As Integer
    Dim vLevel As Integer

    Public Sub New(ByVal pX As Double, ByVal pY As Double)
        fX = pX
        fY = pY
        vLevel = 0
        fErase = 0
    End Sub

    Public Sub Bomb()
        Dim vID As Integer

        If vLevel Mod 4 = 0 Then
            vID = GetExplodeID()
            ' The explosion image is 36 wide, so 18 is taken off to centre it.
            If vID <> -1 Then oExplode(vID) = New Explode(fX - 18 + GetRang(60), fY - 18 + GetRang(60))
        End If
        vLevel += 1
        If vLevel >= 120 Then fErase = 1
    End Sub

    Public ReadOnly Property beErase()
        Get
            Return fErase
        End Get
    End Property
End Class
