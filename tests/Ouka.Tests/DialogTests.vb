''' <summary>
''' Tests the startup form and the config dialog against the INI file at IniFile. The constructor
''' and Dispose both delete that file, so each test starts without it and leaves none behind for the
''' next. The tests expect loading Form1 to set the title and read stConfig from the file, and to
''' fall back to defaults when no file exists. They also expect frmConfig to show the stored buttons
''' in its combo boxes, to store and write the choices on OK, and to leave both stConfig and the
''' file as they were on Cancel.
''' </summary>
Public Class DialogTests
    Implements IDisposable

    Public Sub New()
        IO.File.Delete(IniFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.Delete(IniFile)
    End Sub

    Private Sub LoadStartupDialog()
        ' The form is disposed right after Show, so only the work done while it loads is
        ' exercised.
        Using f As New Form1()
            f.Show()
        End Using
    End Sub

    <Fact>
    Public Sub StartupDialogTakesDefaultsWithoutIniAndTheFileWithIt()
        stConfig = New Config
        LoadStartupDialog()
        Assert.Equal("OUKA", sTitle)
        Assert.Equal(New Config With {.ShotButton = 16, .LaserButton = 32, .BombButton = 64}, stConfig)

        IO.File.WriteAllText(IniFile, "[Ouka]" & vbLf & "ATARI=1" & vbLf & "AUTOBOMB=1" & vbLf & "SHOT=128" & vbLf & "LASER=256" & vbLf & "BOMB=2048" & vbLf)
        LoadStartupDialog()
        Assert.Equal(New Config With {.Atari = 1, .AutoBomb = 1, .ShotButton = 128, .LaserButton = 256, .BombButton = 2048}, stConfig)
    End Sub

    <Fact>
    Public Sub ConfigOkStoresAndWritesTheChoicesAndCancelLeavesBoth()
        Dim vDefaults As New Config With {.ShotButton = 16, .LaserButton = 32, .BombButton = 64}
        stConfig = vDefaults
        Using f As New frmConfig()
            f.Show()
            Assert.Equal(0, f.cboShot.SelectedIndex)
            f.chkAutoBomb.Checked = True
            f.cboShot.SelectedIndex = 7
            f.btnCancel.PerformClick()
        End Using
        Assert.Equal(vDefaults, stConfig)
        Assert.False(IO.File.Exists(IniFile))

        Using f As New frmConfig()
            f.Show()
            f.chkAtari.Checked = True
            f.cboShot.SelectedIndex = 7
            f.cboLaser.SelectedIndex = 3
            f.cboBomb.SelectedIndex = 0
            f.btnOK.PerformClick()
        End Using
        ' These values record the mapping the dialog uses: index 7 gives 2048, index 3 gives 128
        ' and index 0 gives 16.
        Dim vChosen As New Config With {.Atari = 1, .ShotButton = 2048, .LaserButton = 128, .BombButton = 16}
        Assert.Equal(vChosen, stConfig)
        stConfig = New Config
        ' readIni rebuilds stConfig from the file alone, so the match shows that OK wrote the
        ' choices as well as storing them.
        readIni()
        Assert.Equal(vChosen, stConfig)

        ' A stored button that is none of the eight shows no choice, and OK keeps it.
        stConfig.ShotButton = 48
        Using f As New frmConfig()
            f.Show()
            f.btnOK.PerformClick()
        End Using
        Assert.Equal(48, stConfig.ShotButton)
    End Sub

    <Fact>
    Public Sub ButtonToIndexFindsTheListedButtonsOnly()
        Using f As New frmConfig()
            f.SetButtonInfo()
            Assert.Equal(0, f.ButtonToIndex(16))
            Assert.Equal(7, f.ButtonToIndex(2048))
            Assert.Equal(-1, f.ButtonToIndex(48))
        End Using
    End Sub
End Class
