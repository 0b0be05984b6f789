' Wraps a DxLib graphic handle as a sprite with a fractional position, which it draws at a rounded
' pixel position and moves by per-call deltas checked against the SCREEN_ rectangle. Setting
' Handle also reads the graphic's size, which the right and bottom checks need, so set Handle
' before calling Move. Out is only ever set to 1 here and is never reset.
Imports DxLibDLL

Public Class Sprite
    '内部データ
    Dim fHandle As Integer
    Dim fX As Double
    Dim fY As Double
    Dim fW As Double
    Dim fH As Double
    Dim fHosei As Integer
    Dim fOut As Integer

    '描画
    Sub Draw()
        ' CInt rounds halves to even, so an X of 2.5 draws at 2 and 3.5 draws at 4.
        DX.DrawGraph(CInt(fX), CInt(fY), fHandle, DX.TRUE)
    End Sub

    '移動
    Sub Move(ByVal pVX As Double, ByVal pVY As Double)
        fX += pVX
        fY += pVY

        If fX < SCREEN_X Then
            If fHosei = 1 Then
                fX = SCREEN_X
            Else
                fOut = 1
            End If
        End If

        If fX + fW > SCREEN_X + SCREEN_W Then
            fOut = 1
            If fHosei = 1 Then
                ' If SCREEN_X were 0 and SCREEN_W 640, a 32-wide sprite would stop at X 608.
                fX = SCREEN_X + SCREEN_W - fW
            End If
        End If

        If fY < SCREEN_Y Then
            fOut = 1
            If fHosei = 1 Then
                fY = SCREEN_Y
            End If
        End If

        If fY + fH > SCREEN_Y + SCREEN_H Then
            fOut = 1
            If fHosei = 1 Then
                fY = SCREEN_Y + SCREEN_H - fH
            End If
        End If

    End Sub

    'プロパティ
    Public Property Handle
        Get
            Return fHandle
        End Get
        Set(ByVal value)
            fHandle = value

            ' Stores the graphic's size in fW and fH for Move's right and bottom checks.
            DX.GetGraphSize(fHandle, fW, fH)
        End Set
    End Property
    Public Property X
        Get
            Return fX
        End Get
        Set(ByVal value)
            fX = value
        End Set
    End Property
    Public Property Y
        Get
            Return fY
        End Get
        Set(ByVal value)
            fY = value
        End Set
    End Property
    Public ReadOnly Property Width
        Get
            Return fW
        End Get
    End Property
    Public ReadOnly Property Height
        Get
            Return fH
        End Get
    End Property
    ''' <summary>
    ''' Only the value 1 makes Move clamp the sprite back inside the screen.
    ''' </summary>
    Public Property Revise
        Get
            Return fHosei
        End Get
        Set(ByVal value)
            fHosei = value
        End Set
    End Property
    Public ReadOnly Property Out
        Get
            Return fOut
        End Get
    End Property

End Class
