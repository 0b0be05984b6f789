''' <summary>
''' A pickup sprite that keeps its type, uses that type as the index into hItem for its image
''' handle, and starts at the given position.
''' </summary>
Public Class Item
    Inherits Sprite
    'クラス変数
    Private fItemType As Integer
    Public Sub New(pType As Integer, pX As Double, pY As Double)
        fItemType = pType
        Handle = hItem(fItemType)
        X = pX
        Y = pY
    End Sub
    Public ReadOnly Property ItemType
        Get
            Return fItemType
        End Get
    End Property
End Class
