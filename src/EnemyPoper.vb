''' <summary>
''' Queues a three-enemy formation. Each Pop call, made once per frame by EnemyEntry, places one
''' enemy in a free oEnemy slot. Fighters and helicopters step 40 px right along the top, while
''' tanks step 40 px down from fY. After three calls PopEnd becomes 1 and the poper is dropped.
''' </summary>
Public Class EnemyPoper
    Dim fX As Double
    Dim fY As Double
    Dim fEnemy As Integer
    Dim fPopEnd As Integer
    Dim vPopCnt As Integer

    Public Sub New(ByVal pEnemy As Integer, ByVal pX As Double, ByVal pY As Double)
        fX = pX
        fY = pY
        fEnemy = pEnemy
        fPopEnd = 0
        vPopCnt = 0
    End Sub

    Public Sub Pop()
        Dim vID As Integer = GetEnemyID()
        Select Case fEnemy
            Case ENEMY_FIGHTER, ENEMY_HELI
                If vID <> -1 Then oEnemy(vID) = New Enemy(fEnemy, fX, 0)
                fX += 40
            Case ENEMY_TANK, ENEMY_TANK_STAY
                If vID <> -1 Then oEnemy(vID) = New Enemy(fEnemy, fX, fY)
                fY += 40
        End Select
        vPopCnt += 1
        If vPopCnt >= 3 Then fPopEnd = 1
    End Sub

    Public ReadOnly Property PopEnd()
        Get
            Return fPopEnd
        End Get
    End Property
End Class
