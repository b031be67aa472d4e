<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class D200Control_RS232C
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents txtLSpeed As System.Windows.Forms.TextBox
	Friend WithEvents txtRate As System.Windows.Forms.TextBox
	Friend WithEvents txtSpeed As System.Windows.Forms.TextBox
	Friend WithEvents rbtContinueMode As System.Windows.Forms.RadioButton
	Friend WithEvents rbtStepMode As System.Windows.Forms.RadioButton
	Friend WithEvents rbtOrgMode As System.Windows.Forms.RadioButton
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
	Friend WithEvents txtStatus As System.Windows.Forms.TextBox
	Friend WithEvents txtPosition As System.Windows.Forms.TextBox
	Friend WithEvents txtStep As System.Windows.Forms.TextBox
	Friend WithEvents btnClose As System.Windows.Forms.Button
	Friend WithEvents cmbOrg As System.Windows.Forms.ComboBox
	Friend WithEvents btnStop As System.Windows.Forms.Button
	Friend WithEvents btnSetPosition As System.Windows.Forms.Button
	Friend WithEvents rbtAxisW As System.Windows.Forms.RadioButton
	Friend WithEvents rbtAxisV As System.Windows.Forms.RadioButton
	Friend WithEvents rbtAxisU As System.Windows.Forms.RadioButton
	Friend WithEvents rbtAxisZ As System.Windows.Forms.RadioButton
	Friend WithEvents rbtAxisY As System.Windows.Forms.RadioButton
	Friend WithEvents rbtAxisX As System.Windows.Forms.RadioButton
	Friend WithEvents btnCCW As System.Windows.Forms.Button
	Friend WithEvents btnCW As System.Windows.Forms.Button

	'メモ : 以下のプロシージャは、Windows フォーム デザイナで必要です。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.txtSpeed = New System.Windows.Forms.TextBox
		Me.txtRate = New System.Windows.Forms.TextBox
		Me.txtLSpeed = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.cmbOrg = New System.Windows.Forms.ComboBox
		Me.rbtOrgMode = New System.Windows.Forms.RadioButton
		Me.rbtStepMode = New System.Windows.Forms.RadioButton
		Me.rbtContinueMode = New System.Windows.Forms.RadioButton
		Me.txtStep = New System.Windows.Forms.TextBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.btnCCW = New System.Windows.Forms.Button
		Me.btnStop = New System.Windows.Forms.Button
		Me.btnCW = New System.Windows.Forms.Button
		Me.txtPosition = New System.Windows.Forms.TextBox
		Me.txtStatus = New System.Windows.Forms.TextBox
		Me.btnSetPosition = New System.Windows.Forms.Button
		Me.btnClose = New System.Windows.Forms.Button
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.rbtAxisW = New System.Windows.Forms.RadioButton
		Me.rbtAxisV = New System.Windows.Forms.RadioButton
		Me.rbtAxisU = New System.Windows.Forms.RadioButton
		Me.rbtAxisZ = New System.Windows.Forms.RadioButton
		Me.rbtAxisY = New System.Windows.Forms.RadioButton
		Me.rbtAxisX = New System.Windows.Forms.RadioButton
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.Label5)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.txtSpeed)
		Me.GroupBox1.Controls.Add(Me.txtRate)
		Me.GroupBox1.Controls.Add(Me.txtLSpeed)
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.Location = New System.Drawing.Point(8, 48)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(216, 104)
		Me.GroupBox1.TabIndex = 6
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "駆動速度設定"
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(184, 80)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(24, 16)
		Me.Label5.TabIndex = 7
		Me.Label5.Text = "pps"
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(184, 32)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(24, 16)
		Me.Label4.TabIndex = 6
		Me.Label4.Text = "pps"
		'
		'txtSpeed
		'
		Me.txtSpeed.Location = New System.Drawing.Point(96, 72)
		Me.txtSpeed.Name = "txtSpeed"
		Me.txtSpeed.Size = New System.Drawing.Size(88, 19)
		Me.txtSpeed.TabIndex = 5
		Me.txtSpeed.Text = "1000"
		Me.txtSpeed.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtRate
		'
		Me.txtRate.Location = New System.Drawing.Point(96, 48)
		Me.txtRate.Name = "txtRate"
		Me.txtRate.Size = New System.Drawing.Size(88, 19)
		Me.txtRate.TabIndex = 4
		Me.txtRate.Text = "10"
		Me.txtRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtLSpeed
		'
		Me.txtLSpeed.Location = New System.Drawing.Point(96, 24)
		Me.txtLSpeed.Name = "txtLSpeed"
		Me.txtLSpeed.Size = New System.Drawing.Size(88, 19)
		Me.txtLSpeed.TabIndex = 3
		Me.txtLSpeed.Text = "100"
		Me.txtLSpeed.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(8, 72)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(96, 16)
		Me.Label3.TabIndex = 2
		Me.Label3.Text = "駆動速度(F)："
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(8, 48)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(96, 16)
		Me.Label2.TabIndex = 1
		Me.Label2.Text = "加減速レート(R)："
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 24)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(96, 16)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "初速度(L)："
		'
		'GroupBox2
		'
		Me.GroupBox2.CausesValidation = False
		Me.GroupBox2.Controls.Add(Me.cmbOrg)
		Me.GroupBox2.Controls.Add(Me.rbtOrgMode)
		Me.GroupBox2.Controls.Add(Me.rbtStepMode)
		Me.GroupBox2.Controls.Add(Me.rbtContinueMode)
		Me.GroupBox2.Controls.Add(Me.txtStep)
		Me.GroupBox2.Controls.Add(Me.Label6)
		Me.GroupBox2.Location = New System.Drawing.Point(8, 160)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(216, 96)
		Me.GroupBox2.TabIndex = 7
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "駆動方法設定"
		'
		'cmbOrg
		'
		Me.cmbOrg.DisplayMember = "ORG 1"
		Me.cmbOrg.Items.AddRange(New Object() {"ORG 1", "ORG 2", "ORG 3", "ORG 4", "ORG 5", "ORG 6", "ORG 7", "ORG 8", "ORG 9", "ORG 10", "ORG 11", "ORG 12"})
		Me.cmbOrg.Location = New System.Drawing.Point(96, 64)
		Me.cmbOrg.Name = "cmbOrg"
		Me.cmbOrg.Size = New System.Drawing.Size(112, 20)
		Me.cmbOrg.TabIndex = 9
		'
		'rbtOrgMode
		'
		Me.rbtOrgMode.Location = New System.Drawing.Point(8, 64)
		Me.rbtOrgMode.Name = "rbtOrgMode"
		Me.rbtOrgMode.Size = New System.Drawing.Size(88, 16)
		Me.rbtOrgMode.TabIndex = 2
		Me.rbtOrgMode.Text = "原点復帰"
		'
		'rbtStepMode
		'
		Me.rbtStepMode.Location = New System.Drawing.Point(8, 40)
		Me.rbtStepMode.Name = "rbtStepMode"
		Me.rbtStepMode.Size = New System.Drawing.Size(88, 16)
		Me.rbtStepMode.TabIndex = 1
		Me.rbtStepMode.Text = "ステップ移動"
		'
		'rbtContinueMode
		'
		Me.rbtContinueMode.Checked = True
		Me.rbtContinueMode.Location = New System.Drawing.Point(8, 16)
		Me.rbtContinueMode.Name = "rbtContinueMode"
		Me.rbtContinueMode.Size = New System.Drawing.Size(72, 16)
		Me.rbtContinueMode.TabIndex = 0
		Me.rbtContinueMode.TabStop = True
		Me.rbtContinueMode.Text = "連続移動"
		'
		'txtStep
		'
		Me.txtStep.Location = New System.Drawing.Point(96, 40)
		Me.txtStep.Name = "txtStep"
		Me.txtStep.Size = New System.Drawing.Size(80, 19)
		Me.txtStep.TabIndex = 8
		Me.txtStep.Text = "1000"
		Me.txtStep.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label6
		'
		Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label6.Location = New System.Drawing.Point(176, 48)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(32, 16)
		Me.Label6.TabIndex = 8
		Me.Label6.Text = "パルス"
		'
		'Label7
		'
		Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label7.Location = New System.Drawing.Point(232, 136)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(72, 16)
		Me.Label7.TabIndex = 8
		Me.Label7.Text = "ポジション："
		'
		'Label8
		'
		Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.Label8.Location = New System.Drawing.Point(232, 176)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(72, 16)
		Me.Label8.TabIndex = 9
		Me.Label8.Text = "ステータス："
		'
		'btnCCW
		'
		Me.btnCCW.Location = New System.Drawing.Point(232, 200)
		Me.btnCCW.Name = "btnCCW"
		Me.btnCCW.Size = New System.Drawing.Size(80, 56)
		Me.btnCCW.TabIndex = 10
		Me.btnCCW.Text = "<<<"
		'
		'btnStop
		'
		Me.btnStop.Location = New System.Drawing.Point(312, 200)
		Me.btnStop.Name = "btnStop"
		Me.btnStop.Size = New System.Drawing.Size(72, 56)
		Me.btnStop.TabIndex = 11
		Me.btnStop.Text = "停　止"
		'
		'btnCW
		'
		Me.btnCW.Location = New System.Drawing.Point(384, 200)
		Me.btnCW.Name = "btnCW"
		Me.btnCW.Size = New System.Drawing.Size(80, 56)
		Me.btnCW.TabIndex = 12
		Me.btnCW.Text = ">>>"
		'
		'txtPosition
		'
		Me.txtPosition.BackColor = System.Drawing.SystemColors.Control
		Me.txtPosition.Location = New System.Drawing.Point(304, 136)
		Me.txtPosition.Name = "txtPosition"
		Me.txtPosition.Size = New System.Drawing.Size(64, 19)
		Me.txtPosition.TabIndex = 13
		Me.txtPosition.Text = ""
		Me.txtPosition.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'txtStatus
		'
		Me.txtStatus.BackColor = System.Drawing.SystemColors.Control
		Me.txtStatus.Location = New System.Drawing.Point(304, 176)
		Me.txtStatus.Name = "txtStatus"
		Me.txtStatus.Size = New System.Drawing.Size(160, 19)
		Me.txtStatus.TabIndex = 14
		Me.txtStatus.Text = ""
		Me.txtStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'btnSetPosition
		'
		Me.btnSetPosition.Location = New System.Drawing.Point(376, 136)
		Me.btnSetPosition.Name = "btnSetPosition"
		Me.btnSetPosition.Size = New System.Drawing.Size(88, 24)
		Me.btnSetPosition.TabIndex = 15
		Me.btnSetPosition.Text = "ポジション設定"
		'
		'btnClose
		'
		Me.btnClose.Location = New System.Drawing.Point(376, 8)
		Me.btnClose.Name = "btnClose"
		Me.btnClose.Size = New System.Drawing.Size(88, 24)
		Me.btnClose.TabIndex = 16
		Me.btnClose.Text = "閉じる"
		'
		'rbtAxisW
		'
		Me.rbtAxisW.Appearance = System.Windows.Forms.Appearance.Button
		Me.rbtAxisW.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.rbtAxisW.Location = New System.Drawing.Point(176, 8)
		Me.rbtAxisW.Name = "rbtAxisW"
		Me.rbtAxisW.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.rbtAxisW.Size = New System.Drawing.Size(32, 32)
		Me.rbtAxisW.TabIndex = 34
		Me.rbtAxisW.Text = "W"
		Me.rbtAxisW.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'rbtAxisV
		'
		Me.rbtAxisV.Appearance = System.Windows.Forms.Appearance.Button
		Me.rbtAxisV.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.rbtAxisV.Location = New System.Drawing.Point(144, 8)
		Me.rbtAxisV.Name = "rbtAxisV"
		Me.rbtAxisV.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.rbtAxisV.Size = New System.Drawing.Size(32, 32)
		Me.rbtAxisV.TabIndex = 33
		Me.rbtAxisV.Text = "V"
		Me.rbtAxisV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'rbtAxisU
		'
		Me.rbtAxisU.Appearance = System.Windows.Forms.Appearance.Button
		Me.rbtAxisU.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.rbtAxisU.Location = New System.Drawing.Point(112, 8)
		Me.rbtAxisU.Name = "rbtAxisU"
		Me.rbtAxisU.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.rbtAxisU.Size = New System.Drawing.Size(32, 32)
		Me.rbtAxisU.TabIndex = 32
		Me.rbtAxisU.Text = "U"
		Me.rbtAxisU.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'rbtAxisZ
		'
		Me.rbtAxisZ.Appearance = System.Windows.Forms.Appearance.Button
		Me.rbtAxisZ.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.rbtAxisZ.Location = New System.Drawing.Point(80, 8)
		Me.rbtAxisZ.Name = "rbtAxisZ"
		Me.rbtAxisZ.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.rbtAxisZ.Size = New System.Drawing.Size(32, 32)
		Me.rbtAxisZ.TabIndex = 31
		Me.rbtAxisZ.Text = "Z"
		Me.rbtAxisZ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'rbtAxisY
		'
		Me.rbtAxisY.Appearance = System.Windows.Forms.Appearance.Button
		Me.rbtAxisY.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.rbtAxisY.Location = New System.Drawing.Point(48, 8)
		Me.rbtAxisY.Name = "rbtAxisY"
		Me.rbtAxisY.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.rbtAxisY.Size = New System.Drawing.Size(32, 32)
		Me.rbtAxisY.TabIndex = 30
		Me.rbtAxisY.Text = "Y"
		Me.rbtAxisY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'rbtAxisX
		'
		Me.rbtAxisX.Appearance = System.Windows.Forms.Appearance.Button
		Me.rbtAxisX.Checked = True
		Me.rbtAxisX.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.rbtAxisX.Location = New System.Drawing.Point(16, 8)
		Me.rbtAxisX.Name = "rbtAxisX"
		Me.rbtAxisX.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Me.rbtAxisX.Size = New System.Drawing.Size(32, 32)
		Me.rbtAxisX.TabIndex = 29
		Me.rbtAxisX.TabStop = True
		Me.rbtAxisX.Text = "X"
		Me.rbtAxisX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'D200Control_RS232C
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
		Me.ClientSize = New System.Drawing.Size(472, 261)
		Me.Controls.Add(Me.rbtAxisW)
		Me.Controls.Add(Me.rbtAxisV)
		Me.Controls.Add(Me.rbtAxisU)
		Me.Controls.Add(Me.rbtAxisZ)
		Me.Controls.Add(Me.rbtAxisY)
		Me.Controls.Add(Me.rbtAxisX)
		Me.Controls.Add(Me.btnClose)
		Me.Controls.Add(Me.btnSetPosition)
		Me.Controls.Add(Me.txtStatus)
		Me.Controls.Add(Me.txtPosition)
		Me.Controls.Add(Me.btnCW)
		Me.Controls.Add(Me.btnStop)
		Me.Controls.Add(Me.btnCCW)
		Me.Controls.Add(Me.Label8)
		Me.Controls.Add(Me.Label7)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.GroupBox1)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "D200Control_RS232C"
		Me.Text = "D212/220コントローラ・サンプルプログラム"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
End Class
