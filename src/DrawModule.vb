''' <summary>
''' The field's background and the side panels: x 0 to 160 and 480 to 640 beside the field.
''' </summary>
Module DrawModule
    '背景（下へスクロール）
    Public Sub DrawBack()
        ' The background is drawn twice, one SCREEN_H apart, and vY wraps with vScroll so that the
        ' seam moves down. With vScroll one screen height plus 20, vY is 20 and the upper copy
        ' starts at 20 minus SCREEN_H.
        Dim vY As Integer = vScroll Mod SCREEN_H
        ' hBack is indexed from zero, while vStage counts from one.
        EDraw(SCREEN_X, vY, hBack(vStage - 1), DFALSE)
        EDraw(SCREEN_X, vY - SCREEN_H, hBack(vStage - 1), DFALSE)
    End Sub

    '情報表示
    Public Sub DrawInfo()
        Dim vWhite As Long = GetC(255, 255, 255)
        Dim vW, vH As Integer

        DrawScore()
        EWrite(10, 140, "RATE  x" & vScoreRate, vWhite)
        EWrite(10, 180, "STAGE " & vLoop & "-" & vStage, vWhite)

        If oFighter IsNot Nothing Then
            EWrite(490, 20, "SHIELD " & oFighter.Shield, vWhite)
            EWrite(490, 50, "BOMB   " & oFighter.Bomb, vWhite)
            EWrite(490, 80, "LASER  " & oFighter.Laser, vWhite)
        End If

        'ボスの体力ゲージ
        If vBossEntry = 1 AndAlso oEnemy(vBossID) IsNot Nothing Then
            DxLibDLL.DX.GetGraphSize(hBossGadge(0), vW, vH)
            EWrite(490, 140, "BOSS", vWhite)
            EDraw(490, 160, hBossGadge(0), DFALSE)
            ' The empty gauge is drawn first, and then the fill is stretched over it to a width of
            ' HP over BOSS_MAXHP. For a 200-wide gauge at half HP, the fill ends at x 590.
            EDrawEx(490, 160, CInt(490 + vW * oEnemy(vBossID).HP / BOSS_MAXHP), 160 + vH, hBossGadge(1), DFALSE)
        End If
    End Sub

    'スコア表示
    Public Sub DrawScore()
        Dim vWhite As Long = GetC(255, 255, 255)

        EWrite(10, 20, "SCORE", vWhite)
        ' Both scores are zero-padded to ten digits.
        EWrite(10, 40, Format(vScore, "0000000000"), vWhite)
        EWrite(10, 80, "HISCORE", vWhite)
        EWrite(10, 100, Format(vHiscore, "0000000000"), vWhite)
    End Sub
End Module
