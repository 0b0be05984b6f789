''' <summary>
''' Dialog that edits the shared stConfig settings: two on/off flags and which of eight buttons
''' fires shot, laser and bomb. Load must run SetButtonInfo first, because SetComboInfo and SetItem
''' read its arrays to fill the combos and select the stored buttons. OK copies the controls back
''' into stConfig and then calls WriteIni, while Cancel closes without touching stConfig.
''' </summary>
Public Class frmConfig
    ''' <summary>
    ''' Only indices 0 to 7 are filled, and each label pairs with the value at the same index of
    ''' aButtonValue.
    ''' </summary>
    Private sButtonText(8) As String
    Private aButtonValue(8) As Integer
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        SetConfig()
        WriteIni()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub frmConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetButtonInfo()
        SetComboInfo()
        SetItem()
    End Sub
    Public Sub SetButtonInfo()
        sButtonText(0) = "ボタン1/Zキー"
        sButtonText(1) = "ボタン2/Xキー"
        sButtonText(2) = "ボタン3/Cキー"
        sButtonText(3) = "ボタン4/Aキー"
        sButtonText(4) = "ボタン5/Sキー"
        sButtonText(5) = "ボタン6/Dキー"
        sButtonText(6) = "ボタン7/Qキー"
        sButtonText(7) = "ボタン8/Wキー"

        ' Each value is a distinct single bit, 16 shifted left by the index, so index 2 gives 64.
        aButtonValue(0) = 16
        aButtonValue(1) = 32
        aButtonValue(2) = 64
        aButtonValue(3) = 128
        aButtonValue(4) = 256
        aButtonValue(5) = 512
        aButtonValue(6) = 1024
        aButtonValue(7) = 2048
    End Sub
    Public Sub SetComboInfo()
        Dim i As Integer
        With Me
            .cboShot.Items.Clear()
            .cboLaser.Items.Clear()
            .cboBomb.Items.Clear()
            For i = 0 To 7
                .cboShot.Items.Add(sButtonText(i))
                .cboLaser.Items.Add(sButtonText(i))
                .cboBomb.Items.Add(sButtonText(i))
            Next

        End With
    End Sub
    Public Sub SetItem()
        With stConfig
            ' Only exactly 1 checks the box, so any other stored value shows unchecked.
            If .Atari = 1 Then
                Me.chkAtari.Checked = True
            Else
                Me.chkAtari.Checked = False
            End If
            If .AutoBomb = 1 Then
                Me.chkAutoBomb.Checked = True
            Else
                Me.chkAutoBomb.Checked = False
            End If

            ' An unknown stored button gives -1, which leaves the combo with no selection.
            Me.cboShot.SelectedIndex = ButtonToIndex(.ShotButton)
            Me.cboLaser.SelectedIndex = ButtonToIndex(.LaserButton)
            Me.cboBomb.SelectedIndex = ButtonToIndex(.BombButton)
        End With
    End Sub
    Public Sub SetConfig()
        With stConfig
            If Me.chkAtari.Checked Then
                .Atari = 1
            Else
                .Atari = 0
            End If
            If Me.chkAutoBomb.Checked Then
                .AutoBomb = 1
            Else
                .AutoBomb = 0
            End If
            ' An empty combo is skipped, so its stored button value stays as it was.
            If Me.cboShot.SelectedIndex >= 0 Then .ShotButton = aButtonValue(Me.cboShot.SelectedIndex)
            If Me.cboLaser.SelectedIndex >= 0 Then .LaserButton = aButtonValue(Me.cboLaser.SelectedIndex)
            If Me.cboBomb.SelectedIndex >= 0 Then .BombButton = aButtonValue(Me.cboBomb.SelectedIndex)
        End With
    End Sub
    Public Function ButtonToIndex(ByVal pButton As Integer)
        Dim i As Integer
        ' Reverse lookup of aButtonValue: 256 gives 4, and -1 means no match.
        ButtonToIndex = -1
        For i = 0 To 7
            If pButton = aButtonValue(i) Then
                ButtonToIndex = i
                Exit For
            End If
        Next
    End Function
End Class
