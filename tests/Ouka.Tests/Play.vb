' The game's state is global, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' From the test output folder, where the art is, starts a stage as MainModule does after the title (ImageLoad once, GameInit, StageInit) and
''' runs its frames through GameMain, with the DX Library stand-in as the host.
''' </summary>
Module Play
    Private vLoaded As Boolean

    Public ReadOnly IniFile As String = Application.StartupPath & "\Ouka.ini"

    Sub NewStage()
        If Not vLoaded Then
            ImageLoad()
            vLoaded = True
        End If
        stConfig = New Config With {.ShotButton = 16, .LaserButton = 32, .BombButton = 64}
        GameInit()
        StageInit()
        oBomb = Nothing
    End Sub

    Sub Frames(pCount As Integer)
        For i = 1 To pCount
            GameMain()
        Next
    End Sub

    ''' <summary>A bullet standing still on the fighter's centre.</summary>
    Sub BulletOnFighter()
        oBallet(0) = New Ballet(BALLET_NORMAL, oFighter.X + 8, oFighter.Y + 8, 0, 0, 0)
    End Sub
End Module
