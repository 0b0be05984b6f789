''' <summary>
''' Resolves one frame's collisions over fixed slot arrays, where an empty slot is Nothing. HitCheck
''' tests every player shot against every enemy with the box test HitCheckA. It applies damage,
''' removes spent shots and passes destroyed enemies to EnemyBreak, then calls HitCheckPlayer.
''' HitCheckPlayer tests air enemies and enemy bullets against the player, spending an automatic
''' bomb or shield on a hit and freeing the player slot when Over becomes 1, then collects items.
''' Round bullets use HitCheckB, which also tests points behind a fast bullet along its path.
''' </summary>
Module HitCheckModule
    ''' <summary>
    ''' Used only in HitCheckB, where adding it turns a bullet's Angle around by half a turn.
    ''' </summary>
    Private Const PI As Double = 3.14
    Private Const PI2 = PI * 2
    '---------------------------------
    '       ショットと当たり判定
    '---------------------------------
    Sub HitCheck()
        ' While vFadeFlag is non-zero, no collision is checked at all, including the player checks
        ' at the end.
        If vFadeFlag <> 0 Then Exit Sub
        Dim fSX, fSY, fSW, fSH As Double
        Dim fEX, fEY, fEW, fEH As Double
        ' Shots and enemies both have 500 slots; each shot's box is read once and then compared
        ' with enemies in slot order.
        For I = 0 To 499
            If oShot(I) IsNot Nothing Then
                With oShot(I)
                    fSX = .X
                    fSY = .Y
                    fSW = .Width
                    fSH = .Height
                End With
                For J = 0 To 499
                    If oEnemy(J) IsNot Nothing Then
                        With oEnemy(J)
                            fEX = .X
                            fEY = .Y
                            fEW = .Width
                            fEH = .Height
                        End With
                        If HitCheckA(fSX, fSY, fSW, fSH, fEX, fEY, fEW, fEH) = 1 Then
                            'ヒットしていた
                            If oShot(I).ShotType = SHOT_NORMAL Then
                                oEnemy(J).Damage(1)
                            ElseIf oShot(I).ShotType = SHOT_LASER Then
                                oEnemy(J).Damage(1)
                            End If
                            'ショットを消す
                            If (oShot(I).ShotType = SHOT_NORMAL) Or (oEnemy(J).EnemyType >= ENEMY_TYPE_MIDBOSS) Then
                                oShot(I) = Nothing
                            End If
                            ' Break is read after Damage so that a hit which sets it destroys the
                            ' enemy in the same frame; EnemyBreak also clears oEnemy(J).
                            If oEnemy(J).Break = 1 Then
                                EnemyBreak(J)
                            End If
                            ' Leaving the enemy loop limits a shot to one enemy per frame, and it
                            ' is needed because oShot(I) or oEnemy(J) may now be Nothing.
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        ' Runs after the shot pass, so enemies destroyed this frame can no longer touch the
        ' player.
        HitCheckPlayer()
    End Sub
    '---------------------------------
    '       壊れた敵の消滅
    '---------------------------------
    Sub EnemyBreak(ByVal J As Integer)
        ' Rewards and clears a destroyed enemy by its type. A small enemy adds 1 to vEnemyHitDown,
        ' score 10 and laser gauge 5. A midboss adds 1 and score 100. A boss plays a sound and
        ' starts BossExplode. Midboss and boss both add 100 to the gauge.
        Dim fExID As Integer
        Select Case oEnemy(J).EnemyType
            Case ENEMY_TYPE_ZAKO
                '雑魚を消滅
                vEnemyHitDown += 1
                '得点
                ScoreGain(10, 1)
                'ケージ
                If oFighter IsNot Nothing Then
                    oFighter.LaserGain(5)
                End If
                '爆発
                fExID = GetExplodeID()
                ' A result of -1 from GetExplodeID skips the explosion; the enemy is still removed
                ' below.
                If fExID <> -1 Then
                    oExplode(fExID) = New Explode(oEnemy(J).X, oEnemy(J).Y)
                End If
            Case ENEMY_TYPE_MIDBOSS, ENEMY_TYPE_BOSS
                If oEnemy(J).EnemyType = ENEMY_TYPE_MIDBOSS Then
                    '敵を消滅
                    vEnemyHitDown += 1
                    '得点
                    ScoreGain(100, 1)
                    '爆発
                    fExID = GetExplodeID()
                    If fExID <> -1 Then
                        ' Placed at the enemy's centre minus 18 on each axis; for example, a 64 by
                        ' 48 enemy at (100, 50) gives (114, 56).
                        oExplode(fExID) = New Explode(oEnemy(J).X + oEnemy(J).Width / 2 - 18, oEnemy(J).Y + oEnemy(J).Height / 2 - 18)
                    End If
                Else
                    'オオアリの波の爆発
                    EMPlay(hsHitBoss, 1)
                    ' The boss explosion gets the exact centre, for example (132, 74) for the same
                    ' 64 by 48 box at (100, 50).
                    oBossExplode = New BossExplode(oEnemy(J).X + (oEnemy(J).Width / 2), oEnemy(J).Y + (oEnemy(J).Height / 2))
                End If
                If oFighter IsNot Nothing Then
                    oFighter.LaserGain(100)
                End If
        End Select
        ' The slot is freed for every enemy type, including types the Select does not list.
        oEnemy(J) = Nothing
    End Sub
    '---------------------------------
    '       自機と敵の当たり判定
    '---------------------------------
    Sub HitCheckPlayer()
        ' Three passes run in order: air enemies touching the player, enemy bullets, then items.
        ' The first two need Invisible = 0, and each pass rechecks oFighter because an earlier
        ' pass may have freed it.
        Dim fSX, fSY, fSW, fSH As Double
        Dim fEX, fEY, fEW, fEH As Double
        Dim fHit As Integer
        If (oFighter IsNot Nothing) Then
            '********************************
            '敵弾と自機
            '********************************
            If oFighter IsNot Nothing And oFighter.Invisible = 0 Then
                For I = 0 To 499
                    If oEnemy(I) IsNot Nothing Then
                        ' Only enemies whose Area is AREA_AIR can collide with the player.
                        If oEnemy(I).Area = AREA_AIR Then
                            With oEnemy(I)
                                fSX = .X
                                fSY = .Y
                                fSW = .Width
                                fSH = .Height
                            End With
                            With oFighter
                                fEX = .X
                                fEY = .Y
                                fEW = .Width
                                fEH = .Height
                            End With
                            fHit = HitCheckA(fSX, fSY, fSW, fSH, fEX, fEY, fEW, fEH)
                            ' If AutoBomb is 1 and a bomb is in stock, one bomb is spent, RateDown
                            ' runs once and a BombEffect starts, leaving the enemy and the shield
                            ' untouched. Otherwise the shield drops by 1 and RateDown runs twice.
                            If fHit = 1 Then
                                '自機にヒット
                                If stConfig.AutoBomb = 1 And oFighter.Bomb > 0 Then
                                    '自動ボム
                                    RateDown()
                                    oFighter.AddBomb(-1)
                                    oBomb = New BombEffect
                                Else
                                    oFighter.ShieldGain(-1)
                                    For J = 1 To 2
                                        RateDown()
                                    Next
                                    ' Only small enemies are removed by ramming the player;
                                    ' midbosses and bosses stay.
                                    If oEnemy(I).EnemyType = ENEMY_TYPE_ZAKO Then
                                        oEnemy(I) = Nothing
                                    End If
                                    If oFighter.Over = 1 Then
                                        '撃墜
                                        EMPlay(hsHit, 1)
                                        oSelfExplode = New Explode(oFighter.X, oFighter.Y)
                                        ' Exit For is needed because oFighter is Nothing from here
                                        ' on, and the next slot would read it.
                                        oFighter = Nothing
                                        Exit For
                                    Else
                                        EMPlay(hSDamage, 1)
                                        If oFighter IsNot Nothing Then
                                            ' A surviving player is left with at least 2 bombs: 0
                                            ' or 1 becomes 2, while 3 stays 3.
                                            If oFighter.Bomb < 2 Then
                                                oFighter.Bomb = 2
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            '********************************
            '敵弾
            '********************************
            If oFighter IsNot Nothing AndAlso oFighter.Invisible = 0 Then
                For J = 0 To 499
                    If oBallet(J) IsNot Nothing Then
                        ' Laser bullets use the box test against the player's whole box; normal
                        ' and speed bullets use the small circles of HitCheckB.
                        Select Case oBallet(J).BalletType
                            Case BALLET_LASER
                                With oBallet(J)
                                    fSX = .X
                                    fSY = .Y
                                    fSW = .Width
                                    fSH = .Height
                                End With
                                With oFighter
                                    fEX = .X
                                    fEY = .Y
                                    fEW = .Width
                                    fEH = .Height
                                End With
                                fHit = HitCheckA(fSX, fSY, fSW, fSH, fEX, fEY, fEW, fEH)
                            Case BALLET_NORMAL, BALLET_SPEED
                                fHit = HitCheckB(oBallet(J).BalletType, J)
                        End Select
                        If fHit = 1 Then
                            '自機にヒット
                            If stConfig.AutoBomb = 1 And oFighter.Bomb > 0 Then
                                '自動ボム
                                RateDown()
                                oFighter.AddBomb(-1)
                                oBomb = New BombEffect
                            Else
                                oFighter.ShieldGain(-1)
                                For I = 1 To 2
                                    RateDown()
                                Next
                                ' Unlike the enemy pass, this removes the bullet on a shield hit,
                                ' but the bullet stays when an automatic bomb absorbs it.
                                oBallet(J) = Nothing
                                If oFighter.Over = 1 Then
                                    '撃墜
                                    EMPlay(hsHit, 1)
                                    ' Destruction by a bullet also resets vBossEntry to 0 before
                                    ' the player slot is freed.
                                    vBossEntry = 0
                                    oSelfExplode = New Explode(oFighter.X, oFighter.Y)
                                    oFighter = Nothing
                                    Exit For
                                Else
                                    EMPlay(hSDamage, 1)
                                    If oFighter IsNot Nothing Then
                                        If oFighter.Bomb < 2 Then
                                            oFighter.Bomb = 2
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            '********************************
            'アイテム
            '********************************
            If oFighter IsNot Nothing Then
                ' Items have 50 slots and are collected even while Invisible is not 0.
                For J = 0 To 49
                    If oItem(J) IsNot Nothing Then
                        With oItem(J)
                            fSX = .X
                            fSY = .Y
                            fSW = .Width
                            fSH = .Height
                        End With
                        With oFighter
                            fEX = .X
                            fEY = .Y
                            fEW = .Width
                            fEH = .Height
                        End With
                        fHit = HitCheckA(fSX, fSY, fSW, fSH, fEX, fEY, fEW, fEH)
                        If fHit = 1 Then
                            'アイテム取得
                            EMPlay(hSItem, 1)
                            ' ITEM_BOMB adds one bomb and ITEM_SHIELD adds one shield; any other
                            ' type is simply removed after the pickup sound.
                            Select Case oItem(J).ItemType
                                Case ITEM_BOMB
                                    oFighter.AddBomb(1)
                                Case ITEM_SHIELD
                                    oFighter.ShieldGain(1)
                            End Select
                            oItem(J) = Nothing
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    '---------------------------------
    '       当たり判定
    '---------------------------------
    Function HitCheckA(pSX As Double, pSY As Double, pSW As Double, pSH As Double, pEX As Double, pEY As Double, pEW As Double, pEH As Double)
        Dim fRESULT As Integer
        Dim fSW, fSH, fGX, fGY As Double
        fRESULT = 0
        fGX = Math.Abs((pSX + pSW / 2) - (pEX + pEW / 2))
        ' Here fSW and fSH hold half the sum of both widths and of both heights, which is the
        ' largest centre gap that still counts as overlap.
        fSW = (pSW / 2) + (pEW / 2)
        fGY = Math.Abs((pSY + pSH / 2) - (pEY + pEH / 2))
        fSH = (pSH / 2) + (pEH / 2)
        ' X and Y are top-left corners, so the centres are compared. The test is strict, so boxes
        ' that only touch edges do not hit. Example: widths 10 and 20 at X 0 and 9 give centres 5
        ' and 19, and 14 < 15 is a hit.
        If fGX < fSW And fGY < fSH Then
            fRESULT = 1
        End If
        Return fRESULT
    End Function
    '---------------------------------
    '　　　当たり判定
    '弾丸　pType : 0 : 小玉
    '　　　pType : 1:AC_BALLET
    '---------------------------------
    Function HitCheckB(pType As Integer, pBal As Integer) As Integer
        Dim fRESULT As Integer
        Dim fEX, fEY, fER As Double
        Dim fSX, fSY, fSR As Double
        Dim fRadius As Double
        Dim fAngle, fBalSpeed As Double
        Dim fX2, fY2, fDX, fDY As Double
        fRESULT = 0
        '自機の判定サイズを決める
        fEX = oFighter.X + (oFighter.Width / 2)
        fEY = oFighter.Y + (oFighter.Height / 2)
        fER = 4
        '弾の判定サイズを決める
        fSX = oBallet(pBal).X + (oBallet(pBal).Width / 2)
        fSY = oBallet(pBal).Y + (oBallet(pBal).Height / 2)
        fSR = 4
        '判定前処理
        fDX = Math.Abs(fEX - fSX)
        fDY = Math.Abs(fEY - fSY)
        'ここから当たり判定
        fRadius = fER + fSR
        fAngle = oBallet(pBal).Angle
        fBalSpeed = oBallet(pBal).Speed
        ' A bullet moving more than 8 per step is also tested at points behind it. The walk starts
        ' one Speed back against Angle and moves forward 8 at a time.
        If fBalSpeed > fRadius Then
            fX2 = fSX + Math.Cos(fAngle + PI) * fBalSpeed
            fY2 = fSY + Math.Sin(fAngle + PI) * fBalSpeed
            For I As Double = 0 To fBalSpeed / fRadius - 1
                Dim fX, fY As Double
                fX = fX2 - fEX
                fY = fY2 - fEY
                ' A sample counts when its squared distance to the player centre is under 64; a
                ' hit, once set, stays even if later samples miss.
                If fX * fX + fY * fY < fRadius * fRadius Then
                    fRESULT = 1
                End If
                fX2 += Math.Cos(fAngle) * fRadius
                fY2 += Math.Sin(fAngle) * fRadius
            Next
        End If
        ' The current position is always tested; for example, offsets 5 and 6 give 25 + 36 = 61 <
        ' 64, which is a hit.
        If fDX * fDX + fDY * fDY < fRadius * fRadius Then
            fRESULT = 1
        End If
        Return fRESULT
    End Function
End Module
