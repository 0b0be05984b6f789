''' <summary>
''' Finds free slots in fixed-size object pools and turns angles into velocity components. Each
''' Get...ID function returns the first index from 0 whose entry is Nothing, or -1 when every
''' scanned slot is taken, which callers must check before storing. ShotAtan2 gives radians for
''' AngleToVX2 and AngleToVY2, while AngleToVX and AngleToVY pass a rounded angle through Radian.
''' </summary>
Module FunctionsModule
    Public Function GetShotID()
        Dim pID As Integer
        GetShotID = -1
        For pID = 0 To 499
            If oShot(pID) Is Nothing Then
                GetShotID = pID
                Exit For
            End If
        Next
    End Function
    Public Function GetPoperID()
        Dim pID As Integer
        GetPoperID = -1
        For pID = 0 To 249
            If oPoper(pID) Is Nothing Then
                GetPoperID = pID
                Exit For
            End If
        Next
    End Function
    Public Function GetEnemyID()
        Dim pID As Integer
        GetEnemyID = -1
        For pID = 0 To 499
            If oEnemy(pID) Is Nothing Then
                GetEnemyID = pID
                Exit For
            End If
        Next
    End Function
    Public Function GetShooterID()
        Dim pID As Integer
        GetShooterID = -1
        For pID = 0 To 499
            If oShooter(pID) Is Nothing Then
                GetShooterID = pID
                Exit For
            End If
        Next
    End Function
    Public Function GetBalletID()
        Dim pID As Integer
        GetBalletID = -1
        For pID = 0 To 499
            If oBallet(pID) Is Nothing Then
                GetBalletID = pID
                Exit For
            End If
        Next
    End Function
    Public Function GetItemID()
        Dim pID As Integer
        GetItemID = -1
        ' Only indices 0 to 49 are scanned for items.
        For pID = 0 To 49
            If oItem(pID) Is Nothing Then
                GetItemID = pID
                Exit For
            End If
        Next
    End Function
    Public Function GetExplodeID()
        Dim pID As Integer
        GetExplodeID = -1
        For pID = 0 To 499
            If oExplode(pID) Is Nothing Then
                GetExplodeID = pID
                Exit For
            End If
        Next
    End Function
    Public Function ShotAtan2(ByVal pX As Double, ByVal pY As Double) As Double
        ' Points from (pX, pY) toward the centre of oFighter, with dy first and dx second; a
        ' centre at (100, 100) and a point at (100, 50) give Atan2(50, 0) = π/2.
        ShotAtan2 = Math.Atan2(oFighter.Y + oFighter.Height / 2 - pY, oFighter.X + oFighter.Width / 2 - pX)
    End Function
    Public Function AngleToVX(ByVal pAngle As Double, ByVal pSpeed As Double) As Double
        Dim pRadian As Double

        ' CInt rounds halves to the even integer, so 45.5 becomes 46 and 44.5 becomes 44 before
        ' Radian sees it.
        pRadian = Radian(CInt(pAngle))
        AngleToVX = pSpeed * Math.Cos(pRadian)
    End Function
    Public Function AngleToVX2(ByVal pAngle As Double, ByVal pSpeed As Double) As Double
        ' The angle goes straight to Math.Cos, so it must already be in radians, such as a
        ' ShotAtan2 result.
        AngleToVX2 = pSpeed * Math.Cos(pAngle)
    End Function
    Public Function AngleToVY(ByVal pAngle As Double, ByVal pSpeed As Double) As Double
        Dim pRadian As Double

        pRadian = Radian(CInt(pAngle))
        AngleToVY = pSpeed * Math.Sin(pRadian)
    End Function
    Public Function AngleToVY2(ByVal pAngle As Double, ByVal pSpeed As Double) As Double
        AngleToVY2 = pSpeed * Math.Sin(pAngle)
    End Function
    Public Function GetRang(ByVal pAng As Double) As Double
        ' With r = Rand(10000) this equals pAng * (2r/10000 - 1): r=0 gives -pAng, r=5000 gives 0,
        ' r=10000 gives pAng.
        GetRang = -pAng + pAng * 2 * Rand(10000) / 10000
    End Function
End Module
