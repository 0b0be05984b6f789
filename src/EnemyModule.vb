' Runs enemy spawning and upkeep each frame, and EnemyMain calls its steps in order: schedule
' spawns, release queued popers, move, then draw. PoperEntry reads the shared frame counter
' vTimeCnt. It queues EnemyPoper waves into oPoper, puts larger enemies straight into oEnemy, and
' brings in the boss. EnemyEntry lets each poper release its enemies over several frames.
' EnemyMove removes enemies that have left the field and counts them as losses against the rate.
Imports DxLibDLL

Module EnemyModule
    ''' <summary>
    ''' Counts wave ticks so that every third one, starting from the initial 0, also adds a side
    ''' wave.
    ''' </summary>
    Dim vPopType As Integer

    Public Sub EnemyMain()
        PoperEntry()
        EnemyEntry()
        EnemyMove()
        EnemyDraw()
    End Sub
    Public Sub PoperEntry()
        Dim vId As Integer
        Dim vEnemy As Integer
        Dim vX As Double
        Dim vY As Double

        ' Once the boss has entered, no further spawns are scheduled.
        If vBossEntry = 1 Then Exit Sub

        ' Ticks fall on multiples of 100 from 200 to 6500, 64 in all, and stages above 3 queue two
        ' popers per tick. GetRand(n) yields 0..n, so X lands in 160..360 and Y in 0..124.
        If vTimeCnt > 100 And vTimeCnt < 6600 And vTimeCnt Mod 100 = 0 Then
            For i = 1 To If(vStage > 3, 2, 1)
                vId = GetPoperID()
                If vId <> -1 Then
                    vEnemy = DX.GetRand(1)
                    vX = 160 + DX.GetRand(200)
                    vY = 0 + DX.GetRand(124)
                    oPoper(vId) = New EnemyPoper(vEnemy, vX, vY)
                End If
            Next i
            'Type4
            If vPopType Mod 3 = 0 Then
                vEnemy = 2 + DX.GetRand(1)
                If DX.GetRand(1) = 0 Then
                    ' Side waves start at the left edge, X 160, or the right edge, 160 + 284 =
                    ' 444.
                    vX = 160
                Else
                    vX = 160 + 284
                End If
                vY = 0 + DX.GetRand(124)
                vId = GetPoperID()
                If vId <> -1 Then
                    oPoper(vId) = New EnemyPoper(vEnemy, vX, vY)
                End If
            End If
            vPopType += 1
        End If

        ' Fires at frames 2000, 4000 and 6000, placing one enemy of type 4 or 5 at the top
        ' directly, without a poper.
        If vTimeCnt > 100 And vTimeCnt < 6600 And vTimeCnt Mod 2000 = 0 Then
            vId = GetEnemyID()
            If vId <> -1 Then
                vEnemyEntry += 1
                vEnemy = 4 + DX.GetRand(1)
                vX = 160 + DX.GetRand(200)
                vY = 0
                oEnemy(vId) = New Enemy(vEnemy, vX, vY)
            End If
        End If

        If vTimeCnt = 7200 Then
            EMStop(hSBGM(vStage))
            If vStage < 5 Then EMPlay(hSBossBGM, DX.DX_PLAYTYPE_LOOP) Else EMPlay(hSLastBossBGM, DX.DX_PLAYTYPE_LOOP)
            vId = GetEnemyID()
            If vId <> -1 Then
                ' Centres the boss on X 320; for example, a width of 200 gives X 220.
                vX = 320 - aBossWidth(vStage) / 2
                vY = 0
                oEnemy(vId) = New Enemy(ENEMY_MAINBOSS, vX, vY)
                vBossEntry = 1
                vBossID = vId
            End If
        End If

    End Sub
    Public Sub EnemyEntry()
        For i = 0 To 249
            If oPoper(i) IsNot Nothing Then
                vEnemyEntry += 1
                oPoper(i).Pop()
                If oPoper(i).PopEnd = 1 Then oPoper(i) = Nothing
            End If
        Next i
    End Sub
    Public Sub EnemyEntry_Test()
        If vTimeCnt = 100 Then
            Dim vID As Integer = GetEnemyID()
            If vID <> -1 Then oEnemy(vID) = New Enemy(ENEMY_MAINBOSS, 200, 30)
        End If
    End Sub
    Public Sub EnemyMove()
        For i = 0 To 499
            If oEnemy(i) IsNot Nothing Then
                oEnemy(i).EnemyMove_Main()
                ' An enemy that is off the field with Revise 0 counts as lost. Every RATE_DOWN
                ' losses cost one RateDown, and then the count restarts.
                If oEnemy(i).Out = 1 AndAlso oEnemy(i).Revise = 0 Then
                    oEnemy(i) = Nothing
                    vLostCnt += 1
                    If vLostCnt = RATE_DOWN Then RateDown() : vLostCnt = 0
                End If
            End If
        Next i
    End Sub
    Public Sub EnemyDraw()
        For i = 0 To 499
            If oEnemy(i) IsNot Nothing Then oEnemy(i).Draw()
        Next i
    End Sub

    Public Function Speed_Plus() As Integer

        If vLoop = 2 Then Return 2 Else Return 0
    End Function

End Module
