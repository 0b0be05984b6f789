''' <summary>
''' Shot is a Sprite fired by the player. Its image and speed come from hShot and aShotSpeed by
''' type, and New turns the angle into a fixed per-frame velocity once. ShotModule drives all shots
''' through the oShot slots: ShotMain first moves each live shot, freeing any whose Out is 1, then
''' draws the survivors. A shot that leaves the screen is therefore never drawn in that frame.
''' </summary>
Public Class Shot
    Inherits Sprite

    Private fShotType As Integer
    Private fVX As Double
    Private fVY As Double


    Public Sub New(pType As Integer, pAngle As Double, pX As Double, pY As Double)
        Me.Handle = hShot(pType)
        fShotType = pType
        Me.X = pX
        Me.Y = pY
        fVX = AngleToVX(pAngle, aShotSpeed(pType))
        fVY = AngleToVY(pAngle, aShotSpeed(pType))
        Me.Revise = 0
    End Sub

    Public Sub ShotMove()
        Me.Move(fVX, fVY)
    End Sub

    Public ReadOnly Property ShotType
        Get
            Return fShotType
        End Get
    End Property
End Class

Module ShotModule
    Sub ShotMain()
        MoveShot()
        DrawShot()
    End Sub

    '***************************************************
    '   弾の移動処理
    '
    Public Sub MoveShot()
        Dim i As Integer

        For i = 0 To 499

            If oShot(i) IsNot Nothing Then
                oShot(i).ShotMove()
                If oShot(i).Out = 1 Then
                    oShot(i) = Nothing
                End If
            End If
        Next i
    End Sub

    '***************************************************
    '   弾の描画
    '
    Public Sub DrawShot()
        Dim i As Integer

        For i = 0 To 499
            If oShot(i) IsNot Nothing Then
                oShot(i).Draw()
            End If

        Next i
    End Sub
End Module
