<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.chkAtari = New System.Windows.Forms.CheckBox()
        Me.chkAutoBomb = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cboShot = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboLaser = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboBomb = New System.Windows.Forms.ComboBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkAtari
        '
        Me.chkAtari.AutoSize = True
        Me.chkAtari.Location = New System.Drawing.Point(23, 38)
        Me.chkAtari.Name = "chkAtari"
        Me.chkAtari.Size = New System.Drawing.Size(110, 16)
        Me.chkAtari.TabIndex = 0
        Me.chkAtari.Text = "当たり判定を表示"
        Me.chkAtari.UseVisualStyleBackColor = True
        '
        'chkAutoBomb
        '
        Me.chkAutoBomb.AutoSize = True
        Me.chkAutoBomb.Location = New System.Drawing.Point(23, 99)
        Me.chkAutoBomb.Name = "chkAutoBomb"
        Me.chkAutoBomb.Size = New System.Drawing.Size(71, 16)
        Me.chkAutoBomb.TabIndex = 1
        Me.chkAutoBomb.Text = "オートボム"
        Me.chkAutoBomb.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cboBomb)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.cboLaser)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.cboShot)
        Me.GroupBox1.Location = New System.Drawing.Point(161, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(169, 184)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        '
        'cboShot
        '
        Me.cboShot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboShot.FormattingEnabled = True
        Me.cboShot.Location = New System.Drawing.Point(18, 37)
        Me.cboShot.Name = "cboShot"
        Me.cboShot.Size = New System.Drawing.Size(121, 20)
        Me.cboShot.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "ショット"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "レーザー"
        '
        'cboLaser
        '
        Me.cboLaser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLaser.FormattingEnabled = True
        Me.cboLaser.Location = New System.Drawing.Point(18, 92)
        Me.cboLaser.Name = "cboLaser"
        Me.cboLaser.Size = New System.Drawing.Size(121, 20)
        Me.cboLaser.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(25, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "ボム"
        '
        'cboBomb
        '
        Me.cboBomb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBomb.FormattingEnabled = True
        Me.cboBomb.Location = New System.Drawing.Point(18, 150)
        Me.cboBomb.Name = "cboBomb"
        Me.cboBomb.Size = New System.Drawing.Size(121, 20)
        Me.cboBomb.TabIndex = 4
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(161, 240)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(255, 240)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 275)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkAutoBomb)
        Me.Controls.Add(Me.chkAtari)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfig"
        Me.Text = "コンフィグ"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkAtari As CheckBox
    Friend WithEvents chkAutoBomb As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cboBomb As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cboLaser As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cboShot As ComboBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
End Class
