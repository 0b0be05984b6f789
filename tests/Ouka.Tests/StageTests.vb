''' <summary>
''' Runs whole frames through GameMain from a fresh stage to check how the parts meet. It covers
''' shots and bombs destroying enemies, bullets and items reaching the fighter, the timed stage
''' script, and the fades that end a stage or a game. Each test puts objects straight into the
''' global slot arrays and then advances with Frames, so every assert sees the state after complete
''' frames.
''' </summary>
Public Class StageTests
    Public Sub New()
        NewStage()
    End Sub

    <Fact>
    Public Sub ShotDestroysSmallEnemyForTenTimesTheRate()
        vScoreRate = 4
        oEnemy(0) = New Enemy(ENEMY_FIGHTER, 300, 100)
        ' The enemy is weakened first so that the one shot placed over it breaks it. The expected
        ' score of 40 is 10 times the rate of 4.
        oEnemy(0).Damage(4)
        oShot(0) = New Shot(SHOT_NORMAL, 270, 307, 104)
        Frames(1)
        Assert.Null(oEnemy(0))
        Assert.Equal(40L, vScore)
        Assert.Equal(1, vEnemyHitDown)
        Assert.NotNull(oExplode(0))
    End Sub

    <Fact>
    Public Sub EnemyBulletOnFighterCostsAShieldAndFlyingBulletsLeaveTheField()
        BulletOnFighter()
        ' This bullet starts at y 462 and moves 4 down, so one frame takes it out of the field and
        ' its slot is cleared.
        oBallet(1) = New Ballet(BALLET_NORMAL, 300, 462, 0, 4, Math.PI / 2)
        Frames(1)
        Assert.Equal(2, oFighter.Shield)
        Assert.Equal(1, oFighter.Invisible)
        Assert.Null(oBallet(0))
        Assert.Null(oBallet(1))
    End Sub

    <Fact>
    Public Sub ItemsPickedUpAddABombOrAShield()
        oItem(0) = New Item(ITEM_BOMB, oFighter.X, oFighter.Y)
        oItem(1) = New Item(ITEM_SHIELD, oFighter.X, oFighter.Y)
        Frames(1)
        ' Both items start on the fighter, so both are collected in the first frame, taking bombs
        ' and shields from 3 to 4.
        Assert.Equal(4, oFighter.Bomb)
        Assert.Equal(4, oFighter.Shield)
        Assert.Null(oItem(0))
        Assert.Null(oItem(1))
    End Sub

    <Fact>
    Public Sub WavesMidBossItemsAndBossComeAtTheirFrames()
        ' Setting vTimeCnt jumps the stage script to a frame. The test expects a wave at 200, the
        ' mid-boss at 2000, a bomb item at 2300 and the boss at 7200.
        vTimeCnt = 200
        Frames(1)
        Assert.Contains(oEnemy, Function(e) e IsNot Nothing AndAlso e.EnemyType = ENEMY_TYPE_ZAKO)
        vTimeCnt = 2000
        Frames(1)
        Assert.Contains(oEnemy, Function(e) e IsNot Nothing AndAlso e.EnemyType = ENEMY_TYPE_MIDBOSS)
        vTimeCnt = 2300
        Frames(1)
        Assert.Equal(ITEM_BOMB, oItem(0).ItemType)
        vTimeCnt = 7200
        Frames(1)
        Assert.Equal(1, vBossEntry)
        Assert.Equal(ENEMY_TYPE_BOSS, oEnemy(vBossID).EnemyType)

        ' With every enemy slot taken, a wave's enemies are dropped.
        For i = 0 To 499
            oEnemy(i) = New Enemy(ENEMY_FIGHTER, 200, 100)
        Next
        oPoper(0) = New EnemyPoper(ENEMY_FIGHTER, 200, 0)
        ' No assert follows: the frame only has to run without error when no enemy slot is free.
        Frames(1)
    End Sub

    <Fact>
    Public Sub BombClearsBulletsAndSmallEnemiesForASecond()
        oEnemy(0) = New Enemy(ENEMY_HELI, 300, 100)
        oBallet(0) = New Ballet(BALLET_NORMAL, 200, 200, 0, 0, 0)
        oBomb = New BombEffect()
        Frames(5)
        Assert.Null(oBallet(0))
        Assert.Null(oEnemy(0))
        ' The bomb lasts 60 frames, so after 5 frames it is still present, and after 55 more it
        ' has removed itself.
        Assert.Equal(10L, vScore)
        Assert.NotNull(oBomb)
        Frames(55)
        Assert.Null(oBomb)
    End Sub

    <Fact>
    Public Sub AutoBombSpendsABombInsteadOfTheShield()
        stConfig.AutoBomb = 1
        BulletOnFighter()
        Frames(1)
        ' With AutoBomb on, the hit spends one of the 3 bombs and starts a BombEffect instead of
        ' costing a shield. The bomb erases the bullet in the next frame.
        Assert.Equal(2, oFighter.Bomb)
        Assert.NotNull(oBomb)
        Frames(1)
        Assert.Null(oBallet(0))
        Assert.Equal(3, oFighter.Shield)
    End Sub

    <Fact>
    Public Sub BossShotDownExplodesThenFadesToStageClear()
        oEnemy(0) = New Enemy(ENEMY_MAINBOSS, 235, 0)
        vBossEntry = 1
        vBossID = 0
        oEnemy(0).Damage(BOSS_MAXHP - 1)
        oShot(0) = New Shot(SHOT_NORMAL, 270, 310, 60)
        Frames(1)
        Assert.Null(oEnemy(0))
        Assert.NotNull(oBossExplode)
        ' BossExplode lasts 120 frames and then the clear fade begins. 255 more frames end the
        ' fade on FUNC_CLEAR.
        Frames(120)
        Assert.Null(oBossExplode)
        Assert.Equal(FADE_CLEAR, vFadeFlag)
        Frames(255)
        Assert.Equal(FUNC_CLEAR, Func)
    End Sub

    <Fact>
    Public Sub LastShieldLostExplodesThenFadesToGameOverKeepingTheHiscore()
        oFighter.ShieldGain(-2)
        Frames(60)
        vScore = 1234
        vHiscore = 1234
        ' A boss explosion still under way doesn't turn the lost game into a stage clear.
        oBossExplode = New BossExplode(300, 100)
        BulletOnFighter()
        Frames(1)
        Assert.Null(oFighter)
        Assert.NotNull(oSelfExplode)
        ' The fighter's explosion is gone 12 frames after the hit, and then the game-over fade
        ' runs.
        Frames(11)
        Assert.Null(oSelfExplode)
        Assert.Equal(FADE_OVER, vFadeFlag)
        Frames(255)
        Assert.Equal(FUNC_GAMEOVER, Func)
        ' Loading again after the game over frees the first load, so the handles repeat.
        Dim vOver = hOver
        Dim vDamage = hSDamage
        ImageLoad()
        Assert.Equal(vOver, hOver)
        Assert.Equal(vDamage, hSDamage)
        GameInit()
        Assert.Equal(0L, vScore)
        ' GameInit zeroes the score but keeps the hiscore.
        Assert.Equal(1234L, vHiscore)
    End Sub
End Class
