''' <summary>
''' Loads and saves five stConfig fields (Atari, AutoBomb and the shot, laser and bomb buttons) in
''' Ouka.ini in the startup folder, under the Ouka section, through EasyIni. IniExists returns 1
''' when that file is present and 0 otherwise.
''' </summary>
Module IniFileModule
    Public Sub readIni()
        Dim fIniFile As String
        Dim fConf As EasyIni.EasyIni
        fIniFile = Application.StartupPath
        fIniFile = fIniFile & "\Ouka.ini"
        fConf = New EasyIni.EasyIni(fIniFile)
        fConf.INIAppName = "Ouka"
        With stConfig
            .Atari = fConf.EasyGetVal("ATARI")
            .AutoBomb = fConf.EasyGetVal("AUTOBOMB")
            .ShotButton = fConf.EasyGetVal("SHOT")
            .LaserButton = fConf.EasyGetVal("LASER")
            .BombButton = fConf.EasyGetVal("BOMB")
        End With
        fConf = Nothing
    End Sub
    Public Sub WriteIni()
        Dim fIniFile As String
        Dim fConf As EasyIni.EasyIni
        fIniFile = Application.StartupPath
        fIniFile = fIniFile & "\Ouka.ini"
        fConf = New EasyIni.EasyIni(fIniFile)
        fConf.INIAppName = "Ouka"
        With stConfig
            ' Writes the same five keys that readIni reads, so saved values load back into the
            ' same fields.
            fConf.EasySetVal("ATARI", .Atari)
            fConf.EasySetVal("AUTOBOMB", .AutoBomb)
            fConf.EasySetVal("SHOT", .ShotButton)
            fConf.EasySetVal("LASER", .LaserButton)
            fConf.EasySetVal("BOMB", .BombButton)
        End With
    End Sub
    Public Function IniExists() As Integer
        Dim fRE As Integer
        Dim fIniFile As String
        fIniFile = Application.StartupPath & "\Ouka.ini"
        If IO.File.Exists(fIniFile) Then
            'INIファイルはあります
            fRE = 1
        Else
            fRE = 0
        End If
        Return fRE
    End Function
End Module
