''' <summary>
''' Holds the game's shared constants and global state: screen bounds, mode codes, kind codes for
''' shots, enemies, bullets and items, speeds, array bounds, image and sound handles, object pools,
''' stage tables, score counters and the settings structure. Every member is Public inside a Module,
''' so all code in the project reads and writes one shared copy. The object pool arrays are sized by
''' the _MAX constants declared here, so changing a constant resizes its pool.
''' </summary>
Module ValiableAndConstModule
    '------------------------------------
    '　グローバル疑似定数
    '------------------------------------

    'スクリーンサイズ
    Public Const SCREEN_X = 160
    ''' <summary>
    ''' The play area starts 160 pixels in and is 320 wide, so it spans x = 160 to 480 and y = 0 to
    ''' 480.
    ''' </summary>
    Public Const SCREEN_Y = 0
    Public Const SCREEN_W = 320
    Public Const SCREEN_H = 480

    '機能モード
    Public Const FUNC_INIT = 0
    ''' <summary>
    ''' The mode codes are spaced apart rather than consecutive, so the values alone don't give
    ''' their order.
    ''' </summary>
    Public Const FUNC_TITLE = 100
    Public Const FUNC_STAGEINIT = 150
    Public Const FUNC_MAIN = 200
    Public Const FUNC_CLEAR = 250
    Public Const FUNC_ALLCLEAR = 270
    Public Const FUNC_GAMEOVER = 300
    Public Const FUNC_QUIT = 400

    '自機ショットタイプ
    Public Const SHOT_NORMAL = 0
    Public Const SHOT_LASER = 1

    '敵タイプ
    Public Const ENEMY_FIGHTER = 0
    Public Const ENEMY_HELI = 1
    Public Const ENEMY_TANK = 2
    Public Const ENEMY_TANK_STAY = 3

    ''' <summary>
    ''' Kinds 4 to 6 continue the same numbering as the ordinary kinds; the ENEMY_TYPE_ codes below
    ''' are a separate three-class grouping with their own 0 to 2 range.
    ''' </summary>
    Public Const ENEMY_MIDBOSS_TANK = 4
    Public Const ENEMY_MIDBOSS_AIR = 5
    Public Const ENEMY_MAINBOSS = 6

    '敵分類
    Public Const ENEMY_TYPE_ZAKO = 0
    Public Const ENEMY_TYPE_MIDBOSS = 1
    Public Const ENEMY_TYPE_BOSS = 2

    '敵弾タイプ
    Public Const BALLET_NORMAL = 0
    Public Const BALLET_SPEED = 1
    Public Const BALLET_LASER = 2

    '狙う座標
    Public Const AIM_PLAYER = 0
    Public Const AIM_ANGLE = 1

    '加速用定数
    Public Const FIGHTER_SPEED = 4
    Public Const SHOT_SPEED = 4
    ''' <summary>
    ''' The laser speed is twice the normal shot speed.
    ''' </summary>
    Public Const LASER_SPEED = 8
    Public Const AIRZAKO_SPEED = 4
    Public Const TANKZAKO_SPEED = 2

    '敵弾速度
    Public Const BALLETSPEED_SLOW = 2
    ''' <summary>
    ''' Each enemy bullet speed step doubles: 2, then 4, then 8.
    ''' </summary>
    Public Const BALLETSPEED_HIGH = 4
    Public Const BALLETSPEED_LASER = 8

    '連射速度
    Public Const RAPID_NORMAL = 10
    Public Const RAPID_LASER = 7

    '配列要素数
    Public Const SHOTS_MAX = 500
    ''' <summary>
    ''' These are highest indexes, not counts: oPoper(POPERS_MAX) has 251 slots, 0 through 250, and
    ''' oShot(SHOTS_MAX) has 501.
    ''' </summary>
    Public Const POPERS_MAX = 250
    Public Const ENEMIES_MAX = 500
    Public Const SHOOTERS_MAX = 500
    Public Const BALLETS_MAX = 500
    Public Const ITEMS_MAX = 50
    Public Const EXPLODES_MAX = 500

    Public Const RANGE_LEFT = 0
    Public Const RANGE_RIGHT = 1
    Public Const AREA_AIR = 0
    Public Const AREA_GROUND = 1

    'アイテムタイプ
    Public Const ITEM_SHIELD = 0
    Public Const ITEM_BOMB = 1

    ''' <summary>
    ''' Both fade kinds are nonzero, so a vFadeFlag left at its default of 0 matches neither.
    ''' </summary>
    Public Const FADE_CLEAR = 1
    Public Const FADE_OVER = 2

    Public Const RATE_UP = 20
    Public Const RATE_DOWN = 3

    '最大HP
    Public Const BOSS_MAXHP = 1500

    '------------------------------------
    '　スコープ付グローバル変数
    '------------------------------------

    '・ゲーム情報
    'タイトル文字列
    Public sTitle As String
    'モードフラグ
    Public Func As Integer

    '・画像ハンドル
    Public hTitle As Integer
    Public hFighter As Integer
    Public hClear As Integer
    Public hOver As Integer
    ''' <summary>
    ''' The number in each declaration is the highest index, so hBack(4) holds five handles.
    ''' </summary>
    Public hBack(4) As Integer
    Public hShot(1) As Integer
    Public hEnemy(10) As Integer
    ''' <summary>
    ''' Three handles, indexes 0 to 2, the same range as the BALLET_ kind codes.
    ''' </summary>
    Public hBallet(2) As Integer
    Public hItem(1) As Integer
    Public hExplode(2) As Integer
    Public hBossGadge(1) As Integer
    ''' <summary>
    ''' Seven handles, indexes 0 to 6.
    ''' </summary>
    Public hAllClear(6) As Integer

    '・音声ハンドル
    Public hSBossBGM As Integer
    Public hSLastBossBGM As Integer
    Public hSResult As Integer

    Public hSStaffRoll As Integer

    Public hSShot As Integer
    Public hSLaser As Integer
    Public hsHit As Integer
    Public hsHitBoss As Integer
    Public hSItem As Integer
    Public hSBomb As Integer
    Public hSDamage As Integer

    ''' <summary>
    ''' Six handles, indexes 0 to 5.
    ''' </summary>
    Public hSBGM(5) As Integer
    Public hSGun As Integer
    Public hSLaserE As Integer
    Public hSShotGun As Integer

    '・インスタンス
    '自機
    Public oFighter As Fighter
    '自機消滅
    Public oSelfExplode As Explode
    'ボム
    Public oBomb As BombEffect
    'ボス消滅
    Public oBossExplode As BossExplode
    '自機ショット
    Public oShot(SHOTS_MAX) As Shot
    '敵ポッパー
    Public oPoper(POPERS_MAX) As EnemyPoper
    '敵機
    Public oEnemy(ENEMIES_MAX) As Enemy
    '敵ショーター
    Public oShooter(SHOOTERS_MAX) As Shooter
    '敵弾
    Public oBallet(BALLETS_MAX) As Ballet
    'アイテム
    Public oItem(ITEMS_MAX) As Item
    '爆発
    Public oExplode(EXPLODES_MAX) As Explode

    '・オブジェクトパラメータ
    '自機ショットスピード
    Public aShotSpeed(2) As Double
    '敵弾スピード
    Public aBalletSpeed(2) As Double

    '・ステージ情報
    Public aMoveTime() As Integer = {50, 40, 60, 60, 50, 50}
    ''' <summary>
    ''' All four stage tables have six entries, so any index into them must be 0 through 5.
    ''' </summary>
    Public aWaitTime() As Integer = {100, 120, 0, 0, 0, 120}
    Public aAttackTime() As Integer = {70, 70, 55, 55, 50, 50}
    Public aBossWidth() As Integer = {0, 170, 270, 280, 240, 36}

    'ステージ
    Public vStage As Integer

    '・スコア関係
    'スコア
    Public vScore As Long
    'ハイスコア
    Public vHiscore As Long
    'ゲージエントリー
    Public vBossEntry As Integer
    'ボスID
    Public vBossID As Integer
    '撃沈数
    Public vEnemyEntry As Integer
    '次ボスヒット数加算用データ
    Public vEnemyHitDown As Integer

    '・制御データ
    'スコア倍率
    Public vScoreRate As Integer
    'スコア動的変動用カウンタ
    Public vScoreCnt As Integer
    Public vLostCnt As Integer
    'スクロール開始位置
    Public vScroll As Integer
    'クリア&オーバー用カウンタ
    Public vTimeCnt As Integer
    'フェードアウトカウンタ
    Public vFadeOut As Integer
    'フェードアウト種別
    Public vFadeFlag As Integer
    '連射カウンタ
    Public vFpsWait As Integer
    Public vLoop As Integer
    Public vDiffRapid As Integer
    '音声フェードインフラグ
    Public vSoundFadeFlag As Integer
    Public vSoundFade As Double

    '・設定ソフト用データ
    Public stConfig As Config

    ''' <summary>
    ''' A Structure is a value type, so copying stConfig into a local gives a separate copy. Changes
    ''' made to that copy must be written back to stConfig.
    ''' </summary>
    Public Structure Config
        ''' <summary>
        ''' The structure has no constructor, so a new Config, or stConfig before anything is
        ''' assigned, has all six fields at 0.
        ''' </summary>
        Public Windowed As Integer
        Public Atari As Integer
        Public ShotButton As Integer
        Public LaserButton As Integer
        Public BombButton As Integer
        Public AutoBomb As Integer
    End Structure

End Module
