' Defines one enemy sprite that each frame picks a velocity, fires bullets into the shared oBallet
' pool and loses HP until it breaks. The constructor sorts the type number into three tiers (0-3
' small, 4-5 mid-boss, above 5 stage boss), and the tier sets HP, image and attack timing.
' EnemyMove_Main is the per-frame entry: it runs EnemyAttack first, then the movement routine for
' the type or stage, then applies fVX and fVY through the inherited Move and advances vCnt.
' Movement and attack routines share vCnt, fVX, fVY and fAttackTime, so a boss attack turn can
' stop or restart the boss's motion. Every shot asks GetBalletID for a slot and is dropped when it
' returns -1.
Imports DxLibDLL

Public Class Enemy
    Inherits Sprite

    ''' <summary>
    ''' Angles here are radians; the 0.314 steps used by the ring patterns are PI / 10, so 20 steps
    ''' span about 6.28.
    ''' </summary>
    Private Const PI = 3.14
    Private Const PI2 = 2 * PI
    ''' <summary>
    ''' Tiers: above 5 is a stage boss, 4 and 5 are mid-bosses, lower values are small enemies;
    ''' EnemyType reads it with the same thresholds.
    ''' </summary>
    Private fEnemyType As Integer		'敵の種類
    Private fHP As Integer				'敵のHP

    Private fVX As Double				'X方向の移動速度
    Private fVY As Double				'Y方向の移動速度
    Private fMoveTime As Integer		'移動時間
    Private fWaitTime As Integer		'停止時間
    Private fAttackTime As Integer		'攻撃時間
    ''' <summary>
    ''' Stays 0 while alive; Damage sets it to 1 once HP reaches 0 or below, and nothing in this
    ''' class clears it.
    ''' </summary>
    Private fBreak As Integer			'破壊された

    Private fShooterID As Integer		'弾を撃った敵の種類

    ''' <summary>
    ''' Advanced once per EnemyMove_Main; the movement phases compare it with fMoveTime and
    ''' fMoveTime + fWaitTime.
    ''' </summary>
    Private vCnt As Integer				'カウンタ
    ''' <summary>
    ''' Set to 1 on the first frame a mid-boss reaches fAttackTime and never cleared here, so each
    ''' mid-boss gets one burst window.
    ''' </summary>
    Private vFireFlag As Integer		'連射等しているかどうか
    Private vFireStartTime As Integer	'連射を開始した時間

    'Boss用
    Private vBossAttackCnt As Integer	'次に攻撃するまでの時間
    ''' <summary>
    ''' Index into the stage boss script; each stage routine runs one case per firing and wraps back
    ''' to 1 after its last case.
    ''' </summary>
    Private vBossAttackTurn As Integer	'攻撃の順番
    Private vLastBossTurn As Integer	'前に攻撃した順番

    Public Sub New(pType As Integer, pX As Double, pY As Double)
        'メンバ変数の初期化処理
        fEnemyType = pType								'typeの設定
        ' Example: type 6 gets BOSS_MAXHP, type 4 gets 50, type 2 gets 5.
        If fEnemyType > 5 Then			'HPの設定
            fHP = BOSS_MAXHP
        ElseIf fEnemyType > 3 Then
            fHP = 50
        Else
            fHP = 5
        End If

        If fEnemyType > 5 Then			'敵の種類に応じてグラフィック画像を設定する
            ' A boss's image depends on the stage, not its type: stage 1 uses hEnemy(6) and stage
            ' 5 uses hEnemy(10).
            Handle = hEnemy(5 + vStage)
            Revise = 1
        Else
            Handle = hEnemy(fEnemyType)
            Revise = 0
        End If
        X = pX											'敵の初期位置を設定
        Y = pY

        If fEnemyType > 5 Then
            '攻撃タイミングの設定
            If vStage < 5 Then
                ' Stage bosses 1 to 4 start with a 10-frame gap; stage 5 starts at 110 to 130
                ' frames, since DX.GetRand(20) returns 0 to 20.
                fAttackTime = 10
            Else
                fAttackTime = 110 + DX.GetRand(20)
            End If
            ' The boss routines decrement this before testing it, so a start value of 10 fires on
            ' the tenth call.
            vBossAttackCnt = fAttackTime
        Else
            fMoveTime = aMoveTime(fEnemyType) + DX.GetRand(20)	'移動時間の設定
            fWaitTime = aWaitTime(fEnemyType) + DX.GetRand(20)	'停止時間の設定
            ' vDiffRapid is taken off here and again in the modulus in EnemyAttack_Zako, so it
            ' shortens the small enemies' interval twice; for mid-bosses this value is the frame
            ' at which the burst starts.
            fAttackTime = aAttackTime(fEnemyType) + DX.GetRand(20) - vDiffRapid	'攻撃時間の設定
        End If
        fBreak = 0									'まだ破壊されてない
        vCnt = 0									'カウンタリセット
        vFireFlag = 0								'連射している状態ではない
        vLastBossTurn = 1
        ' Turns start at 1 because every boss script's first case is 1.
        vBossAttackTurn = 1
    End Sub

    Public Sub EnemyMove_Main()
        'Mainの下請けルーチン
        'Moveの下請けルーチン
        EnemyAttack()						'攻撃をする

        ' Attack runs before the movement routine, so a velocity set by a boss turn this frame
        ' passes through the bounce checks and is applied by Move in the same frame.
        If fEnemyType > 5 Then		'敵の種類（色・形）で分ける
            Select Case vStage			'ボスの時、ボスの動き
                Case 1, 3
                    EnemyMove_Stage1Boss()
                ' Stage 2 and 4 bosses stay put: velocity is zeroed every frame, which overrides
                ' anything an attack turn sets.
                Case 2, 4				'動かない
                    fVX = 0
                    fVY = 0
                Case 5
                    EnemyMove_Stage5Boss()
            End Select
        Else						'雑魚の時、敵の動き
            Select Case fEnemyType
                Case ENEMY_FIGHTER
                    EnemyMove_Fighter()
                Case ENEMY_HELI
                    EnemyMove_Heli()
                Case ENEMY_TANK
                    EnemyMove_Tank()
                Case ENEMY_TANK_STAY
                    EnemyMove_Tank_Stay()
                Case ENEMY_MIDBOSS_TANK
                    EnemyMove_TankMidBoss()
                Case ENEMY_MIDBOSS_AIR
                    EnemyMove_AirMidBoss()
            End Select
        End If
        ' The edge clamps in the boss routines run before this step, so one frame's travel can
        ' pass an edge and is pulled back on the next frame.
        Move(fVX, fVY)				'移動する
        vCnt += 1					'カウンタUP
        ' Wrapping to 0 re-runs every vCnt = 0 branch, so after 99999 frames a small enemy
        ' restarts its entry motion and a moving boss picks a new direction.
        If vCnt >= 99999 Then vCnt = 0
    End Sub
    ''' <summary>
    ''' Three phases: fly down for fMoveTime frames, hover for fWaitTime frames, then leave
    ''' diagonally downward; DX.GetRand(1) returns 0 or 1, so left and right are equally likely.
    ''' </summary>
    Public Sub EnemyMove_Fighter()
        '---------------------------------------------------------
        '戦闘機の動き
        'The moving of fighter
        'Movement 2
        '----------------------------------------------------------
        If vCnt = 0 Then				'カウンタ値に応じた動き
            fVX = 0
            fVY = AIRZAKO_SPEED
        End If
        If vCnt = fMoveTime Then
            fVX = 0
            fVY = 0
        End If
        If vCnt = fMoveTime + fWaitTime Then
            If DX.GetRand(1) = 0 Then
                fVX = -AIRZAKO_SPEED
            Else
                fVX = AIRZAKO_SPEED
            End If
            fVY = AIRZAKO_SPEED
        End If
    End Sub
    ''' <summary>
    ''' Same entry and hover as the fighter, but it leaves upward: DX.GetRand(2) returns 0, 1 or 2,
    ''' which picks up-left, straight up or up-right.
    ''' </summary>
    Public Sub EnemyMove_Heli()
        '---------------------------------------------------------
        'ヘリコプターの動き
        'The moving of heli
        'Movement 2
        '----------------------------------------------------------
        If vCnt = 0 Then				'カウンタ値に応じた動き
            fVX = 0
            fVY = AIRZAKO_SPEED
        End If
        If vCnt = fMoveTime Then
            fVX = 0
            fVY = 0
        End If
        If vCnt = fMoveTime + fWaitTime Then
            Select Case DX.GetRand(2)
                Case 0
                    fVX = -AIRZAKO_SPEED
                Case 1
                    fVX = 0
                Case 2
                    fVX = AIRZAKO_SPEED
            End Select
            fVY = -AIRZAKO_SPEED
        End If
    End Sub
    ''' <summary>
    ''' Velocity is set only at vCnt 0: the tank heads toward the X = 320 line and drifts down 1 per
    ''' frame until vCnt wraps. Example: spawned at X = 400, it moves left by TANKZAKO_SPEED.
    ''' </summary>
    Public Sub EnemyMove_Tank()
        '---------------------------------------------------------
        '戦車の動き
        'The moving of tank
        'Movement 2
        '----------------------------------------------------------
        If vCnt = 0 Then				'カウンタ値に応じた動き
            If X >= 320.0 Then
                fVX = -TANKZAKO_SPEED
            Else
                fVX = TANKZAKO_SPEED
            End If
            fVY = 1
        End If
    End Sub
    Public Sub EnemyMove_Tank_Stay()
        '---------------------------------------------------------
        '停止戦車の動き
        'The moving of tank which stay there
        'Movement 2
        '----------------------------------------------------------
        '敵の動き
        If vCnt = 0 Then				'カウンタ値に応じた動き
            If X >= 320.0 Then
                fVX = -TANKZAKO_SPEED
            Else
                fVX = TANKZAKO_SPEED
            End If
            fVY = 1
        End If
        ' After fMoveTime frames only horizontal travel stops; fVY stays 1, so the tank keeps
        ' drifting down.
        If vCnt = fMoveTime Then
            fVX = 0
        End If
    End Sub

    ''' <summary>
    ''' Only fVY is set, to 1; fVX keeps its initial 0 because no routine for this type assigns it.
    ''' </summary>
    Public Sub EnemyMove_TankMidBoss()
        '---------------------------------------------------------
        '中ボス放題戦車の動き
        'The moving of midboss's tank
        'Movement 2
        '----------------------------------------------------------
        fVY = 0
        fVY = 1
    End Sub
    ''' <summary>
    ''' Descends at 2, holds for fWaitTime frames, then climbs at 2; its burst from
    ''' EnemyAttack_Midboss_Air starts on its own once vCnt reaches fAttackTime.
    ''' </summary>
    Public Sub EnemyMove_AirMidBoss()
        '---------------------------------------------------------
        '中ボス放題飛行機の動き
        'The moving of midboss's air
        'Movement 2
        '----------------------------------------------------------
        If vCnt = 0 Then				'カウンタ値に応じた動き
            fVX = 0
            fVY = 2
        End If
        If vCnt = fMoveTime Then
            fVX = 0
            fVY = 0
        End If
        If vCnt = fMoveTime + fWaitTime Then
            fVX = 0
            fVY = -2
        End If
    End Sub

    ''' <summary>
    ''' Used for the stage 1 and 3 bosses. Direction is chosen only at vCnt 0; after that only the
    ''' edge checks and the stage 3 attack turns change fVX, so a zero set by an attack lasts until
    ''' stage 3's turn 52.
    ''' </summary>
    Public Sub EnemyMove_Stage1Boss()
        If vCnt = 0 Then				'カウンタ値に応じた動き
            If Rand(1) = 0 Then
                fVX = -1
            Else
                fVX = 1
            End If
            fVY = 0
        End If
        ' Clamping and reversing keeps the sprite between SCREEN_X and SCREEN_X + SCREEN_W; with
        ' fVX at 0 the reversal has no effect.
        If X <= SCREEN_X Then				'移動範囲キーープ
            X = SCREEN_X
            fVX *= -1
        End If
        If X + Width >= SCREEN_X + SCREEN_W Then
            X = SCREEN_X + SCREEN_W - Width
            fVX *= -1
        End If
    End Sub
    ''' <summary>
    ''' Same bounce as the stage 1 boss at speed 4; stage 5 attack turn 1 zeroes fVX and turn 29
    ''' restarts it at plus or minus 4.
    ''' </summary>
    Public Sub EnemyMove_Stage5Boss()
        If vCnt = 0 Then				'カウンタ値に応じた動き
            If Rand(1) = 0 Then
                fVX = -4
            Else
                fVX = 4
            End If
            fVY = 0
        End If
        If X <= SCREEN_X Then				'移動範囲キーープ
            X = SCREEN_X
            fVX *= -1
        End If
        If X + Width >= SCREEN_X + SCREEN_W Then
            X = SCREEN_X + SCREEN_W - Width
            fVX *= -1
        End If
    End Sub

    ''' <summary>
    ''' HP can go below zero, and the break flag is set on any hit that leaves HP at 0 or less.
    ''' Example: HP 5 hit with pPoint 7 gives HP -2 and fBreak 1.
    ''' </summary>
    Public Sub Damage(Optional pPoint As Integer = 1)
        '敵がダメージを受ける時の処理
        '敵がダメージを受ける時の処理
        'The thingie when the enemy recicliving a damage.

        fHP -= pPoint										'Hpを減少

        '破壊されたかチェック
        'Check if goodbye
        If fHP <= 0 Then fBreak = 1
    End Sub

    ''' <summary>
    ''' Dispatches by the same tiers as the constructor; any mid-boss that is not ENEMY_MIDBOSS_TANK
    ''' gets the air pattern.
    ''' </summary>
    Public Sub EnemyAttack()
        'The Attack of enemy
        If fEnemyType > 5 Then						'ボスキャラ
            EnemyAttack_MainBoss_Main()
        ElseIf fEnemyType >= 4 Then				'中ボス
            If fEnemyType = ENEMY_MIDBOSS_TANK Then			'弾の種類に応じての処理
                EnemyAttack_MidBoss_Tank()
            Else
                EnemyAttack_Midboss_Air()
            End If
        Else											'ザコ敵
            EnemyAttack_Zako()
        End If
    End Sub
    Public Sub EnemyAttack_Zako()
        Dim vBalletID As Integer
        Dim vX As Double
        Dim vY As Double
        Dim a As Double

        If oFighter Is Nothing Then Exit Sub				'ファイター未配置または爆発中なら、ショット打たない
        ' Fires whenever vCnt is a multiple of fAttackTime - vDiffRapid, including vCnt 0.
        ' Example: aAttackTime 60, GetRand 10 and vDiffRapid 5 give fAttackTime 65, so shots come
        ' at vCnt 0, 60, 120.
        If vCnt Mod (fAttackTime - vDiffRapid) = 0 Then
            ' A shot missed this way is skipped, not delayed; the next try comes a full interval
            ' later.
            If Y > 320.0 Then Exit Sub						'Y座標が320以下のときだけ
            vBalletID = GetBalletID()
            ' Bullets start at the sprite centre, and ShotAtan2 supplies the angle from that
            ' point.
            a = ShotAtan2(X + Width / 2, Y + Height / 2)
            vX = AngleToVX2(a, aBalletSpeed(0) + Speed_Plus())
            vY = AngleToVY2(a, aBalletSpeed(0) + Speed_Plus())
            ' Angle and speed are computed before the slot check, so a full pool simply drops the
            ' shot.
            If vBalletID <> -1 Then oBallet(vBalletID) = New Ballet(BALLET_NORMAL, X + Width / 2, Y + Height / 2, vX, vY, a)
        End If
    End Sub
    Public Sub EnemyAttack_MidBoss_Tank()
        Dim i As Integer
        Dim vBalletID As Integer
        Dim vX As Double
        Dim vY As Double
        Dim a As Double

        If oFighter Is Nothing Then Exit Sub		'ファイター未配置または爆発中なら、ショット打たない
        ' Nothing fires before vCnt reaches fAttackTime; the first frame that passes this check
        ' fixes the 51-frame burst window.
        If vCnt < fAttackTime Then Exit Sub		'攻撃タイミングの到達チェック

        '攻撃開始条件を満たしている
        '連射開始時間を設定
        If vFireFlag = 0 Then
            vFireStartTime = vCnt
            vFireFlag = 1
        End If

        '連射中なら
        '40 １２本　出すと速い
        If vCnt >= vFireStartTime And vCnt <= vFireStartTime + 50 Then
            ' Inside the window a volley goes out only on multiples of 20. A window over vCnt 100
            ' to 150 gives volleys at 100, 120 and 140, while one starting at 105 gives two.
            If vCnt Mod 20 = 0 Then
                ' The aim is taken once per volley, and the loop adds 0.314 before each bullet, so
                ' even the first bullet is one step past the aim.
                a = ShotAtan2(X + Width / 2, Y + Height / 2)
                For i = 0 To 19
                    vBalletID = GetBalletID()						'出し方, 軌道として扇形に拡散する
                    If vBalletID <> -1 Then
                        ' The angle steps evenly by 0.314, so the 20 bullets make a full ring
                        ' like ShootCircle. The angle only advances when a bullet slot was free, so
                        ' a full pool changes the pattern of the shots that do get out.
                        a += 0.314
                        vX = AngleToVX2(a, aBalletSpeed(1) + Speed_Plus())
                        vY = AngleToVY2(a, aBalletSpeed(1) + Speed_Plus())
                        oBallet(vBalletID) = New Ballet(BALLET_SPEED, X + Width / 2, Y + Height / 2, vX, vY, a)
                    End If
                Next
            End If
        End If
    End Sub
    Public Sub EnemyAttack_Midboss_Air()
        Dim vBalletID As Integer
        Dim vX As Double
        Dim vY As Double
        Dim a As Double

        If oFighter Is Nothing Then Exit Sub		'ファイター未配置または爆発中なら、ショット打たない
        If vCnt < fAttackTime Then Exit Sub		'攻撃タイミングの到達チェック

        '攻撃開始条件を満たしている
        '連射開始時間を設定
        If vFireFlag = 0 Then
            vFireStartTime = vCnt
            vFireFlag = 1
        End If

        '連射中なら
        '41 ２、３本とばすと厳しい
        If vCnt >= vFireStartTime And vCnt <= vFireStartTime + 50 Then
            ' Inside the same 51-frame window this fires one bullet every fifth frame, up to 11
            ' shots when the window starts on a multiple of 5.
            If vCnt Mod 5 = 0 Then
                ' GetRang(PI / 4) is added to the aim for each shot, the same way ShootBaramaki
                ' does it.
                a = ShotAtan2(X + Width / 2, Y + Height / 2) + GetRang(PI / 4)
                vX = AngleToVX2(a, aBalletSpeed(0) + Speed_Plus())
                vY = AngleToVY2(a, aBalletSpeed(0) + Speed_Plus())
                vBalletID = GetBalletID()						'出し方, 軌道として扇形に拡散する
                If vBalletID <> -1 Then oBallet(vBalletID) = New Ballet(BALLET_NORMAL, X + Width / 2, Y + Height / 2, vX, vY, a)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only stages 1 to 5 have a script; any other vStage leaves the boss without attacks.
    ''' </summary>
    Public Sub EnemyAttack_MainBoss_Main()
        Select Case vStage				'ステージの設定
            Case 1
                EnemyAttack_MainBoss_Stage1()
            Case 2
                EnemyAttack_MainBoss_Stage2()
            Case 3
                EnemyAttack_MainBoss_Stage3()
            Case 4
                EnemyAttack_MainBoss_Stage4()
            Case 5
                EnemyAttack_MainBoss_Stage5()
        End Select
    End Sub	 'ボスのRootingへ
    Public Sub EnemyAttack_MainBoss_Stage1()
        ' Horizontal muzzle offsets inside the sprite; both guns fire from its bottom edge
        ' (Height).
        Dim AirGunPosX As Double() = {10.0#, 160.0#}	'銃口の横位相
        Dim i As Integer

        ' Stage 1 checks the fighter before counting down, so its countdown pauses while oFighter
        ' is Nothing; stages 2 to 5 count down first and only skip the shot.
        If oFighter Is Nothing Then Exit Sub	'ファイター未配置または爆発中なら、ショット打たない

        'ショット打つ時まで
        vBossAttackCnt -= 1
        If vBossAttackCnt > 0 Then Exit Sub

        'ショット打つ順番
        vBossAttackCnt = fAttackTime
        ' vBossAttackCnt was reloaded before this Select, so an fAttackTime set in a case only
        ' governs the gap after the next turn. Example: turn 5 sets 120, but turn 6 still comes
        ' after the old gap; turn 6 then reloads 120 and sets 5, so the 120-frame pause follows
        ' turn 6.
        Select Case vBossAttackTurn
            '連続ショット３種
            Case 1 To 4
                For i = 0 To 1				'弾を発射
                    ShootHiSppedBallet(AirGunPosX(i), Height)
                Next i
            Case 5								'結局ZENBURA
                For i = 0 To 1				'弾を発射
                    ShootHiSppedBallet(AirGunPosX(i), Height)
                Next i
                'Zenbura model
                fAttackTime = 120
            Case 6								'Zenbura model
                fAttackTime = 5
            ' Turns 7 to 27 are 21 single-bullet spread shots, alternating mode 0 on even turns
            ' and mode 1 on odd ones.
            Case 7 To 27						'バラマキショット
                If vBossAttackTurn Mod 2 = 0 Then	'弾を発射
                    ShootBaramaki(0, Width / 2, Height)
                Else
                    ShootBaramaki(1, Width / 2, Height)
                End If
                fAttackTime = 5
            Case 28
                fAttackTime = 90
            Case 29
                fAttackTime = 10
        End Select
        vBossAttackTurn += 1

        'メインルーチン更新
        If vBossAttackTurn > 29 Then vBossAttackTurn = 1
    End Sub
    ''' <summary>
    ''' A 41-turn loop: two sets of three rings from muzzles at 37 and 230 with pauses between them,
    ''' then 31 fast spread shots, which run 3 frames apart once the gap set by turn 8 takes effect.
    ''' </summary>
    Public Sub EnemyAttack_MainBoss_Stage2()
        vBossAttackCnt -= 1
        If (oFighter Is Nothing Or vBossAttackCnt > 0) Then Exit Sub	'ファイター未配置または爆発中なら、ショット打たない
        vBossAttackCnt = fAttackTime

        'ショット打つ順番
        Select Case vBossAttackTurn
            '下のほう３つ
            Case 1, 2
                ShootCircle(37, Height)
            Case 3								'Zenbura model
                ShootCircle(37, Height)
                fAttackTime = 30
            Case 4
                fAttackTime = 10
            '上のほう２つ
            Case 5, 6
                ShootCircle(230, Height)
            Case 7
                ShootCircle(230, Height)
                fAttackTime = 90
            Case 8
                fAttackTime = 3
            '高速バラマキショット（上下）
            Case 9 To 39
                If vBossAttackTurn Mod 2 = 0 Then	'弾を発射
                    ShootBaramakiHigh(0, Width / 2, Height)
                Else
                    ShootBaramakiHigh(1, Width / 2, Height)
                End If
            Case 40
                fAttackTime = 90
            Case 41
                fAttackTime = 10
        End Select
        vBossAttackTurn += 1

        'メインルーチン更新
        If vBossAttackTurn > 41 Then vBossAttackTurn = 1
        End Sub
    ''' <summary>
    ''' A 60-turn loop: rings, then two stationary laser phases, then rings with 5-way fans while
    ''' moving. Turns 8 to 28 and 31 to 50 zero the velocity each turn, and turn 52 restarts the
    ''' horizontal motion that EnemyMove_Stage1Boss keeps bouncing.
    ''' </summary>
    Public Sub EnemyAttack_MainBoss_Stage3()
        vBossAttackCnt -= 1
        If (oFighter Is Nothing Or vBossAttackCnt > 0) Then Exit Sub	'ファイター未配置または爆発中なら、ショット打たない
        vBossAttackCnt = fAttackTime

        'ショット打つ順番
        Select Case vBossAttackTurn
            '下のほう４つ
            Case 1 To 4
                ShootCircle(Width / 2, Height)
            Case 5
                ShootCircle(Width / 2, Height)
                fAttackTime = 60
            Case 7
                fAttackTime = 2
            'レーザー・移動
            Case 8 To 28
                fVX = 0
                fVY = 0
                ' Two laser muzzles sit 112 pixels down the sprite, at X offsets 250 and 27.
                ShootLaser(250, 112)
                ShootLaser(27, 112)
            Case 29
                ShootLaser(250, 112)
                ShootLaser(27, 112)
                fAttackTime = 30

            Case 30
                fAttackTime = 2
            '瞬間移動２、バラマキ
            Case 31 To 50
                fVX = 0
                fVY = 0
                ShootLaser(126, Height)
                ShootLaser(150, Height)
            Case 51
                ShootLaser(126, Height)
                ShootLaser(150, Height)
                fAttackTime = 60
            Case 52
                If Rand(1) = 0 Then
                    fVX = -1
                Else
                    fVX = 1
                End If
                fAttackTime = 5
            'バラマキ３
            Case 53 To 58

                ' Each of these turns adds a 20-bullet ring and a 5-way fan from the same
                ' centre-bottom point, so one turn can ask for 25 slots.
                ShootCircle(Width / 2, Height)

                Shot5WayHigh(Width / 2, Height)
            Case 59

                ShootCircle(Width / 2, Height)

                Shot5WayHigh(Width / 2, Height)
                fAttackTime = 90
            Case 60
                fAttackTime = 10
        End Select
        vBossAttackTurn += 1

        'メインルーチン更新
        If vBossAttackTurn > 60 Then vBossAttackTurn = 1
        End Sub
    ''' <summary>
    ''' A 96-turn loop: ring bursts from the muzzle at 35, then from the one at 202, fast aimed
    ''' pairs from both, then a long wiper phase.
    ''' </summary>
    Public Sub EnemyAttack_MainBoss_Stage4()
        vBossAttackCnt -= 1
        If (oFighter Is Nothing Or vBossAttackCnt > 0) Then Exit Sub	'ファイター未配置または爆発中なら、ショット打たない
        vBossAttackCnt = fAttackTime

        'ショット打つ順番
        Select Case vBossAttackTurn
            '上両方４
            Case 1 To 19
                ShootCircle(35, Height)
            Case 20
                ShootCircle(35, Height)
                fAttackTime = 30
            Case 21
                fAttackTime = 10
            '両方５
            Case 22 To 40
                ShootCircle(202, Height)
            Case 41
                ShootCircle(202, Height)
                fAttackTime = 90
            Case 42
                fAttackTime = 10

            '縦３
            Case 43 To 52
                ShootHiSppedBallet(35, Height)
                ShootHiSppedBallet(202, Height)
            Case 53
                ShootHiSppedBallet(35, Height)
                ShootHiSppedBallet(202, Height)
                fAttackTime = 60
            Case 54
                fAttackTime = 3
            '上から下がる
            Case 55 To 94
                ' Wiper aims at fixed points 150 either side of X 320 at Y 480, not at the
                ' fighter: the muzzle at 35 aims at (470, 480) and the one at 202 at (170, 480),
                ' so the two streams cross. A spread shot also leaves from Y offset 185 each turn.
                Dim vX As Double = 320
                Dim vY As Double = 480

                Wiper(35, Height, vX + 150, vY)
                Wiper(202, Height, vX - 150, vY)
                ShootBaramaki(0, Width / 2, 185)
            Case 95
                Dim vX As Double = 320
                Dim vY As Double = 480

                Wiper(35, Height, vX + 150, vY)
                Wiper(202, Height, vX - 150, vY)
                ShootBaramaki(0, Width / 2, 185)
                fAttackTime = 60
            Case 96
                fAttackTime = 10
        End Select
        vBossAttackTurn += 1

        'メインルーチン更新
        If vBossAttackTurn > 96 Then vBossAttackTurn = 1
        End Sub
    ''' <summary>
    ''' A 29-turn loop: stop, aimed fast shots from the centre-bottom, the Myon ring pairs on turns
    ''' 13 to 28, then a new direction on turn 29.
    ''' </summary>
    Public Sub EnemyAttack_MainBoss_Stage5()
        vBossAttackCnt -= 1
        If (oFighter Is Nothing Or vBossAttackCnt > 0) Then Exit Sub	'ファイター未配置または爆発中なら、ショット打たない
        vBossAttackCnt = fAttackTime

        'ショット打つ順番
        Select Case vBossAttackTurn
            '目に切り替えるための不動停止
            Case 1
                fVX = 0
                fAttackTime = 10
            Case 2 To 10
                ShootHiSppedBallet(Width / 2, Height)
            Case 11
                ShootHiSppedBallet(Width / 2, Height)
                fAttackTime = 60
            Case 12
                fAttackTime = 10

            '目攻撃
            Case 13 To 27
                Myon()
            Case 28
                ' Turn 28 also sets a 110 to 130 frame gap, rolled again on each loop, which takes
                ' effect after turn 29.
                Myon()
                'Zenbura model
                fAttackTime = 110 + DX.GetRand(20)
            Case 29
                If DX.GetRand(1) = 0 Then
                    fVX = -4
                Else
                    fVX = 4
                End If
                fAttackTime = 10
        End Select
        vBossAttackTurn += 1

        'メインルーチン更新
        If vBossAttackTurn > 29 Then vBossAttackTurn = 1
    End Sub
    ''' <summary>
    ''' Each call emits two rings of 20 slow bullets from points 100 pixels from the sprite centre.
    ''' The local vCnt hides the frame counter and holds the turn offset: 0 for turn 13 up to 15 for
    ''' turn 28.
    ''' </summary>
    Public Sub Myon()
        Dim a As Double
        Dim vBalletID As Integer
        Dim vX As Double
        Dim vY As Double
        Dim vVX As Double
        Dim vVY As Double
        Dim i As Integer

        Dim vCnt As Integer = vBossAttackTurn - 13
        For i = 0 To 19		'大
            ' The emitter moves 12 degrees (12 / 180 * PI radians) per turn. It starts at angle
            ' 1.57, which puts it about 100 pixels below the centre because screen Y grows
            ' downward; at offset 15 the angle is 1.57 + 3.14, so the emitter is directly above
            ' the centre.
            vX = X + Width / 2 + Math.Cos(1.57 + 12 / 180 * PI * vCnt) * 100
            vY = Y + Height / 2 + Math.Sin(1.57 + 12 / 180 * PI * vCnt) * 100
            ' Directions run from 0 to 5.966 in steps of 0.314 and are not aimed, so the ring
            ' ignores where the fighter is.
            a = 0.314 * i
            vVX = AngleToVX2(a, BALLETSPEED_SLOW + Speed_Plus())
            vVY = AngleToVY2(a, BALLETSPEED_SLOW + Speed_Plus())
            vBalletID = GetBalletID()
            If vBalletID <> -1 Then oBallet(vBalletID) = New Ballet(BALLET_NORMAL, vX, vY, vVX, vVY, a)
        Next

        For i = 0 To 19		'バック
            ' Mirror of the first ring: this emitter turns the other way, so the two start
            ' together below the centre and meet again above it at offset 15.
            vX = X + Width / 2 + Math.Cos(1.57 - 12 / 180 * PI * vCnt) * 100
            vY = Y + Height / 2 + Math.Sin(1.57 - 12 / 180 * PI * vCnt) * 100
            a = 0.314 * i
            vVX = AngleToVX2(a, BALLETSPEED_SLOW + Speed_Plus())
            vVY = AngleToVY2(a, BALLETSPEED_SLOW + Speed_Plus())
            vBalletID = GetBalletID()
            If vBalletID <> -1 Then oBallet(vBalletID) = New Ballet(BALLET_NORMAL, vX, vY, vVX, vVY, a)
        Next
    End Sub		'目を描く

    ''' <summary>
    ''' The muzzle is the sprite position plus (pX - 8, pY); the sound plays only when a slot is
    ''' free.
    ''' </summary>
    Public Sub ShootHiSppedBallet(pX As Double, pY As Double)
        Dim vBalletID As Integer = GetBalletID()			'ショット
        Dim vX As Double = X + pX - 16 / 2
        Dim vY As Double = Y + pY
        Dim a As Double = ShotAtan2(vX, vY)
        Dim vVX As Double = AngleToVX2(a, BALLETSPEED_HIGH + Speed_Plus())
        Dim vVY As Double = AngleToVY2(a, BALLETSPEED_HIGH + Speed_Plus())
        If vBalletID <> -1 Then
            EMPlay(hSGun, 1)
            oBallet(vBalletID) = New Ballet(BALLET_SPEED, vX, vY, vVX, vVY, a)
        End If
    End Sub

    Public Sub Wiper(pX As Double, pY As Double, pTX As Double, pTY As Double)
        'ショット
        Dim vBalletID As Integer
        Dim vX As Double = X + pX - 16 / 2
        Dim vY As Double = Y + pY
        ' Aims at the given target point rather than using ShotAtan2, so the shot ignores where
        ' the fighter is.
        Dim a As Double = Math.Atan2(pTY - vY, pTX - vX)
        Dim vVX As Double = AngleToVX2(a, BALLETSPEED_HIGH + Speed_Plus())
        Dim vVY As Double = AngleToVY2(a, BALLETSPEED_HIGH + Speed_Plus())
        vBalletID = GetBalletID()
        If vBalletID <> -1 Then
            EMPlay(hSGun, 1)
            oBallet(vBalletID) = New Ballet(BALLET_SPEED, vX, vY, vVX, vVY, a)
        End If
    End Sub
    Public Sub ShootCircle(pX As Double, pY As Double)
        Dim vBalletID As Integer
        Dim vX As Double = X + pX - 16 / 2
        Dim vY As Double = Y + pY
        Dim a As Double
        Dim vVX As Double
        Dim vVY As Double

        'ショット
        Dim TargetAngle As Double = ShotAtan2(vX, vY)
        Dim i As Integer
        ' The sound plays once before the loop, even if the pool has no free slot.
        EMPlay(hSShotGun, 1)
        For i = 0 To 19
            ' Bullet i heads at the aim angle plus 0.314 * i, so bullet 0 goes straight along the
            ' aim and the rest fan out around a full circle.
            a = TargetAngle + 0.314 * i
            vVX = AngleToVX2(a, BALLETSPEED_SLOW + Speed_Plus())
            vVY = AngleToVY2(a, BALLETSPEED_SLOW + Speed_Plus())
            vBalletID = GetBalletID()
            If vBalletID <> -1 Then oBallet(vBalletID) = New Ballet(BALLET_NORMAL, vX, vY, vVX, vVY, a)
        Next i
    End Sub
    Public Sub ShootBaramaki(pMode As Integer, pX As Double, pY As Double)
        Dim vBalletID As Integer
        Dim vX As Double = X + pX - 16 / 2
        Dim vY As Double = Y + pY
        Dim a As Double
        Dim vVX As Double
        Dim vVY As Double

        ' The sound plays before the mode test. Modes 0 and 1 compute the same shot, and any other
        ' pMode fires nothing.
        EMPlay(hSGun, 1)
        'realtime
        If pMode = 0 Then
            a = ShotAtan2(vX, vY) + GetRang(PI / 4)
            vVX = AngleToVX2(a, BALLETSPEED_SLOW + Speed_Plus())
            vVY = AngleToVY2(a, BALLETSPEED_SLOW + Speed_Plus())
            vBalletID = GetBalletID()
            If vBalletID <> -1 Then oBallet(vBalletID) = New Ballet(BALLET_NORMAL, vX, vY, vVX, vVY, a)
        ElseIf pMode = 1 Then
            a = ShotAtan2(vX, vY) + GetRang(PI / 4)
            vVX = AngleToVX2(a, BALLETSPEED_SLOW + Speed_Plus())
            vVY = AngleToVY2(a, BALLETSPEED_SLOW + Speed_Plus())
            vBalletID = GetBalletID()
            If vBalletID <> -1 Then oBallet(vBalletID) = New Ballet(BALLET_NORMAL, vX, vY, vVX, vVY, a)
        End If
    End Sub
    ''' <summary>
    ''' Same as ShootBaramaki, but at BALLETSPEED_HIGH and with BALLET_SPEED bullets.
    ''' </summary>
    Public Sub ShootBaramakiHigh(pMode As Integer, pX As Double, pY As Double)
        Dim vBalletID As Integer
        Dim vX As Double = X + pX - 16 / 2
        Dim vY As Double = Y + pY
        Dim a As Double
        Dim vVX As Double
        Dim vVY As Double

        EMPlay(hSGun, 1)
        'realtime
        If pMode = 0 Then
            a = ShotAtan2(vX, vY) + GetRang(PI / 4)
            vVX = AngleToVX2(a, BALLETSPEED_HIGH + Speed_Plus())
            vVY = AngleToVY2(a, BALLETSPEED_HIGH + Speed_Plus())
            vBalletID = GetBalletID()
            If vBalletID <> -1 Then oBallet(vBalletID) = New Ballet(BALLET_SPEED, vX, vY, vVX, vVY, a)
        ElseIf pMode = 1 Then
            a = ShotAtan2(vX, vY) + GetRang(PI / 4)
            vVX = AngleToVX2(a, BALLETSPEED_HIGH + Speed_Plus())
            vVY = AngleToVY2(a, BALLETSPEED_HIGH + Speed_Plus())
            vBalletID = GetBalletID()
            If vBalletID <> -1 Then oBallet(vBalletID) = New Ballet(BALLET_SPEED, vX, vY, vVX, vVY, a)
        End If
    End Sub
    Public Sub ShootLaser(pX As Double, pY As Double)
        Dim vBalletID As Integer = GetBalletID()
        Dim vX As Double = X + pX - 16 / 2
        Dim vY As Double = Y + pY
        If vBalletID <> -1 Then
            EMPlay(hSLaserE, 1)
            ' Lasers ignore the fighter: horizontal speed 0, vertical speed BALLETSPEED_LASER plus
            ' Speed_Plus, angle PI / 2.
            oBallet(vBalletID) = New Ballet(BALLET_LASER, vX, vY, 0, BALLETSPEED_LASER + Speed_Plus(), PI / 2)
        End If
    End Sub
    Public Sub Shot5WayHigh(pX As Double, pY As Double)
        '振り角度、振り幅
        Dim SwingSteps As Double() = {-4.0#, -2.0#, 0, 2.0#, 4.0#}
        Dim vX As Double = X + pX - 16 / 2
        Dim vY As Double = Y + pY
        Dim TargetAngle As Double
        Dim VectorAngle As Double
        Dim FromX As Double
        Dim FromY As Double
        Dim vVX As Double
        Dim vVY As Double
        Dim vBalletID As Integer
        Dim i As Integer

        'Fromの為のtargetangle
        Dim Aperture As Double = PI / 21
        TargetAngle = ShotAtan2(vX, vY)

        EMPlay(hSShotGun, 1)

        FromX = vX
        FromY = vY
        For i = 0 To 4
            VectorAngle = TargetAngle + (SwingSteps(i) * Aperture)
            vVX = AngleToVX2(VectorAngle, BALLETSPEED_HIGH + Speed_Plus())
            vVY = AngleToVY2(VectorAngle, BALLETSPEED_HIGH + Speed_Plus())
            vBalletID = GetBalletID()
            If vBalletID <> -1 Then oBallet(vBalletID) = New Ballet(BALLET_SPEED, FromX, FromY, vVX, vVY, VectorAngle)
        Next
    End Sub

    ''' <summary>
    ''' Returns the raw HP boxed as Object; it can be zero or negative after the killing hit.
    ''' </summary>
    Public ReadOnly Property HP As Object
        Get
            HP = fHP
        End Get
    End Property
    Public ReadOnly Property Break As Object
        Get
            Break = fBreak
        End Get
    End Property
    ''' <summary>
    ''' Uses the same thresholds as the constructor: above 5 is a boss, 4 and 5 are mid-bosses, 0 to
    ''' 3 are small enemies.
    ''' </summary>
    Public ReadOnly Property EnemyType As Object
        Get
            If fEnemyType > 5 Then			'ボスキャラ
                EnemyType = ENEMY_TYPE_BOSS
            ElseIf fEnemyType > 3 Then		'中ボス
                EnemyType = ENEMY_TYPE_MIDBOSS
            Else							'ザコ
                EnemyType = ENEMY_TYPE_ZAKO
            End If
        End Get
    End Property
    Public ReadOnly Property Area As Object
        Get
            ' Types 0, 1 and 5 count as air and 2, 3 and 4 as ground; the ENEMY_MAINBOSS case is
            ' ground only on stage 2, and any other value falls back to air.
            Select Case fEnemyType
                Case 0, 1, 5
                    Area = AREA_AIR
                Case 2, 3, 4
                    Area = AREA_GROUND
                Case ENEMY_MAINBOSS
                    If vStage = 2 Then
                        'The stage2's straghtstone
                        Area = AREA_GROUND
                    Else
                        Area = AREA_AIR
                    End If
                Case Else
                    Area = AREA_AIR
            End Select
        End Get
    End Property
End Class
