''' <summary>
''' Runs the game as a state machine on Func. Each pass of Main's loop clears the back screen, calls
''' the handler for the current state, waits until about 1000/60 ms have passed, and flips.
''' FUNC_INIT loads resources and resets the game; FUNC_TITLE and FUNC_STAGEINIT then step on to
''' FUNC_MAIN. There, GameMain runs one frame per pass until a finished screen fade switches Func to
''' FUNC_CLEAR or FUNC_GAMEOVER. Title, StageClear, AllClear and GameOver run their own blocking
''' loops with their own flips before returning. Game over leads back to FUNC_INIT, so resources are
''' reloaded and the score is reset, while vHiscore survives.
''' </summary>
Module MainModule

    Sub Main()
        '隠しコマンド用フォーム
        Form1.Hide()

        'ダイレクトｘライブラリの初期化
        DxInit()

        'ゲームのオープニング
        Func = FUNC_INIT 'オープニング

        '主ループ
        Do

            'フレームレートの待機
            vFpsWait = DxLibDLL.DX.GetNowCount()

            '画面クリア
            DxLibDLL.DX.ClearDrawScreen()

            '画面ごとの処理
            Select Case Func

                ' Runs on the first pass and again after each game over. ImageLoad must come
                ' before GameInit because GameInit builds the Fighter from hFighter.
                Case FUNC_INIT
                    '画像やサウンドをロード
                    ImageLoad()

                    'ゲーム初期化（１度だけ行う）
                    GameInit()

                    'タイトル表示
                    Func = FUNC_TITLE

                ' Title blocks in its own loop until the start input arrives, so stage setup
                ' follows on the next pass.
                Case FUNC_TITLE
                    'タイトル
                    Title()

                    'ステージの初期化
                    Func = FUNC_STAGEINIT

                ' Runs once per stage: it resets the per-stage counters and restarts the stage BGM
                ' before the frame-by-frame main state begins.
                Case FUNC_STAGEINIT
                    'ステージの初期化
                    StageInit()

                    'メイン処理
                    Func = FUNC_MAIN

                ' Stays here frame after frame; only GameMain's fade handling moves Func on.
                Case FUNC_MAIN
                    'メイン
                    GameMain()

                ' StageClear chooses the next state itself (FUNC_ALLCLEAR after stage 5, else
                ' FUNC_STAGEINIT), so nothing is set here.
                Case FUNC_CLEAR
                    'ステージクリア
                    StageClear()

                Case FUNC_ALLCLEAR
                    '全クリア
                    AllClear()
                    ' AllClear has already reset vStage to 1 and set vLoop to 2, so stage setup
                    ' starts the next loop from stage one.
                    Func = FUNC_STAGEINIT

                Case FUNC_GAMEOVER
                    'ゲームオーバー
                    GameOver()

                    'メンテナンスのためタイトルに
                    Func = FUNC_INIT

                ' Exit Do skips the frame wait and flip and goes straight to DxLib_End.
                Case FUNC_QUIT
                    Exit Do
            End Select

            'フレームレートの待機
            Do
            Loop Until DxLibDLL.DX.GetNowCount - vFpsWait >= 1000 / 60
            ' After the busy-wait above, each frame lasts at least about 16.7 ms, so at most about
            ' 60 frames per second. Nothing drawn to DX_SCREEN_BACK is visible until this flip.
            DxLibDLL.DX.ScreenFlip()

            '終了チェック
        Loop Until CheckQuit() = 1

        '終了処理
        DxLibDLL.DX.DxLib_End()

        'アプリケーション終了
        End

    End Sub

    ''' <summary>
    ''' Window mode and caption are set before DxLib_Init, and the draw target is switched to the
    ''' back screen after it. All later drawing therefore stays off-screen until ScreenFlip or
    ''' EFlip.
    ''' </summary>
    Sub DxInit()
        'モード設定
        DxLibDLL.DX.ChangeWindowMode(stConfig.Windowed)

        'タイトル設定
        DxLibDLL.DX.SetWindowText(sTitle)

        'ダイレクトｘライブラリの初期化
        DxLibDLL.DX.DxLib_Init()

        '裏画面を設定
        DxLibDLL.DX.SetDrawScreen(DxLibDLL.DX.DX_SCREEN_BACK)
    End Sub

    ''' <summary>
    ''' Fills the global handle slots for every image and sound. hBack runs from index 0 to 4, while
    ''' hSBGM starts at index 1 so that hSBGM(vStage) lines up with stage numbers 1 to 5.
    ''' </summary>
    Sub ImageLoad()
        Dim msg As String
        'ロード中表示
        msg = "Now Loading"
        ' Centres the text about x = 320 by measuring the pixel width of its 11 characters, the
        ' length of msg, and subtracting half of it.
        EWrite(CInt(320 - DxLibDLL.DX.GetDrawStringWidth(msg, 11) / 2), 240, msg, DxLibDLL.DX.GetColor(255, 255, 255))
        ' Flips at once so the message shows while the loads below block.
        EFlip()

        ' Game over comes back here, so what the last load left is freed first.
        DxLibDLL.DX.InitGraph()
        DxLibDLL.DX.InitSoundMem()

        'リソース
        hFighter = ELoad("m\Fighter.bmp") '自機

        hBack(0) = ELoad("m\stage1.bmp") '背景

        hBack(1) = ELoad("m\stage2.bmp") '背景

        hBack(2) = ELoad("m\stage3.bmp") '背景

        hBack(3) = ELoad("m\stage4.bmp") '背景

        hBack(4) = ELoad("m\stage5.bmp") '背景

        hShot(0) = ELoad("m\shot.bmp") '自弾
        hShot(1) = ELoad("m\laser.bmp") 'レーザー
        hEnemy(0) = ELoad("m\enemy1.bmp") '敵1
        hEnemy(1) = ELoad("m\enemy2.bmp") '敵2
        hEnemy(2) = ELoad("m\enemy3.bmp") '敵3
        hEnemy(3) = ELoad("m\enemy4.bmp") '敵4
        hEnemy(4) = ELoad("m\enemyMB1.bmp") '中ボス１
        hEnemy(5) = ELoad("m\enemyMB2.bmp") '中ボス２ 
        hEnemy(6) = ELoad("m\enemyBoss1.bmp") 'ボス１
        hEnemy(7) = ELoad("m\enemyBoss2.bmp") 'ボス２
        hEnemy(8) = ELoad("m\enemyBoss3.bmp") 'ボス３
        hEnemy(9) = ELoad("m\enemyBoss4.bmp") 'ボス４
        hEnemy(10) = ELoad("m\enemyBoss5.bmp") 'ボス５
        hBallet(0) = ELoad("m\ballet_n.bmp") '敵弾１
        hBallet(1) = ELoad("m\ballet_h.bmp") '敵弾２
        hBallet(2) = ELoad("m\ballet_l.bmp") '敵弾３
        hItem(0) = ELoad("m\ItemS.bmp") 'アイテム１
        hItem(1) = ELoad("m\ItemB.bmp") 'アイテム２
        hExplode(0) = ELoad("m\Explode1.bmp") '爆発１
        hExplode(1) = ELoad("m\Explode2.bmp") '爆発２
        hExplode(2) = ELoad("m\Explode3.bmp") '爆発３
        hBossGadge(0) = ELoad("m\BossGadgeB.bmp") 'Boss表示類
        hBossGadge(1) = ELoad("m\BossGadgeR.bmp")
        '全クリア
        hAllClear(0) = ELoad("m\allclear2.bmp")
        hAllClear(1) = ELoad("m\allclear3.bmp")
        hAllClear(2) = ELoad("m\allclear4.bmp")
        hAllClear(3) = ELoad("m\allclear5.bmp")
        hAllClear(4) = ELoad("m\allclear6.bmp")
        hAllClear(5) = ELoad("m\allclear7.bmp")
        ' hAllClear is filled in the order AllClear's counter shows the images, so index 6 holds
        ' allclear1 and is shown last.
        hAllClear(6) = ELoad("m\allclear1.bmp")

        hClear = ELoad("m\clear.bmp") 'クリア画像

        hOver = ELoad("m\Gameover.bmp") 'ゲームオーバー

        'BGM
        hSBGM(1) = EMLoad("m\stage1bgm.mp3")
        hSBGM(2) = EMLoad("m\stage2bgm.mp3")
        hSBGM(3) = EMLoad("m\stage3bgm.mp3")
        hSBGM(4) = EMLoad("m\stage4bgm.mp3")
        hSBGM(5) = EMLoad("m\stage5bgm.mp3")
        hSBossBGM = EMLoad("m\BossBGM.mp3") 'ボスBGM
        hSLastBossBGM = EMLoad("m\lastboss.mp3") 'ラストボスBGM
        hSResult = EMLoad("m\Result.mp3") 'ステージクリアBGM
        hSStaffRoll = EMLoad("m\staffroll.MP3") '全クリアBGM

        'SE
        hSShot = EMLoad("m\Shot.mp3") '自弾発射音
        hSLaser = EMLoad("m\laserP.mp3") 'レーザー
        hsHit = EMLoad("m\hit.wav") '敵被弾音
        hsHitBoss = EMLoad("m\BossHit.wav") 'ボス被弾音
        hSItem = EMLoad("m\powerup.wav") 'アイテム取得音
        hSBomb = EMLoad("m\bomb.wav") '爆発音
        hSDamage = EMLoad("m\shock.wav") '被弾音
        hSGun = EMLoad("m\BossGun.wav")
        hSLaserE = EMLoad("m\laserE.mp3") '敵のレーザー。だいぶきたない音でてる
        hSShotGun = EMLoad("m\BossShotGun.mp3")
    End Sub

    ''' <summary>
    ''' Resets everything for a new game. It fills the speed tables that Shot and Shooter index by
    ''' type, rebuilds the fighter at (320, 430), empties all object slots, and returns stage, loop,
    ''' score, timer, difficulty and score rate to their starting values. vHiscore is left alone, so
    ''' the high score lasts across game overs.
    ''' </summary>
    Public Sub GameInit()
        aShotSpeed(0) = SHOT_SPEED
        aShotSpeed(1) = LASER_SPEED

        aBalletSpeed(0) = BALLETSPEED_SLOW
        aBalletSpeed(1) = BALLETSPEED_HIGH
        aBalletSpeed(2) = BALLETSPEED_LASER


        oFighter = Nothing
        oFighter = New Fighter(hFighter, 320, 430)

        Call ObjectClear()

        vStage = 1
        vLoop = 1
        vScore = 0
        vTimeCnt = 0
        vDiffRapid = 0
        vScoreRate = 1

    End Sub

    Sub ObjectClear()
        Dim i As Integer

        ' Nothing marks a free slot, and the move and draw loops skip Nothing entries, so clearing
        ' here removes every object at once. The bounds assume arrays of at least 500 and 50
        ' entries.
        For i = 0 To 499
            oShot(i) = Nothing
        Next i

        For i = 0 To 499
            oEnemy(i) = Nothing
        Next i
        For i = 0 To 499
            oBallet(i) = Nothing
        Next i
        For i = 0 To 499
            oExplode(i) = Nothing
        Next i
        For i = 0 To 49
            oItem(i) = Nothing
        Next i
        oBossExplode = Nothing
    End Sub


    '***************************************************
    '
    ' タイトルの処理
    '
    Sub Title()
        Dim tStick As Integer

        ' Restores the fade flag and full brightness, since GameMain's fade may have left the draw
        ' brightness dimmed.
        vFadeFlag = 0
        DxLibDLL.DX.SetDrawBright(&HFF, &HFF, &HFF)
        ' Loaded on each visit to the title; ImageLoad's InitGraph frees it when a game over leads
        ' back to FUNC_INIT.
        hTitle = ELoad("m\title.bmp")

        Do
            'クリア
            EClear()

            'タイトル
            EDraw(SCREEN_X, SCREEN_Y, hTitle, DFALSE)
            DrawScore()
            EFlip()

            'クリックで終了
            tStick = EStick1(4097)
            ' The And result is used directly as the condition, so any nonzero result, meaning bit
            ' &H2000 is set, leaves the title.
            If (tStick And &H2000) Then
                Exit Do
            End If

            If (EInKey(28) = 1) Then
                ' ShowDialog is modal, so the title loop pauses until the dialog closes.
                frmConfig.ShowDialog()
            End If

            If CheckQuit() = 1 Then
                ' Quitting from the title calls EEnd and ends the process here instead of
                ' returning to Main.
                EEnd()
                End
            End If

        Loop
    End Sub


    '***************************************************
    '
    ' メイン処理
    '
    Sub GameMain()
        ' Starting from 255 at vTimeCnt 6600, the BGM volume drops by 0.425 each frame. It
        ' therefore reaches zero after 255 / 0.425 = 600 frames, about ten seconds at 60 frames
        ' per second.
        If vSoundFadeFlag = 1 Then
            DxLibDLL.DX.ChangeVolumeSoundMem(CInt(vSoundFade), hSBGM(vStage))
            vSoundFade -= 0.425
            If vSoundFade <= 0 Then vSoundFadeFlag = 0
        End If

        '暗幕
        If vFadeFlag <> 0 Then
            ' Brightness falls by one step per frame from vFadeOut, so a start of 255 takes 255
            ' frames to reach 0. Only at zero does the state change, and Exit Sub skips the rest
            ' of that frame.
            DxLibDLL.DX.SetDrawBright(vFadeOut, vFadeOut, vFadeOut)
            vFadeOut -= 1

            If vFadeOut <= 0 Then
                Select Case vFadeFlag
                    Case FADE_CLEAR
                        'ステージクリア
                        Func = FUNC_CLEAR
                        Exit Sub
                    Case FADE_OVER
                        'ゲームオーバー
                        Func = FUNC_GAMEOVER
                        Exit Sub
                End Select
            End If
        End If

        '処理
        Call DrawBack() '背景描画

        Call DrawInfo() '情報描画

        BombModule.BombMain()

        If oFighter IsNot Nothing Then
            oFighter.FighterMove()

            ' While Invisible is 1, the fighter and its hit marker are drawn only on even frames,
            ' so it blinks. stConfig.Atari = 1 adds the marker in both paths.
            If oFighter.Invisible = 1 Then
                If vTimeCnt Mod 2 = 0 Then
                    oFighter.Draw()
                    If stConfig.Atari = 1 Then
                        oFighter.AtariDraw()
                    End If
                End If
            Else
                oFighter.Draw()
                If stConfig.Atari = 1 Then
                    oFighter.AtariDraw()
                End If
            End If
        End If

        Call ShotMain()

        ItemMain()

        EnemyMain() '敵の生成などすべて

        BalletMain() '敵の弾

        DrawExplode() '演出描画（撃墜時）

        ' Runs after every move so collisions use this frame's positions. Everything else draws
        ' after DrawBack so it lands on top of the background.
        Call HitCheck() '当たり判定
        vScroll += 1
        vTimeCnt += 1
        ' 6600 frames is 110 seconds at 60 frames per second; the stage BGM fade starts here.
        If vTimeCnt = 6600 Then
            vSoundFadeFlag = 1
            vSoundFade = &HFF
        End If
        ' Wraps after 99999, so the 6600 trigger can fire again 100000 frames later unless
        ' StageInit zeroes the counter first.
        If vTimeCnt > 99999 Then vTimeCnt = 0
    End Sub


    '***************************************************
    '
    ' GameOver
    '
    Sub GameOver()
        ' Stops all three BGMs, since any of them may be playing, then holds the game-over screen
        ' for 300 frames. That is about five seconds with its own 1000/60 ms wait.
        Dim i As Integer

        EMStop(hSBGM(vStage))
        EMStop(hSBossBGM)
        EMStop(hSLastBossBGM)
        i = 0
        ' Brightness is restored because GameMain's fade dimmed it to 0 before switching here.
        DxLibDLL.DX.SetDrawBright(&HFF, &HFF, &HFF)

        Do
            'フレームレートの待機
            vFpsWait = DxLibDLL.DX.GetNowCount()

            'クリア
            EClear()

            EDraw(SCREEN_X, SCREEN_Y, hOver, DFALSE)

            'ゲームの情報描画
            DrawInfo()

            EFlip()

            'フレームレートの待機
            Do
            Loop Until DxLibDLL.DX.GetNowCount - vFpsWait >= 1000 / 60

            If CheckQuit() = 1 Then
                EEnd()
                End
            End If

            i += 1
        Loop Until i >= 300
    End Sub

    '***************************************************
    '
    ' ステージ初期化処理
    '
    Sub StageInit()

        ' vEnemyEntry and vEnemyHitDown are zeroed per stage because StageClear computes its hit
        ' rate from them. vScoreCnt restarts here, but vScoreRate carries over.
        vTimeCnt = 0
        vScroll = 0
        vEnemyEntry = 0
        vEnemyHitDown = 0
        vBossEntry = 0
        vFadeFlag = 0
        vFadeOut = 0
        vScoreCnt = 0
        vLostCnt = 0

        Call ObjectClear()

        ' Full volume is restored first, because GameMain's fade leaves the stage track turned
        ' down.
        DxLibDLL.DX.ChangeVolumeSoundMem(&HFF, hSBGM(vStage))
        EMPlay(hSBGM(vStage), DxLibDLL.DX.DX_PLAYTYPE_LOOP)

    End Sub

    '***************************************************
    '
    ' ステージクリアの処理
    '
    Sub StageClear()
        Dim i As Integer, tHitRate As Double, tHitBonus As Integer, tShield As Integer, tShieldBonus As Integer, tStick As Integer

        ' The fade that led here ended at brightness 0, so full brightness is set again.
        DxLibDLL.DX.SetDrawBright(&HFF, &HFF, &HFF)

        ' tHitRate is the percentage of entered enemies shot down. For example, 30 of 40 gives 75,
        ' and tHitBonus becomes 22500. vEnemyEntry must be above zero here.
        tHitRate = vEnemyHitDown / vEnemyEntry * 100
        tHitBonus = CInt(tHitRate * 300)
        tShield = oFighter.Shield
        ' Each remaining shield point and each bomb is worth 2000; for example, 3 shields give
        ' 6000.
        tShieldBonus = tShield * 2000
        Dim tBomb = CInt(oFighter.Bomb)
        Dim tBombBonus = tBomb * 2000
        EMStop(hSBossBGM)
        EMStop(hSLastBossBGM)


        DxLibDLL.DX.ChangeVolumeSoundMem(&HFF, hSBossBGM)
        EMPlay(hSResult, DxLibDLL.DX.DX_PLAYTYPE_LOOP)

        ' Runs for at most 1440 frames, about 24 seconds. Shot, laser or bomb input, or bit
        ' &H2000, skips the rest.
        For i = 0 To 1439
            'フレームレートの待機
            vFpsWait = DxLibDLL.DX.GetNowCount()

            'クリア
            EClear()

            EDraw(SCREEN_X, SCREEN_Y, hClear, DFALSE)

            ' Format pads with zeros: a rate of 75 prints as 075 and a bonus of 900 as 00900.
            ' Longer values print in full.
            Dim tLine = Format(tHitRate, "000") & "%x300=" & Format(tHitBonus, "00000")
            EWrite(320, 130, tLine, DxLibDLL.DX.GetColor(&HFF, &HFF, &HFF))
            tLine = Format(tShield, "0") & "x2000=" & Format(tShieldBonus, "00000")
            EWrite(320, 164, tLine, DxLibDLL.DX.GetColor(&HFF, &HFF, &HFF))
            tLine = Format(tBomb, "0") & "x2000=" & Format(tBombBonus, "00000")
            EWrite(320, 203, tLine, DxLibDLL.DX.GetColor(&HFF, &HFF, &HFF))
            'ゲームの情報描画
            DrawInfo()

            EFlip()

            'フレームレートの待機
            Do
            Loop Until DxLibDLL.DX.GetNowCount - vFpsWait >= 1000 / 60

            tStick = EStick1(4097)
            If ((tStick And stConfig.ShotButton) <> 0 Or (tStick And stConfig.LaserButton) <> 0 Or (tStick And stConfig.BombButton) <> 0) Or (tStick And &H2000) Then
                Exit For
            End If
        Next i
        ' The bonus is added once with the default pRate of 0, so vScoreRate does not multiply it.
        ' The call still counts toward vScoreCnt.
        ScoreGain(tHitBonus + tShieldBonus + tBombBonus)
        EMStop(hSResult)
        vStage += 1
        vBossEntry = 0
        If vStage > 5 Then
            Func = FUNC_ALLCLEAR
        Else
            Func = FUNC_STAGEINIT
        End If
        ' Grows by 2 per cleared stage and is capped at 30, which is reached after 15 clears.
        vDiffRapid += 2
        If vDiffRapid > 30 Then vDiffRapid = 30
    End Sub

    ''' <summary>
    ''' Shows the seven hAllClear images in turn. Each is held for 180 frames (60 x 3) at full
    ''' brightness, then faded from 255 to 0 over 255 frames. Once cnt passes 6, the loop exits
    ''' before hAllClear(7) would be drawn. It then sets vLoop to 2 and vStage to 1, so Main starts
    ''' stage 1 again.
    ''' </summary>
    Sub AllClear()
        Dim cnt As Integer = 0
        EMStop(hSResult)
        EMPlay(hSStaffRoll, DxLibDLL.DX.DX_PLAYTYPE_LOOP)
        Dim i = 0
        Dim tBright As Integer
        Dim tFade As Integer
        Do
            Dim tTme As Integer
            tTme = DxLibDLL.DX.GetNowCount()
            If tFade = 1 Then
                DxLibDLL.DX.SetDrawBright(tBright, tBright, tBright)
                tBright = tBright - 1
                If tBright <= 0 Then
                    tFade = 0
                    cnt += 1
                    DxLibDLL.DX.SetDrawBright(255, 255, 255)
                    If cnt > 6 Then Exit Do
                End If
            End If
            EClear()
            EDraw(SCREEN_X, SCREEN_Y, hAllClear(cnt), DFALSE)
            EFlip()
            ' Busy-waits until more than 1000/60 ms have passed since tTme.
            Do While DxLibDLL.DX.GetNowCount() - tTme <= 1000 / 60

            Loop
            If CheckQuit() = 1 Then
                EEnd()
                End
            End If
            ' i counts only frames at full brightness; reaching 180 starts the next fade.
            If tFade = 0 Then
                i = i + 1
                If (i >= 60 * 3) Then
                    i = 0
                    tFade = 1
                    tBright = 255
                End If
            End If
        Loop
        vLoop = 2
        vStage = 1
        EMStop(hSStaffRoll)

    End Sub


    Public Function CheckQuit() As Integer

        ' DTRUE when ProcessMessage returns -1 or key code &H1 is held. Main, Title, GameOver and
        ' AllClear poll this on each pass of their loops.
        If DxLibDLL.DX.ProcessMessage() = -1 Or DxLibDLL.DX.CheckHitKey(&H1) = DTRUE Then
            CheckQuit = DTRUE
        Else
            CheckQuit = DFALSE
        End If
    End Function


    'スコア加算処理
    Sub ScoreGain(ByVal pSc As Integer, Optional ByVal pRate As Integer = 0)
        'scoreRateを受け取る
        If pRate = 1 Then
            ' With pRate 1 the points are multiplied by vScoreRate, so 100 points at a rate of 8
            ' add 800. Any other pRate adds pSc unchanged.
            vScore += pSc * vScoreRate
        Else
            vScore += pSc
        End If
        'Hiscoreを更新
        If vScore > vHiscore Then
            vHiscore = vScore
        End If
        ' Every call counts, whatever its points. After RATE_UP calls the rate doubles and the
        ' count restarts.
        vScoreCnt += 1
        If vScoreCnt = RATE_UP Then
            RateUp()
            vScoreCnt = 0
        End If
    End Sub
    '獲得率アップ！
    Sub RateUp()
        ' From the starting value of 1 set in GameInit, doubling gives 2, 4 and so on, capped at
        ' 256.
        vScoreRate *= 2
        If vScoreRate > 256 Then
            vScoreRate = 256
        End If
    End Sub
    '獲得率ダウン・・
    Sub RateDown()
        ' Halving floors at 1, so 256 drops to 128 and 1 stays at 1.
        vScoreRate = vScoreRate / 2
        If vScoreRate < 1 Then
            vScoreRate = 1
        End If
    End Sub
End Module
