Module ExplodeModule
    Public Sub DrawExplode()
        For i = 0 To 499
            If oExplode(i) IsNot Nothing Then
                oExplode(i).DrawExplode()
                If oExplode(i).beErase = 1 Then oExplode(i) = Nothing
            End If
        Next i

        ' When the player explosion ends, fade mode is set to 2. When the boss explosion ends,
        ' fade mode is set to 1 unless the game-over fade has begun. Both start the fade at 255.
        If oSelfExplode IsNot Nothing Then
            oSelfExplode.DrawExplode()
            If oSelfExplode.beErase = 1 Then
                oSelfExplode = Nothing
                vFadeFlag = FADE_OVER : vFadeOut = 255
            End If
        End If

        If oBossExplode IsNot Nothing Then
            oBossExplode.Bomb()
            If oBossExplode.beErase = 1 Then
                oBossExplode = Nothing
                If vFadeFlag = 0 Then vFadeFlag = FADE_CLEAR : vFadeOut = 255
            End If
        End If

    End Sub
End Module
