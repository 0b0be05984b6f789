''' <summary>
''' Drives pickups each frame. Nothing runs while vBossEntry is 1 or once vTimeCnt passes 6600.
''' Otherwise a bomb drops at counts 2300 and 4600 and a shield at 3300, placed at X 210 plus
''' Rand(220) and Y 0. Every live item then moves down 2, is freed when Out is 1, and the rest are
''' drawn.
''' </summary>
Module ItemModule
    Public Sub ItemMain()
        If vBossEntry = 1 Then Exit Sub
        If vTimeCnt > 6600 Then Exit Sub
        If vTimeCnt = 2300 Or vTimeCnt = 4600 Then
            ItemDrop(ITEM_BOMB)
        End If
        If vTimeCnt = 3300 Then
            ItemDrop(ITEM_SHIELD)
        End If
        ItemMove()
        ItemDraw()
    End Sub
    Public Sub ItemDrop(pItem As Integer)
        Dim fID As Integer
        Dim fX As Double
        fID = GetItemID()
        fX = 210 + (Rand(220))
        If fID <> -1 Then
            oItem(fID) = New Item(pItem, fX, 0)
        End If
    End Sub
    Public Sub ItemMove()
        For I = 0 To 49
            If oItem(I) IsNot Nothing Then
                oItem(I).Move(0, 2)
                If oItem(I).Out = 1 Then
                    oItem(I) = Nothing
                End If
            End If
        Next
    End Sub
    Public Sub ItemDraw()
        For I = 0 To 49
            If oItem(I) IsNot Nothing Then
                oItem(I).Draw()
            End If
        Next
    End Sub
End Module
