<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTempFolderCleaner
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTempFolderCleaner))
        Me.CmdStartDel = New System.Windows.Forms.Button()
        Me.CmdOpenTempFolder = New System.Windows.Forms.Button()
        Me.CmdOpenLog = New System.Windows.Forms.Button()
        Me.CmdReg = New System.Windows.Forms.Button()
        Me.CmbNum = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.objToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdEnd = New System.Windows.Forms.Button()
        Me.objTimer = New System.Windows.Forms.Timer(Me.components)
        Me.CmdStop = New System.Windows.Forms.Button()
        Me.lblPathTempSystem = New System.Windows.Forms.Label()
        Me.ChkDelSystempTempPath = New System.Windows.Forms.CheckBox()
        Me.ChkDelDustBox = New System.Windows.Forms.CheckBox()
        Me.ChkInternetChache = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'CmdStartDel
        '
        Me.CmdStartDel.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmdStartDel.ForeColor = System.Drawing.Color.Red
        Me.CmdStartDel.Image = CType(resources.GetObject("CmdStartDel.Image"), System.Drawing.Image)
        Me.CmdStartDel.Location = New System.Drawing.Point(14, 2)
        Me.CmdStartDel.Name = "CmdStartDel"
        Me.CmdStartDel.Size = New System.Drawing.Size(241, 46)
        Me.CmdStartDel.TabIndex = 0
        Me.CmdStartDel.TabStop = False
        Me.objToolTip.SetToolTip(Me.CmdStartDel, "Tempフォルダのファイルを削除します")
        Me.CmdStartDel.UseVisualStyleBackColor = True
        '
        'CmdOpenTempFolder
        '
        Me.CmdOpenTempFolder.Location = New System.Drawing.Point(14, 51)
        Me.CmdOpenTempFolder.Name = "CmdOpenTempFolder"
        Me.CmdOpenTempFolder.Size = New System.Drawing.Size(111, 24)
        Me.CmdOpenTempFolder.TabIndex = 8
        Me.CmdOpenTempFolder.TabStop = False
        Me.CmdOpenTempFolder.Text = "Tempフォルダを開く"
        Me.objToolTip.SetToolTip(Me.CmdOpenTempFolder, "Tempフォルダを開きます。")
        Me.CmdOpenTempFolder.UseVisualStyleBackColor = True
        '
        'CmdOpenLog
        '
        Me.CmdOpenLog.Location = New System.Drawing.Point(144, 51)
        Me.CmdOpenLog.Name = "CmdOpenLog"
        Me.CmdOpenLog.Size = New System.Drawing.Size(111, 24)
        Me.CmdOpenLog.TabIndex = 9
        Me.CmdOpenLog.TabStop = False
        Me.CmdOpenLog.Text = "ログファイルを開く"
        Me.objToolTip.SetToolTip(Me.CmdOpenLog, "削除ログを開きます")
        Me.CmdOpenLog.UseVisualStyleBackColor = True
        '
        'CmdReg
        '
        Me.CmdReg.Location = New System.Drawing.Point(14, 81)
        Me.CmdReg.Name = "CmdReg"
        Me.CmdReg.Size = New System.Drawing.Size(199, 24)
        Me.CmdReg.TabIndex = 10
        Me.CmdReg.TabStop = False
        Me.CmdReg.Text = "スタートアップ登録・自動実行の開始"
        Me.objToolTip.SetToolTip(Me.CmdReg, "コンピュータ起動時に自動実行します")
        Me.CmdReg.UseVisualStyleBackColor = True
        '
        'CmbNum
        '
        Me.CmbNum.FormattingEnabled = True
        Me.CmbNum.Location = New System.Drawing.Point(219, 85)
        Me.CmbNum.Name = "CmbNum"
        Me.CmbNum.Size = New System.Drawing.Size(36, 20)
        Me.CmbNum.TabIndex = 11
        Me.CmbNum.TabStop = False
        Me.objToolTip.SetToolTip(Me.CmbNum, "n秒後、自動実行します")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(258, 88)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "秒後開始"
        '
        'CmdEnd
        '
        Me.CmdEnd.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CmdEnd.ForeColor = System.Drawing.Color.Red
        Me.CmdEnd.Image = CType(resources.GetObject("CmdEnd.Image"), System.Drawing.Image)
        Me.CmdEnd.Location = New System.Drawing.Point(260, 2)
        Me.CmdEnd.Name = "CmdEnd"
        Me.CmdEnd.Size = New System.Drawing.Size(50, 46)
        Me.CmdEnd.TabIndex = 14
        Me.CmdEnd.TabStop = False
        Me.objToolTip.SetToolTip(Me.CmdEnd, "終了します...")
        Me.CmdEnd.UseVisualStyleBackColor = True
        '
        'objTimer
        '
        Me.objTimer.Interval = 1000
        '
        'CmdStop
        '
        Me.CmdStop.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.CmdStop.ForeColor = System.Drawing.Color.Blue
        Me.CmdStop.Location = New System.Drawing.Point(14, 180)
        Me.CmdStop.Name = "CmdStop"
        Me.CmdStop.Size = New System.Drawing.Size(243, 24)
        Me.CmdStop.TabIndex = 13
        Me.CmdStop.Text = "中止"
        Me.CmdStop.UseVisualStyleBackColor = False
        '
        'lblPathTempSystem
        '
        Me.lblPathTempSystem.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblPathTempSystem.ForeColor = System.Drawing.Color.White
        Me.lblPathTempSystem.Location = New System.Drawing.Point(12, 188)
        Me.lblPathTempSystem.Name = "lblPathTempSystem"
        Me.lblPathTempSystem.Size = New System.Drawing.Size(292, 20)
        Me.lblPathTempSystem.TabIndex = 15
        '
        'ChkDelSystempTempPath
        '
        Me.ChkDelSystempTempPath.AutoSize = True
        Me.ChkDelSystempTempPath.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChkDelSystempTempPath.Location = New System.Drawing.Point(17, 111)
        Me.ChkDelSystempTempPath.Name = "ChkDelSystempTempPath"
        Me.ChkDelSystempTempPath.Size = New System.Drawing.Size(303, 16)
        Me.ChkDelSystempTempPath.TabIndex = 16
        Me.ChkDelSystempTempPath.Text = "システム共通Tempフォルダも削除する(管理者権限が必要)"
        Me.ChkDelSystempTempPath.UseVisualStyleBackColor = True
        '
        'ChkDelDustBox
        '
        Me.ChkDelDustBox.AutoSize = True
        Me.ChkDelDustBox.ForeColor = System.Drawing.Color.Black
        Me.ChkDelDustBox.Location = New System.Drawing.Point(17, 133)
        Me.ChkDelDustBox.Name = "ChkDelDustBox"
        Me.ChkDelDustBox.Size = New System.Drawing.Size(105, 16)
        Me.ChkDelDustBox.TabIndex = 17
        Me.ChkDelDustBox.Text = "ごみ箱を空にする"
        Me.ChkDelDustBox.UseVisualStyleBackColor = True
        '
        'ChkInternetChache
        '
        Me.ChkInternetChache.AutoSize = True
        Me.ChkInternetChache.ForeColor = System.Drawing.Color.Black
        Me.ChkInternetChache.Location = New System.Drawing.Point(17, 155)
        Me.ChkInternetChache.Name = "ChkInternetChache"
        Me.ChkInternetChache.Size = New System.Drawing.Size(224, 16)
        Me.ChkInternetChache.TabIndex = 18
        Me.ChkInternetChache.Text = "インターネットキャッシュフォルダも削除にする"
        Me.ChkInternetChache.UseVisualStyleBackColor = True
        '
        'frmFileDel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(323, 180)
        Me.Controls.Add(Me.ChkInternetChache)
        Me.Controls.Add(Me.ChkDelDustBox)
        Me.Controls.Add(Me.ChkDelSystempTempPath)
        Me.Controls.Add(Me.lblPathTempSystem)
        Me.Controls.Add(Me.CmdEnd)
        Me.Controls.Add(Me.CmdStop)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CmbNum)
        Me.Controls.Add(Me.CmdReg)
        Me.Controls.Add(Me.CmdOpenLog)
        Me.Controls.Add(Me.CmdOpenTempFolder)
        Me.Controls.Add(Me.CmdStartDel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFileDel"
        Me.Text = "TempFolder Cleaner"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CmdStartDel As System.Windows.Forms.Button
    Friend WithEvents CmdOpenTempFolder As System.Windows.Forms.Button
    Friend WithEvents CmdOpenLog As System.Windows.Forms.Button
    Friend WithEvents CmdReg As System.Windows.Forms.Button
    Friend WithEvents CmbNum As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents objToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents objTimer As System.Windows.Forms.Timer
    Friend WithEvents CmdStop As System.Windows.Forms.Button
    Friend WithEvents CmdEnd As System.Windows.Forms.Button
    Friend WithEvents lblPathTempSystem As System.Windows.Forms.Label
    Friend WithEvents ChkDelSystempTempPath As System.Windows.Forms.CheckBox
    Friend WithEvents ChkDelDustBox As System.Windows.Forms.CheckBox
    Friend WithEvents ChkInternetChache As System.Windows.Forms.CheckBox

End Class
