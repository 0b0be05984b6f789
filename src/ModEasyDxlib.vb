''' <summary>
''' Gives short E-named wrappers around DxLib calls for window setup, drawing, input, sound and
''' timing. Most pass their arguments straight through and return DxLib's result. DTRUE and DFALSE
''' are the 1 and 0 flag values the rest of the game compares against and passes in. Beyond the
''' plain wrappers, EStick2 turns a key code into a test of one joypad-state bit, Rand forwards to
''' GetRand, and Radian converts whole degrees to radians.
''' </summary>
Module modEasyDxlib 'easydxlibモジュールのみコピー。関数名、定数名は元のまま

    ''' <summary>
    ''' 基本定数の設定
    ''' </summary>
    Public Const DTRUE = 1
    ''' <summary>
    ''' Besides serving as a return flag, DFALSE is passed as the last argument of EDraw calls,
    ''' which DrawGraph takes as its transparency flag.
    ''' </summary>
    Public Const DFALSE = 0

    ''' <summary>
    ''' SetMainWindowTextのラッパ関数
    ''' </summary>
    Public Function ESetTitle(inTitle As String) As Integer
        Return DxLibDLL.DX.SetMainWindowText(inTitle)
    End Function

    ''' <summary>
    ''' ChangeWindowModeのラッパ関数
    ''' </summary>
    Public Function ESetMode(inMode As Integer) As Integer
        Return DxLibDLL.DX.ChangeWindowMode(inMode)
    End Function

    Public Function EInit() As Integer
        Return DxLibDLL.DX.DxLib_Init()
    End Function

    ''' <summary>
    ''' DxLib_Endのラッパ関数
    ''' </summary>
    Public Function EEnd() As Integer
        Return DxLibDLL.DX.DxLib_End()
    End Function

    ''' <summary>
    ''' ProcessMessageのラッパ関数
    ''' </summary>
    Public Function EProcMsg() As Integer
        Return DxLibDLL.DX.ProcessMessage()
    End Function

    ''' <summary>
    ''' LoadGraphのラッパ関数
    ''' </summary>
    Public Function ELoad(inFile As String) As Integer
        ' Returns the DxLib graphic handle, which callers keep in global slots and pass to the
        ' draw wrappers.
        Return DxLibDLL.DX.LoadGraph(inFile)
    End Function

    ''' <summary>
    ''' ClearDrawScreenのラッパ関数
    ''' </summary>
    Public Function EClear() As Integer
        Return DxLibDLL.DX.ClearDrawScreen()
    End Function

    ''' <summary>
    ''' DrawGraphのラッパ関数
    ''' </summary>
    Public Function EDraw(inX As Integer, inY As Integer, inHnd As Integer, inTrans As Integer) As Integer
        ' inTrans goes to DrawGraph as its transparency flag.
        Return DxLibDLL.DX.DrawGraph(inX, inY, inHnd, inTrans)
    End Function

    ''' <summary>
    ''' DrawExtendGraphのラッパ関数
    ''' </summary>
    Public Function EDrawEx(inX1 As Integer, inY1 As Integer, inX2 As Integer, inY2 As Integer, inHnd As Integer, inTrans As Integer) As Integer
        Return DxLibDLL.DX.DrawExtendGraph(inX1, inY1, inX2, inY2, inHnd, inTrans)
    End Function

    ''' <summary>
    ''' DrawRotaGraphのラッパ関数
    ''' </summary>
    Public Function EDrawRo(inX As Integer, inY As Integer, inExtRate As Double, inAngle As Double, inHnd As Integer, inTrans As Integer, inTurnFlag As Integer) As Integer
        ' inExtRate scales the image, with 1.0 keeping its size; inAngle is in radians, so degree
        ' values need Radian first.
        Return DxLibDLL.DX.DrawRotaGraph(inX, inY, inExtRate, inAngle, inHnd, inTrans, inTurnFlag)
    End Function

    ''' <summary>
    ''' DrawRectGraphのラッパ関数
    ''' </summary>
    Public Function EDrawRe(inX As Integer, inY As Integer, inStartX As Integer, inStartY As Integer, inW As Integer, inH As Integer, inHnd As Integer, inTrans As Integer, inTurnFlag As Integer) As Integer
        Return DxLibDLL.DX.DrawRectGraph(inX, inY, inStartX, inStartY, inW, inH, inHnd, inTrans, inTurnFlag)
    End Function

    ''' <summary>
    ''' GetColorのラッパ関数
    ''' </summary>
    Public Function GetC(pRed As Object, pGreen As Object, pBlue As Object) As Long
        ' The components are taken as Object, so they are converted when passed on to GetColor.
        Return DxLibDLL.DX.GetColor(pRed, pGreen, pBlue)
    End Function

    ''' <summary>
    ''' ScreenFlipのラッパ関数
    ''' </summary>
    Public Function EFlip() As Integer
        Return DxLibDLL.DX.ScreenFlip()
    End Function

    ''' <summary>
    ''' CheckHitKeyのラッパ関数
    ''' </summary>
    Public Function EInKey(inKey As Integer) As Integer
        Return DxLibDLL.DX.CheckHitKey(inKey)
    End Function

    ''' <summary>
    ''' GetJoypadInputStateのラッパ関数
    ''' </summary>
    Public Function EStick1(inType As Integer) As Integer
        ' Returns a bit mask of the current input; callers test single bits with And.
        Return DxLibDLL.DX.GetJoypadInputState(inType)
    End Function

    ''' <summary>
    ''' GetJoypadInputStateの機能拡張
    ''' </summary>
    Public Function EStick2(inType As Integer, inKey As Integer) As Integer
        Dim tKey As Integer

        ' Reads the state once. Each Case below accepts two alternative codes and tests a single
        ' bit of tKey; for example, inKey &H8 or &HC8 both test bit &H8. A code not listed returns
        ' DFALSE without testing any bit.
        tKey = EStick1(inType)

        Select Case inKey

            Case &H8, &HC8 '左
                If (tKey And &H8) = 0 Then
                    EStick2 = DFALSE
                Else
                    EStick2 = DTRUE
                End If

            Case &H1, &HD0 '下
                If (tKey And &H1) = 0 Then
                    EStick2 = DFALSE
                Else
                    EStick2 = DTRUE
                End If

            Case &H2, &HCB '上
                If (tKey And &H2) = 0 Then
                    EStick2 = DFALSE
                Else
                    EStick2 = DTRUE
                End If

            Case &H4, &HCD '右
                If (tKey And &H4) = 0 Then
                    EStick2 = DFALSE
                Else
                    EStick2 = DTRUE
                End If

            Case &H10, &H2C 'ｚ
                If (tKey And &H10) = 0 Then
                    EStick2 = DFALSE
                Else
                    EStick2 = DTRUE
                End If

            Case &H20, &H2D 'x
                If (tKey And &H20) = 0 Then
                    EStick2 = DFALSE
                Else
                    EStick2 = DTRUE
                End If

            Case &H2E, &H40 'c
                ' Either &H2E or &H40 tests bit &H40 here.
                If (tKey And &H40) = 0 Then
                    EStick2 = DFALSE
                Else
                    EStick2 = DTRUE
                End If

            Case &H39, &H2000 '半角全角
                If (tKey And &H2000) = 0 Then
                    EStick2 = DFALSE
                Else
                    EStick2 = DTRUE
                End If

            Case Else
                EStick2 = DFALSE
        End Select

    End Function

    ''' <summary>
    ''' WaitTimerのラッパ関数
    ''' </summary>
    Public Function EWait(inTime As Integer) As Integer
        ' Blocks the calling thread for inTime milliseconds.
        Return DxLibDLL.DX.WaitTimer(inTime)
    End Function

    ''' <summary>
    ''' DrawStringのラッパ関数
    ''' </summary>
    Public Function EWrite(inX As Integer, inY As Integer, inText As String, inColor As Long) As Integer
        Return DxLibDLL.DX.DrawString(inX, inY, inText, inColor)
    End Function


    ''' <summary>
    ''' LoadSoundMemのラッパ関数
    ''' </summary>
    Public Function EMLoad(inFile As String) As Integer
        ' Loads the whole file into a sound handle; BGM and sound effects both use it.
        Return DxLibDLL.DX.LoadSoundMem(inFile)
    End Function

    ''' <summary>
    ''' PlaySoundMemのラッパ関数
    ''' </summary>
    Public Function EMPlay(inHnd As Integer, inPlayType As Integer) As Integer
        ' With DX_PLAYTYPE_LOOP the sound repeats until EMStop is called on the same handle.
        Return DxLibDLL.DX.PlaySoundMem(inHnd, inPlayType)
    End Function

    ''' <summary>
    ''' StopSoundMemのラッパ関数
    ''' </summary>
    Public Function EMStop(inHnd As Integer) As Integer
        Return DxLibDLL.DX.StopSoundMem(inHnd)
    End Function

    ''' <summary>
    ''' 乱数を返す
    ''' </summary>
    Public Function Rand(pVal As Integer) As Integer
        Rand = DxLibDLL.DX.GetRand(pVal)
    End Function

    ''' <summary>
    ''' DegreeをRadianに変換
    ''' </summary>
    Public Function Radian(inAngle As Integer) As Double
        ' Multiplies by a fixed factor close to pi / 180, so 90 gives about 1.5708. Only whole
        ' degrees can be passed in.
        Radian = 0.01745316666666667 * inAngle
    End Function

End Module
