Namespace PrinoRix

Partial Class formMain
    Inherits System.Windows.Forms.Form

    ' ウインドウコントロール

    Private WithEvents btnLink As System.Windows.Forms.Button
    Private WithEvents grpV As System.Windows.Forms.GroupBox
    Private WithEvents btnGetInfo As System.Windows.Forms.Button
    Private WithEvents label7 As System.Windows.Forms.Label
    Private WithEvents cbVSel As System.Windows.Forms.ComboBox
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents txtVVal As System.Windows.Forms.TextBox
    Private WithEvents btnVSet As System.Windows.Forms.Button
    Private WithEvents btnVGet As System.Windows.Forms.Button
    Private WithEvents btnVList As System.Windows.Forms.Button
    Private WithEvents cbV As System.Windows.Forms.ComboBox
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents grpS6F11 As System.Windows.Forms.GroupBox
    Private WithEvents btnCEList As System.Windows.Forms.Button
    Private WithEvents btnS6F11 As System.Windows.Forms.Button
    Private WithEvents cbCE As System.Windows.Forms.ComboBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents btnALList As System.Windows.Forms.Button
    Private WithEvents grpS5F1 As System.Windows.Forms.GroupBox
    Private WithEvents btnS5F1 As System.Windows.Forms.Button
    Private WithEvents cbAL As System.Windows.Forms.ComboBox
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents cbSendMode As System.Windows.Forms.ComboBox
    Private WithEvents btnStop As System.Windows.Forms.Button
    Private WithEvents label8 As System.Windows.Forms.Label
    Private WithEvents lampComm As System.Windows.Forms.Panel
    Private WithEvents btnErase As System.Windows.Forms.Button
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents lampHSMS As System.Windows.Forms.Panel
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents btnStart As System.Windows.Forms.Button
    Private WithEvents grpState As System.Windows.Forms.GroupBox
    Private WithEvents txtLog As System.Windows.Forms.TextBox
    Private WithEvents timer_monitor As System.Windows.Forms.Timer

    Private components As System.ComponentModel.IContainer


    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formMain))
        Me.btnLink = New System.Windows.Forms.Button()
        Me.grpV = New System.Windows.Forms.GroupBox()
        Me.btnGetIntPtr = New System.Windows.Forms.Button()
        Me.btnGetVal = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnGetInfo = New System.Windows.Forms.Button()
        Me.label7 = New System.Windows.Forms.Label()
        Me.cbVSel = New System.Windows.Forms.ComboBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.txtVVal = New System.Windows.Forms.TextBox()
        Me.btnVSet = New System.Windows.Forms.Button()
        Me.btnVGet = New System.Windows.Forms.Button()
        Me.btnVList = New System.Windows.Forms.Button()
        Me.cbV = New System.Windows.Forms.ComboBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.grpS6F11 = New System.Windows.Forms.GroupBox()
        Me.btnCEList = New System.Windows.Forms.Button()
        Me.btnS6F11 = New System.Windows.Forms.Button()
        Me.cbCE = New System.Windows.Forms.ComboBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.btnALList = New System.Windows.Forms.Button()
        Me.grpS5F1 = New System.Windows.Forms.GroupBox()
        Me.btnS5F1 = New System.Windows.Forms.Button()
        Me.cbAL = New System.Windows.Forms.ComboBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.cbSendMode = New System.Windows.Forms.ComboBox()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.label8 = New System.Windows.Forms.Label()
        Me.lampComm = New System.Windows.Forms.Panel()
        Me.btnErase = New System.Windows.Forms.Button()
        Me.label2 = New System.Windows.Forms.Label()
        Me.lampHSMS = New System.Windows.Forms.Panel()
        Me.label1 = New System.Windows.Forms.Label()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.grpState = New System.Windows.Forms.GroupBox()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.timer_monitor = New System.Windows.Forms.Timer(Me.components)
        Me.ｂｔｎLogMon2 = New System.Windows.Forms.Button()
        Me.btnCancelEnable = New System.Windows.Forms.Button()
        Me.btnS1F1Option = New System.Windows.Forms.Button()
        Me.btnDisable = New System.Windows.Forms.Button()
        Me.btnEnable = New System.Windows.Forms.Button()
        Me.grpV.SuspendLayout()
        Me.grpS6F11.SuspendLayout()
        Me.grpS5F1.SuspendLayout()
        Me.grpState.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnLink
        '
        Me.btnLink.Location = New System.Drawing.Point(87, 65)
        Me.btnLink.Name = "btnLink"
        Me.btnLink.Size = New System.Drawing.Size(75, 23)
        Me.btnLink.TabIndex = 7
        Me.btnLink.Text = "ﾘﾝｸ情報"
        Me.btnLink.UseVisualStyleBackColor = True
        '
        'grpV
        '
        Me.grpV.Controls.Add(Me.btnGetIntPtr)
        Me.grpV.Controls.Add(Me.btnGetVal)
        Me.grpV.Controls.Add(Me.btnRefresh)
        Me.grpV.Controls.Add(Me.btnGetInfo)
        Me.grpV.Controls.Add(Me.label7)
        Me.grpV.Controls.Add(Me.cbVSel)
        Me.grpV.Controls.Add(Me.label6)
        Me.grpV.Controls.Add(Me.txtVVal)
        Me.grpV.Controls.Add(Me.btnVSet)
        Me.grpV.Controls.Add(Me.btnVGet)
        Me.grpV.Controls.Add(Me.btnVList)
        Me.grpV.Controls.Add(Me.cbV)
        Me.grpV.Controls.Add(Me.label3)
        Me.grpV.Location = New System.Drawing.Point(7, 107)
        Me.grpV.Name = "grpV"
        Me.grpV.Size = New System.Drawing.Size(459, 132)
        Me.grpV.TabIndex = 12
        Me.grpV.TabStop = False
        Me.grpV.Text = "変数値設定"
        '
        'btnGetIntPtr
        '
        Me.btnGetIntPtr.Location = New System.Drawing.Point(367, 97)
        Me.btnGetIntPtr.Name = "btnGetIntPtr"
        Me.btnGetIntPtr.Size = New System.Drawing.Size(75, 23)
        Me.btnGetIntPtr.TabIndex = 16
        Me.btnGetIntPtr.Text = "IntPtr取得"
        Me.btnGetIntPtr.UseVisualStyleBackColor = True
        '
        'btnGetVal
        '
        Me.btnGetVal.Location = New System.Drawing.Point(275, 97)
        Me.btnGetVal.Name = "btnGetVal"
        Me.btnGetVal.Size = New System.Drawing.Size(75, 23)
        Me.btnGetVal.TabIndex = 15
        Me.btnGetVal.Text = "値再取得"
        Me.btnGetVal.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(105, 97)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(73, 23)
        Me.btnRefresh.TabIndex = 14
        Me.btnRefresh.Text = "情報読直し"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnGetInfo
        '
        Me.btnGetInfo.Location = New System.Drawing.Point(105, 68)
        Me.btnGetInfo.Name = "btnGetInfo"
        Me.btnGetInfo.Size = New System.Drawing.Size(75, 23)
        Me.btnGetInfo.TabIndex = 10
        Me.btnGetInfo.Text = "ID情報取得"
        Me.btnGetInfo.UseVisualStyleBackColor = True
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(10, 23)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(37, 12)
        Me.label7.TabIndex = 9
        Me.label7.Text = "V選択"
        '
        'cbVSel
        '
        Me.cbVSel.FormattingEnabled = True
        Me.cbVSel.Items.AddRange(New Object() {"EC", "SV", "DVVAL", "V (all)"})
        Me.cbVSel.Location = New System.Drawing.Point(12, 38)
        Me.cbVSel.Name = "cbVSel"
        Me.cbVSel.Size = New System.Drawing.Size(54, 20)
        Me.cbVSel.TabIndex = 8
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(273, 23)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(41, 12)
        Me.label6.TabIndex = 7
        Me.label6.Text = "設定値"
        '
        'txtVVal
        '
        Me.txtVVal.Location = New System.Drawing.Point(274, 38)
        Me.txtVVal.Name = "txtVVal"
        Me.txtVVal.Size = New System.Drawing.Size(168, 19)
        Me.txtVVal.TabIndex = 5
        '
        'btnVSet
        '
        Me.btnVSet.Location = New System.Drawing.Point(367, 68)
        Me.btnVSet.Name = "btnVSet"
        Me.btnVSet.Size = New System.Drawing.Size(75, 23)
        Me.btnVSet.TabIndex = 4
        Me.btnVSet.Text = "値設定"
        Me.btnVSet.UseVisualStyleBackColor = True
        '
        'btnVGet
        '
        Me.btnVGet.Location = New System.Drawing.Point(274, 68)
        Me.btnVGet.Name = "btnVGet"
        Me.btnVGet.Size = New System.Drawing.Size(75, 23)
        Me.btnVGet.TabIndex = 3
        Me.btnVGet.Text = "値取得"
        Me.btnVGet.UseVisualStyleBackColor = True
        '
        'btnVList
        '
        Me.btnVList.Location = New System.Drawing.Point(12, 68)
        Me.btnVList.Name = "btnVList"
        Me.btnVList.Size = New System.Drawing.Size(75, 23)
        Me.btnVList.TabIndex = 2
        Me.btnVList.Text = "一覧表示"
        Me.btnVList.UseVisualStyleBackColor = True
        '
        'cbV
        '
        Me.cbV.FormattingEnabled = True
        Me.cbV.Location = New System.Drawing.Point(72, 38)
        Me.cbV.Name = "cbV"
        Me.cbV.Size = New System.Drawing.Size(196, 20)
        Me.cbV.TabIndex = 1
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(72, 23)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(16, 12)
        Me.label3.TabIndex = 0
        Me.label3.Text = "ID"
        '
        'grpS6F11
        '
        Me.grpS6F11.Controls.Add(Me.btnLink)
        Me.grpS6F11.Controls.Add(Me.btnCEList)
        Me.grpS6F11.Controls.Add(Me.btnS6F11)
        Me.grpS6F11.Controls.Add(Me.cbCE)
        Me.grpS6F11.Controls.Add(Me.label4)
        Me.grpS6F11.Location = New System.Drawing.Point(217, 255)
        Me.grpS6F11.Name = "grpS6F11"
        Me.grpS6F11.Size = New System.Drawing.Size(248, 100)
        Me.grpS6F11.TabIndex = 13
        Me.grpS6F11.TabStop = False
        Me.grpS6F11.Text = "S6F11送信"
        '
        'btnCEList
        '
        Me.btnCEList.Location = New System.Drawing.Point(6, 65)
        Me.btnCEList.Name = "btnCEList"
        Me.btnCEList.Size = New System.Drawing.Size(75, 23)
        Me.btnCEList.TabIndex = 6
        Me.btnCEList.Text = "一覧表示"
        Me.btnCEList.UseVisualStyleBackColor = True
        '
        'btnS6F11
        '
        Me.btnS6F11.Location = New System.Drawing.Point(168, 65)
        Me.btnS6F11.Name = "btnS6F11"
        Me.btnS6F11.Size = New System.Drawing.Size(75, 23)
        Me.btnS6F11.TabIndex = 5
        Me.btnS6F11.Text = "S6F11送信"
        Me.btnS6F11.UseVisualStyleBackColor = True
        '
        'cbCE
        '
        Me.cbCE.FormattingEnabled = True
        Me.cbCE.Location = New System.Drawing.Point(21, 36)
        Me.cbCE.Name = "cbCE"
        Me.cbCE.Size = New System.Drawing.Size(158, 20)
        Me.cbCE.TabIndex = 4
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(20, 21)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(31, 12)
        Me.label4.TabIndex = 3
        Me.label4.Text = "CEID"
        '
        'btnALList
        '
        Me.btnALList.Location = New System.Drawing.Point(16, 65)
        Me.btnALList.Name = "btnALList"
        Me.btnALList.Size = New System.Drawing.Size(75, 23)
        Me.btnALList.TabIndex = 6
        Me.btnALList.Text = "一覧表示"
        Me.btnALList.UseVisualStyleBackColor = True
        '
        'grpS5F1
        '
        Me.grpS5F1.Controls.Add(Me.btnALList)
        Me.grpS5F1.Controls.Add(Me.btnS5F1)
        Me.grpS5F1.Controls.Add(Me.cbAL)
        Me.grpS5F1.Controls.Add(Me.label5)
        Me.grpS5F1.Location = New System.Drawing.Point(6, 255)
        Me.grpS5F1.Name = "grpS5F1"
        Me.grpS5F1.Size = New System.Drawing.Size(194, 100)
        Me.grpS5F1.TabIndex = 14
        Me.grpS5F1.TabStop = False
        Me.grpS5F1.Text = "S5F1送信"
        '
        'btnS5F1
        '
        Me.btnS5F1.Location = New System.Drawing.Point(99, 65)
        Me.btnS5F1.Name = "btnS5F1"
        Me.btnS5F1.Size = New System.Drawing.Size(75, 23)
        Me.btnS5F1.TabIndex = 5
        Me.btnS5F1.Text = "S5F1送信"
        Me.btnS5F1.UseVisualStyleBackColor = True
        '
        'cbAL
        '
        Me.cbAL.FormattingEnabled = True
        Me.cbAL.Location = New System.Drawing.Point(16, 36)
        Me.cbAL.Name = "cbAL"
        Me.cbAL.Size = New System.Drawing.Size(158, 20)
        Me.cbAL.TabIndex = 4
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(16, 21)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(30, 12)
        Me.label5.TabIndex = 3
        Me.label5.Text = "ALID"
        '
        'cbSendMode
        '
        Me.cbSendMode.FormattingEnabled = True
        Me.cbSendMode.Items.AddRange(New Object() {"non-block", "block(wait)"})
        Me.cbSendMode.Location = New System.Drawing.Point(220, 14)
        Me.cbSendMode.Name = "cbSendMode"
        Me.cbSendMode.Size = New System.Drawing.Size(88, 20)
        Me.cbSendMode.TabIndex = 9
        '
        'btnStop
        '
        Me.btnStop.Location = New System.Drawing.Point(358, 43)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(75, 23)
        Me.btnStop.TabIndex = 11
        Me.btnStop.Text = "ｴﾝｼﾞﾝ停止"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'label8
        '
        Me.label8.AutoSize = True
        Me.label8.Location = New System.Drawing.Point(166, 19)
        Me.label8.Name = "label8"
        Me.label8.Size = New System.Drawing.Size(53, 12)
        Me.label8.TabIndex = 10
        Me.label8.Text = "送信ﾓｰﾄﾞ"
        '
        'lampComm
        '
        Me.lampComm.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lampComm.Location = New System.Drawing.Point(85, 17)
        Me.lampComm.Name = "lampComm"
        Me.lampComm.Size = New System.Drawing.Size(15, 13)
        Me.lampComm.TabIndex = 4
        '
        'btnErase
        '
        Me.btnErase.Location = New System.Drawing.Point(373, 361)
        Me.btnErase.Name = "btnErase"
        Me.btnErase.Size = New System.Drawing.Size(92, 23)
        Me.btnErase.TabIndex = 15
        Me.btnErase.Text = "ﾛｸﾞ画面消去"
        Me.btnErase.UseVisualStyleBackColor = True
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(103, 19)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(53, 12)
        Me.label2.TabIndex = 3
        Me.label2.Text = "通信確立"
        '
        'lampHSMS
        '
        Me.lampHSMS.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lampHSMS.Location = New System.Drawing.Point(12, 18)
        Me.lampHSMS.Name = "lampHSMS"
        Me.lampHSMS.Size = New System.Drawing.Size(15, 13)
        Me.lampHSMS.TabIndex = 2
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(30, 20)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(36, 12)
        Me.label1.TabIndex = 1
        Me.label1.Text = "HSMS"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(358, 14)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 23)
        Me.btnStart.TabIndex = 0
        Me.btnStart.Text = "ｴﾝｼﾞﾝ開始"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'grpState
        '
        Me.grpState.Controls.Add(Me.label8)
        Me.grpState.Controls.Add(Me.cbSendMode)
        Me.grpState.Controls.Add(Me.lampComm)
        Me.grpState.Controls.Add(Me.label2)
        Me.grpState.Controls.Add(Me.lampHSMS)
        Me.grpState.Controls.Add(Me.label1)
        Me.grpState.Location = New System.Drawing.Point(6, 14)
        Me.grpState.Name = "grpState"
        Me.grpState.Size = New System.Drawing.Size(314, 40)
        Me.grpState.TabIndex = 9
        Me.grpState.TabStop = False
        Me.grpState.Text = "通信状態　通信ﾓｰﾄﾞ"
        '
        'txtLog
        '
        Me.txtLog.Font = New System.Drawing.Font("ＭＳ 明朝", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLog.Location = New System.Drawing.Point(471, 6)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLog.Size = New System.Drawing.Size(367, 383)
        Me.txtLog.TabIndex = 8
        '
        'timer_monitor
        '
        Me.timer_monitor.Interval = 1000
        '
        'ｂｔｎLogMon2
        '
        Me.ｂｔｎLogMon2.Location = New System.Drawing.Point(190, 361)
        Me.ｂｔｎLogMon2.Name = "ｂｔｎLogMon2"
        Me.ｂｔｎLogMon2.Size = New System.Drawing.Size(141, 23)
        Me.ｂｔｎLogMon2.TabIndex = 16
        Me.ｂｔｎLogMon2.Text = "HSMS通信ﾛｸﾞﾓﾆﾀｰ起動"
        Me.ｂｔｎLogMon2.UseVisualStyleBackColor = True
        '
        'btnCancelEnable
        '
        Me.btnCancelEnable.Location = New System.Drawing.Point(193, 73)
        Me.btnCancelEnable.Name = "btnCancelEnable"
        Me.btnCancelEnable.Size = New System.Drawing.Size(92, 23)
        Me.btnCancelEnable.TabIndex = 28
        Me.btnCancelEnable.Text = "EnableCancel"
        Me.btnCancelEnable.UseVisualStyleBackColor = True
        '
        'btnS1F1Option
        '
        Me.btnS1F1Option.Location = New System.Drawing.Point(7, 73)
        Me.btnS1F1Option.Name = "btnS1F1Option"
        Me.btnS1F1Option.Size = New System.Drawing.Size(99, 23)
        Me.btnS1F1Option.TabIndex = 27
        Me.btnS1F1Option.Text = "S1F1_OPTION"
        Me.btnS1F1Option.UseVisualStyleBackColor = True
        '
        'btnDisable
        '
        Me.btnDisable.Location = New System.Drawing.Point(112, 73)
        Me.btnDisable.Name = "btnDisable"
        Me.btnDisable.Size = New System.Drawing.Size(75, 23)
        Me.btnDisable.TabIndex = 26
        Me.btnDisable.Text = "Disable"
        Me.btnDisable.UseVisualStyleBackColor = True
        '
        'btnEnable
        '
        Me.btnEnable.Location = New System.Drawing.Point(291, 73)
        Me.btnEnable.Name = "btnEnable"
        Me.btnEnable.Size = New System.Drawing.Size(75, 23)
        Me.btnEnable.TabIndex = 25
        Me.btnEnable.Text = "Enable"
        Me.btnEnable.UseVisualStyleBackColor = True
        '
        'formMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(845, 394)
        Me.Controls.Add(Me.btnCancelEnable)
        Me.Controls.Add(Me.btnS1F1Option)
        Me.Controls.Add(Me.btnDisable)
        Me.Controls.Add(Me.btnEnable)
        Me.Controls.Add(Me.ｂｔｎLogMon2)
        Me.Controls.Add(Me.grpV)
        Me.Controls.Add(Me.grpS6F11)
        Me.Controls.Add(Me.grpS5F1)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.btnErase)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.grpState)
        Me.Controls.Add(Me.txtLog)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "formMain"
        Me.Text = "Eng4Class Small Demo Program (VB.Net) "
        Me.grpV.ResumeLayout(False)
        Me.grpV.PerformLayout()
        Me.grpS6F11.ResumeLayout(False)
        Me.grpS6F11.PerformLayout()
        Me.grpS5F1.ResumeLayout(False)
        Me.grpS5F1.PerformLayout()
        Me.grpState.ResumeLayout(False)
        Me.grpState.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ｂｔｎLogMon2 As System.Windows.Forms.Button
    Private WithEvents btnGetIntPtr As System.Windows.Forms.Button
    Private WithEvents btnGetVal As System.Windows.Forms.Button
    Private WithEvents btnRefresh As System.Windows.Forms.Button
    Private WithEvents btnCancelEnable As System.Windows.Forms.Button
    Private WithEvents btnS1F1Option As System.Windows.Forms.Button
    Private WithEvents btnDisable As System.Windows.Forms.Button
    Private WithEvents btnEnable As System.Windows.Forms.Button

End Class

End Namespace
