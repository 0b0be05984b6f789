''' <summary>
''' A bomb lasts 60 frames. Each frame it erases every enemy bullet, damages every enemy and
''' destroys the broken ones other than the boss, as a shot would, and shows the blast.
''' </summary>
Public Class BombEffect
    Dim fErase As Integer
    Dim vLevel As Integer

    Public Sub New()
        vLevel = 0
        fErase = 0
        EMPlay(hSBomb, 1)
    End Sub

    Public Sub Bomb()
        Dim i As Integer

        For i = 0 To 499
            oBallet(i) = Nothing
        Next i

        For i = 0 To 499
            If oEnemy(i) IsNot Nothing Then
                oEnemy(i).Damage()
                If oEnemy(i).Break = 1 And oEnemy(i).EnemyType <> ENEMY_TYPE_BOSS Then EnemyBreak(i)
            End If
        Next i

        '爆風
        For i = 0 To 9
            EDraw(SCREEN_X + Rand(SCREEN_W - 36), SCREEN_Y + Rand(SCREEN_H - 36), hExplode(vLevel Mod 3), DTRUE)
        Next i
        vLevel += 1
        If vLevel >= 60 Then fErase = 1
    End Sub

    Public ReadOnly Property beErase()
        Get
            Return fErase
        End Get
    End Property
End Class

Module BombModule
    Public Sub BombMain()
        If oBomb IsNot Nothing Then
            oBomb.Bomb()
            If oBomb.beErase = 1 Then oBomb = Nothing
        End If
    End Sub
End Module
