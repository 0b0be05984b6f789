''' <summary>
''' Checks the game's single rules one at a time: scoring and the rate, the two collision tests,
''' frame pacing, key reading and the caps on laser, shield and bomb. Each test starts from a stage
''' made by NewStage, so globals such as vScore, the rate and the fighter begin from their reset
''' state.
''' </summary>
Public Class RuleTests
    Public Sub New()
        NewStage()
    End Sub

    <Fact>
    Public Sub ScoreGainAppliesTheRateOnlyWhenAskedAndEveryTwentiethCallDoublesIt()
        vScoreRate = 8
        ScoreGain(100, 1)
        ScoreGain(100)
        ' 100 at rate 8 plus 100 without the rate gives 900, so only the second argument 1 turns
        ' the rate on.
        Assert.Equal(900L, vScore)
        Assert.True(vHiscore >= 900)
        For i = 3 To 20
            ScoreGain(0)
        Next
        ' The two calls above and the eighteen in the loop make twenty calls, and only the last
        ' doubles 8 to 16. The call count therefore starts at zero in a new stage.
        Assert.Equal(16, vScoreRate)
    End Sub

    <Fact>
    Public Sub RateStaysBetweenOneAnd256()
        vScoreRate = 256
        RateUp()
        Assert.Equal(256, vScoreRate)
        vScoreRate = 1
        RateDown()
        Assert.Equal(1, vScoreRate)
    End Sub

    <Fact>
    Public Sub HitCheckAHitsOnOverlapButNotOnTouchingEdges()
        ' X and Y are top-left corners: a small shot over a large enemy's right edge hits.
        Assert.Equal(1, HitCheckA(38, 0, 4, 4, 0, 0, 40, 40))
        Assert.Equal(0, HitCheckA(0, 0, 10, 10, 10, 0, 20, 20))
    End Sub

    <Fact>
    Public Sub FpsWaitPacesFramesAtSixtyASecond()
        Dim vFps As New FPSCtrl
        Dim vTime = Diagnostics.Stopwatch.StartNew()
        For i = 0 To 30
            vFps.FPS_Wait()
        Next
        ' 31 waits at sixty frames a second span 30 intervals, about 500 ms. The 450 allows for
        ' timer slack.
        Assert.True(vTime.ElapsedMilliseconds >= 450)
    End Sub

    <Fact>
    Public Sub EStick2ReadsNoListedKeyAsHeldWhenNoneIs()
        For Each vKey In {&H8, &H1, &H2, &H4, &H10, &H20, &H40, &H2000}
            Assert.Equal(DFALSE, EStick2(4097, vKey))
        Next
    End Sub

    <Fact>
    Public Sub HitCheckBSweepsFastBulletsBackAlongTheirPath()
        ' The bullet's centre is 16 below the fighter's, flying down: it has passed over it.
        oBallet(0) = New Ballet(BALLET_NORMAL, oFighter.X + 8, oFighter.Y + 24, 0, 20, Math.PI / 2)
        ' With a speed of 20, the sweep back along the path covers the 16-pixel gap and hits. With
        ' a speed of 4, it falls short and misses.
        Assert.Equal(1, HitCheckB(BALLET_NORMAL, 0))
        oBallet(0) = New Ballet(BALLET_NORMAL, oFighter.X + 8, oFighter.Y + 24, 0, 4, Math.PI / 2)
        Assert.Equal(0, HitCheckB(BALLET_NORMAL, 0))
    End Sub

    <Fact>
    Public Sub LaserShieldAndBombStayWithinTheirCaps()
        oFighter.LaserGain(-2000)
        Assert.Equal(0, oFighter.Laser)
        oFighter.LaserGain(2000)
        Assert.Equal(1000, oFighter.Laser)

        ' Reaching 5 shields pays 2500 and so does each one over; bombs pay 5000 only over 5.
        oFighter.ShieldGain(2)
        oFighter.ShieldGain(1)
        Assert.Equal(5, oFighter.Shield)
        ' Starting from 3 shields, 2 more reach 5 and pay 2500. One more is over the cap, pays
        ' another 2500 and leaves 5.
        Assert.Equal(5000L, vScore)
        oFighter.AddBomb(2)
        Assert.Equal(5000L, vScore)
        oFighter.AddBomb(1)
        Assert.Equal(5, oFighter.Bomb)
        Assert.Equal(10000L, vScore)
        oFighter.AddBomb(-9)
        Assert.Equal(0, oFighter.Bomb)
        oFighter.ShieldGain(-5)
        Assert.Equal(1, oFighter.Over)
    End Sub
End Class
