''' <summary>
''' Plays the hit sound when created, then draws one step per DrawExplode call: image 0 for steps
''' 0–2, image 1 for 3–7 and image 2 for 8–10. After eleven calls beErase becomes 1.
''' </summary>
Public Class Explode
    Inherits Sprite

    Dim fErase As Integer
    Dim vLevel As Integer

    Public Sub New(ByVal pX As Double, ByVal pY As Double)
        X = pX
        Y = pY
        vLevel = 0
        fErase = 0
        EMPlay(hsHit, 1)
    End Sub

    Public Sub DrawExplode()
        Dim vNo As Integer

        If vLevel >= 0 And vLevel <= 2 Then
            vNo = 0
        ElseIf vLevel >= 3 And vLevel <= 7 Then
            vNo = 1
        ElseIf vLevel >= 8 And vLevel <= 10 Then
            vNo = 2
        End If

        EDraw(X, Y, hExplode(vNo), DTRUE)
        vLevel += 1
        If vLevel > 10 Then fErase = 1
    End Sub

    Public ReadOnly Property beErase()
        Get
            Return fErase
        End Get
    End Property
End Class
