''' <summary>
''' An enemy bullet. pType indexes hBallet (0 normal, 1 fast, 2 laser); the velocity and the angle
''' in radians are given by the enemy that fires it.
''' </summary>
Public Class Ballet
    Inherits Sprite

    Private fBalletType As Integer
    Private fVX As Double
    Private fVY As Double
    Private fAngle As Double

    Public Sub New(pType As Integer, pX As Double, pY As Double, pVX As Double, pVY As Double, pAngle As Double)
        ' The image handle is looked up in hBallet by pType, so pType must be a valid index into
        ' that table.
        Me.Handle = hBallet(pType)
        fBalletType = pType
        Me.X = pX
        Me.Y = pY
        fVX = pVX
        fVY = pVY
        fAngle = pAngle
        Me.Revise = 0
    End Sub

    Public Sub BalletMove()
        ' The velocity is fixed when the bullet is made, so every call applies the same step and
        ' the bullet flies straight.
        Me.Move(fVX, fVY)
    End Sub

    Public ReadOnly Property BalletType
        Get
            Return fBalletType
        End Get
    End Property

    Public ReadOnly Property Angle
        Get
            Return fAngle
        End Get
    End Property

    Public ReadOnly Property Speed
        Get
            ' Speed is the length of the velocity vector, so a bullet moving (3, 4) gives 5. Angle
            ' is stored as given and not derived from the velocity, so the two can disagree.
            Return Math.Sqrt(fVX * fVX + fVY * fVY)
        End Get
    End Property
End Class

Module BalletModule
    ''' <summary>
    ''' Bullets move before they are drawn, so a bullet that leaves the field in this frame is not
    ''' drawn.
    ''' </summary>
    Sub BalletMain()
        MoveBallet()
        DrawBallet()
    End Sub

    '***************************************************
    '   敵弾の移動処理
    '
    Public Sub MoveBallet()
        Dim i As Integer

        For i = 0 To 499
            If oBallet(i) IsNot Nothing Then
                oBallet(i).BalletMove()
                ' A bullet that reports Out as 1 after its move loses its slot at once, before the
                ' drawing pass.
                If oBallet(i).Out = 1 Then
                    oBallet(i) = Nothing
                End If
            End If
        Next i
    End Sub

    '***************************************************
    '   敵弾の描画
    '
    Public Sub DrawBallet()
        Dim i As Integer

        For i = 0 To 499
            If oBallet(i) IsNot Nothing Then
                oBallet(i).Draw()
            End If
        Next i
    End Sub
End Module
