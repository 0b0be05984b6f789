''' <summary>
''' Shooter fires enemy ballets from a fixed point according to its attack pattern. AttackMain
''' dispatches on fAIMType. For AIM_PLAYER, it computes the angle from its position with ShotAtan2,
''' takes the speed from aBalletSpeed(fType), places one BALLET_NORMAL in the free oBallet slot from
''' GetBalletID, and sets ShotEnd to 1. When GetBalletID returns -1, no ballet is made, yet ShotEnd
''' is still set.
''' </summary>
Public Class Shooter

    Private fX As Double 'x座標
    Private fY As Double 'y座標
    Private fType As Integer '種類
    Private fAIMType As Integer '攻撃パターン

    Private fAngle As Double '角度
    Private fAnglePts As Double

    Private fAtkCnt As Integer
    Private fShotEnd As Integer '弾全発射完了？
    Private fRapid As Integer '発射レート
    Private fCnt As Integer 'カウンター

    Public Sub New(pType As Integer, pAIMType As Integer, pX As Double, pY As Double)
        fType = pType
        fAIMType = pAIMType
        fX = pX
        fY = pY
        fAtkCnt = 0
        fShotEnd = 0
    End Sub


    ' 攻撃パターン入力
    Public Sub AttackMain()
        Select Case fAIMType
            Case AIM_PLAYER
                AttackMain_01()
                fShotEnd = 1
        End Select
    End Sub

    '自機狙い
    Public Sub AttackMain_01()
        Dim tVX As Double
        Dim tVY As Double
        Dim tNo As Integer

        fAngle = ShotAtan2(fX, fY)
        tVX = AngleToVX2(fAngle, aBalletSpeed(fType))
        tVY = AngleToVY2(fAngle, aBalletSpeed(fType))
        tNo = GetBalletID()
        If tNo <> -1 Then
            oBallet(tNo) = New Ballet(BALLET_NORMAL, fX, fY, tVX, tVY, fAngle)
        End If
    End Sub

    Public ReadOnly Property ShotEnd
        Get
            Return fShotEnd
        End Get
    End Property

End Class
