' Player ship. FighterMove runs once per frame: it counts down invulnerability, reads the pad,
' fires normal shots or the laser, triggers a bomb, and moves the ship at half speed in slow mode.
' Normal fire and laser share one rapid-fire counter, vShotCnt. Laser energy stays within 0..1000,
' while shield and bombs cap at 5, and a capped surplus is paid out as score.
Imports DxLibDLL

Public Class Fighter
    Inherits Sprite

    Dim fSlow As Integer
    Dim fShield As Integer
    Dim fLaser As Integer
    Dim fBomb As Integer
    Dim fOver As Integer
    Dim fInvisible As Integer

    ''' <summary>
    ''' Rows are picked by shot type. The seven-entry row fans bullets from 225° to 315°, and the
    ''' other row sends its first five bullets straight up at 270°.
    ''' </summary>
    Dim aShotX(,) As Double = {{-12, -8, -4, 0, 4, 8, 12}, {-8, -4, 0, 4, 8, 0, 0}}
    Dim aShotAngle(,) As Double = {{225, 235, 260, 270, 280, 305, 315}, {270, 270, 270, 270, 270, 270, 270}}

    Dim vShotCnt As Integer
    Dim vChargeCnt As Integer

    Public Sub New(ByVal pHandle As Integer, ByVal pX As Double, ByVal pY As Double)
        Handle = pHandle
        X = pX
        Y = pY
        vShotCnt = 0
        fShield = 3
        fLaser = 1000
        fBomb = 3
        fInvisible = 0
        fOver = 0
        Revise = 1
        vChargeCnt = 0
    End Sub

    Public Sub AtariDraw()
        ' Marks the hit circle, 4 px in radius, at the sprite's centre.
        Dim vCX As Double = X + Width / 2
        Dim vCY As Double = Y + Height / 2

        DX.DrawCircle(CInt(vCX), CInt(vCY), 4, DX.GetColor(255, 255, 255))
    End Sub

    Public Sub FighterMove()
        If fInvisible > 0 Then fInvisible -= 1

        vChargeCnt += 1
        If vChargeCnt >= 9999 Then vChargeCnt = 0

        ' Slow mode lasts only while the laser button is held, so it is cleared every frame.
        fSlow = 0

        Dim vKey As Integer = EStick1(4097)
        Dim vMX As Double = 0
        Dim vMY As Double = 0

        ' Fires when vShotCnt is a multiple of RAPID_NORMAL. Resetting the counter to 0 restarts
        ' the interval for the laser as well.
        If (vKey And stConfig.ShotButton) <> 0 And fInvisible <= 0 AndAlso vShotCnt Mod RAPID_NORMAL = 0 Then
            vShotCnt = 0
            Fire(SHOT_NORMAL)
        End If

        ' Each laser volley drains 20 energy, so a full 1000 allows 50 volleys. Releasing the
        ' button refills the gauge to 1000 at once, because LaserGain clamps it.
        If (vKey And stConfig.LaserButton) <> 0 And fInvisible <= 0 Then
            fSlow = 1
            If vShotCnt Mod RAPID_LASER = 0 And fLaser > 0 Then
                vShotCnt = 0
                Fire(SHOT_LASER)
                LaserGain(-20)
            End If
        Else
            LaserGain(1000)
        End If

        ' A bomb needs stock, no active BombEffect and no invulnerability, and using one lowers
        ' the rate.
        If (vKey And stConfig.BombButton) <> 0 And fInvisible <= 0 And fBomb > 0 And oBomb Is Nothing Then
            RateDown()
            fBomb -= 1
            oBomb = New BombEffect()
        End If

        Dim vDiv As Integer
        If oFighter.Slow = 1 Then
            vDiv = 2
        Else
            vDiv = 1
        End If

        ' These are DxLib pad bits: 8 up, 1 down, 2 left, 4 right. Later checks overwrite earlier
        ' ones, so down beats up and right beats left.
        If (vKey And 8) <> 0 Then vMY = -FIGHTER_SPEED / vDiv
        If (vKey And 1) <> 0 Then vMY = FIGHTER_SPEED / vDiv
        If (vKey And 2) <> 0 Then vMX = -FIGHTER_SPEED / vDiv
        If (vKey And 4) <> 0 Then vMX = FIGHTER_SPEED / vDiv

        Move(vMX, vMY)

        vShotCnt += 1
        If vShotCnt > 99999 Then vShotCnt = 0
    End Sub

    Public Sub Fire(ByVal pShotType As Integer)
        Dim i As Integer
        Dim vID As Integer
        ' Shots start 37 px above the ship, and the -9 offset positions the spread around the
        ' sprite's centre.
        Dim vSX As Double = X + Width / 2 - 9
        Dim vMax As Integer

        If pShotType = SHOT_NORMAL Then
            EMPlay(hSShot, 1)
            vMax = 6
        ElseIf pShotType = SHOT_LASER Then
            EMPlay(hSLaser, 1)
            vMax = 4
        End If

        ' The bounds are inclusive: 0 To 6 gives seven normal shots and 0 To 4 gives five laser
        ' shots.
        For i = 0 To vMax
            vID = GetShotID()
            oShot(vID) = New Shot(pShotType, aShotAngle(pShotType, i), vSX + aShotX(pShotType, i), Y - 37)
        Next i
    End Sub

    Public Sub LaserGain(ByVal pEn As Integer)
        fLaser += pEn
        If fLaser <= 0 Then fLaser = 0
        If fLaser >= 1000 Then fLaser = 1000
    End Sub

    Public Sub ShieldGain(ByVal pSh As Integer)
        fShield += pSh
        ' A hit that leaves shield grants 60 frames of invulnerability, during which firing and
        ' bombing are blocked.
        If pSh < 0 And fShield > 0 Then fInvisible = 60
        ' Reaching 5 pays 2500 points even from exactly 4 + 1. A shield at 0 or below sets Over.
        If fShield >= 5 Then
            ScoreGain(2500, 0)
            fShield = 5
        End If
        If fShield <= 0 Then fOver = 1
    End Sub

    Public Sub AddBomb(ByVal pBom As Integer)
        fBomb += pBom
        ' Unlike the shield, bombs pay 5000 points only when they pass 5, so 5 + 1 scores but 4 +
        ' 1 does not.
        If fBomb > 5 Then
            ScoreGain(5000, 0)
            fBomb = 5
        End If
        If fBomb < 0 Then fBomb = 0
    End Sub

    Public Property Slow()
        Get
            Return fSlow
        End Get
        Set(value)
            fSlow = value
        End Set
    End Property

    Public ReadOnly Property Laser()
        Get
            Return fLaser
        End Get
    End Property

    Public ReadOnly Property Shield()
        Get
            Return fShield
        End Get
    End Property

    Public Property Bomb()
        Get
            Return fBomb
        End Get
        Set(value)
            ' The setter clamps only the upper limit of 5.
            If value > 5 Then value = 5
            fBomb = value
        End Set
    End Property

    Public ReadOnly Property Over()
        Get
            Return fOver
        End Get
    End Property

    Public ReadOnly Property Invisible()
        Get
            If fInvisible > 0 Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property
End Class
