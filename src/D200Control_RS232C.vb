''' <summary>
''' Windows form that drives one axis of a stage controller over a serial port, sending text
''' commands ended with a carriage return and reading each reply one byte at a time until a carriage
''' return arrives. On load it opens and configures COM1, sends an identification query and ends the
''' program unless the reply starts with the expected prefix. The mode radio buttons set g_flgMode
''' and the axis radio buttons set g_iAxis; the two direction buttons read both when fncMoveStage
''' builds a move command. Continuous mode moves on mouse-down and stops on mouse-up, while step and
''' origin modes move on mouse-up. Timer1 polls every 100 ms through Timer1_Tick, which reads the
''' axis status bits and then the position; a reply timeout sets g_flgTimeOut and stops the timer
''' until a handler restarts polling.
''' </summary>
Public Class D200Control_RS232C

	Dim g_hComm As Integer				'通信ハンドル変数(親機に対応するハンドル)
	Dim g_strDirection As String		'ステージ駆動方向
	Dim g_iAxis As Integer = 1			'制御対象軸の設定
	''' <summary>
	''' One-character buffer that ReadFile fills on each pass of the receive loop.
	''' </summary>
	Dim g_rDATA As String				'受信データ格納変数
	''' <summary>
	''' Holds the latest full reply, including its trailing carriage return; callers parse it with
	''' Val, and the load check compares its first 11 characters.
	''' </summary>
	Dim g_message As String			'送受信データ格納変数
	Dim g_intCount			'待機時間カウンタ
	''' <summary>
	''' Overwritten by the result of every WriteFile and ReadFile, so it tracks whether the last
	''' port operation succeeded, not only whether the port was opened.
	''' </summary>
	Dim g_flgPortOpen As Boolean = False		'シリアルポートオープンフラグ
	Dim g_flgStop As Boolean = True		'ステージ動作終了確認フラグ
	''' <summary>
	''' 0 = continuous, 1 = step, 2 = origin return; it decides whether mouse-down moves the stage
	''' and which command fncMoveStage sends.
	''' </summary>
	Dim g_flgMode As Short = 0			'ステージ駆動方法
	''' <summary>
	''' Set to 1 by fncReceiveString when a reply does not arrive in time; while it is 1,
	''' Timer1_Tick skips the position read. Each user handler resets it to 0 so the next exchange
	''' is tried again.
	''' </summary>
	Dim g_flgTimeOut As Short = 0		'タイムアウトの発生フラグ

	'プログラムメイン
	Public Shared Sub Main()
		Application.Run(New D200Control_RS232C)
	End Sub

	'********************************************************************
	'* Procedure: fncCheckData()
	'*
	'* Purpose: 各プロパティで指定された、テキストボックスの入力データを
	'*          チェックし、不正なデータがあればフォーカスを移動し、文字
	'*          列を選択状態にする。
	'*
	'********************************************************************
	Public Function fncCheckData(ByVal txtTextbox As TextBox, Optional ByVal lngLow As Long = 0, Optional ByVal lngHigh As Long = 999999) As Boolean
		' The result stays False unless the range test below passes.
		fncCheckData = False

		'データが指定範囲にはいっているか調べる。
		If Val(txtTextbox.Text) >= lngLow And Val(txtTextbox.Text) <= lngHigh Then
			' Both bounds are inclusive. Val reads only the leading number, so "12abc" is checked
			' as 12 and a blank box as 0, which fails whenever lngLow is 1.
			fncCheckData = True
		Else
			'不正な値の場合、フォーカスを移動して文字列を選択
			txtTextbox.Focus()
			' The whole bad entry is selected so the user can type over it at once.
			txtTextbox.SelectionStart = 0
			txtTextbox.SelectionLength = Len(txtTextbox.Text)
		End If
	End Function

	'********************************************************************
	'* Procedure: rbtContinueMode_CheckedChanged()
	'*
	'* Purpose: ステージの駆動方法として、連続モードが選択されると呼ばれる。
	'*          連続モードが選択されると、"<<<"ボタンと、">>>"ボタンを表示
	'*          する。加えて、移動ピッチインプットボックスをディスエーブル状
	'*          態にする。さらに、原点復帰モードを選択するコンボボックスを
	'*          ディスエーブル状態にする。
	'*          連続モードで移動を開始するときは、停止ボタン以外のボタンをマウ
	'*          スダウンして、マウスアップするまで、そのボタンに関連付られた
	'*          コマンドに応じた動作が継続される。
	'*
	'********************************************************************
	Private Sub rbtContinueMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtContinueMode.CheckedChanged
		btnCCW.Text = "<<<"
		btnCW.Text = ">>>"
		' In mode 0 the move starts on mouse-down and is stopped on mouse-up.
		g_flgMode = 0
		txtStep.Enabled = False	'このテキストボックスは入力不可
		cmbOrg.Enabled = False	'このコンボボックスも不使用
	End Sub

	'********************************************************************
	'* Procedure: rbtStepMode_CheckedChanged()
	'*
	'* Purpose: ステージの駆動方法として、ステップモードが選択されると呼ば
	'*          れる。"<  (+)"ボタンと、"(-)  >"ボタンを表示する。
	'*          さらにステップ移動の場合、移動ピッチを入力可能にする。
	'*
	'********************************************************************
	Private Sub rbtStepMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtStepMode.CheckedChanged
		btnCCW.Text = "<  (+)"
		btnCW.Text = "(-)  >"
		' In mode 1 the move is sent on mouse-up, with txtStep as the pulse count.
		g_flgMode = 1
		txtStep.Enabled = True
		cmbOrg.Enabled = False
	End Sub

	'********************************************************************
	'* Procedure: rbtOrgMode_CheckedChanged()
	'*
	'* Purpose: ステージの駆動方法として原点復帰モードが選択されたとき呼ば
	'*          れる。CWボタンとCCWボタンの表示を"原点復帰開始"にする。
	'*          加えて、移動ピッチを入力不可にし、原点復帰方法を選択するため
	'*          のコンボボックスを利用可能な状態にする。
	'*
	'********************************************************************
	Private Sub rbtOrgMode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbtOrgMode.CheckedChanged
		btnCCW.Text = "原点復帰開始"
		btnCW.Text = "原点復帰開始"
		' In mode 2 the index chosen in cmbOrg is sent as the origin-return setting before the GO
		' ORG command.
		g_flgMode = 2
		txtStep.Enabled = False
		cmbOrg.Enabled = True
	End Sub

	'********************************************************************
	'* Procedure: btnCW_MouseDown()
	'*
	'* Purpose: ">>>"、もしくは"(-)  >"ボタンをマウスダウンしたときに呼ば
	'*          れる。駆動方向をCCW方向にし、連続移動モードの場合は、マウ
	'*          スアップされるまでステージを連続してCCW方向へ移動させる。
	'*
	'********************************************************************
	Private Sub btnCW_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCW.MouseDown
		' If any speed field is invalid, nothing is sent and the stored direction is left
		' unchanged.
		If fncCheckSpeed() = False Then Exit Sub
		' Kept for the GO command; in step and origin modes it is used by the mouse-up that
		' follows.
		g_strDirection = "CCW"
		g_flgTimeOut = 0
		If g_flgMode = 0 Then
			' Stop followed by Enabled restarts the 100 ms interval, and the direct tick refreshes
			' status before the move command goes out.
			Timer1.Stop()						'ステージ動作の監視を可能にする（ステージが動作している場合のみ）
			Timer1.Enabled = True
			Timer1_Tick(Timer1, New System.EventArgs())
			fncMoveStage()				'ステージを移動させる
		End If
	End Sub

	'********************************************************************
	'* Procedure: btnCCW_MouseDown()
	'*
	'* Purpose: "<<<"、もしくは"<  (+)"ボタンをマウスダウンしたときに呼ば
	'*          れる。駆動方向をCW方向にし、連続移動モードの場合は、マウ
	'*          スアップされるまでステージを連続してCW方向へ移動させる。
	'*
	'********************************************************************
	Private Sub btnCCW_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCCW.MouseDown
		' Same order as the other direction button: validate, store the direction, then move only
		' in continuous mode.
		If fncCheckSpeed() = False Then Exit Sub
		g_strDirection = "CW"
		g_flgTimeOut = 0
		If g_flgMode = 0 Then
			Timer1.Stop()						'ステージ動作の監視を可能にする（ステージが動作している場合のみ）
			Timer1.Enabled = True
			Timer1_Tick(Timer1, New System.EventArgs())
			fncMoveStage()				'ステージを移動させる
		End If
	End Sub

	'********************************************************************
	'* Procedure: btnCCW_MouseUp()
	'*
	'* Purpose: CW、CCWボタンのマウスアップで呼ばれる。連続移動モードの場
	'*          合、全ての軸を停止させ、ステップ移動や原点復帰モードの場合
	'*          は、ステージの駆動命令を送る。
	'*
	'********************************************************************
	Private Sub btnCCW_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnCW.MouseUp, btnCCW.MouseUp
		g_flgTimeOut = 0				'通信タイムアウトの発生フラグを落とす
		Timer1.Stop()					'ステージの状態を確認するタイマーを停止させる
		' Continuous mode stops all axes on release; the other modes validate the speeds again and
		' send their move now.
		If g_flgMode = 0 Then
			btnStop_Click(btnStop, New System.EventArgs())	'連続移動モードならば全軸の停止とする
			g_flgStop = True
		ElseIf fncCheckSpeed() Then
			fncMoveStage()				'ステップ移動、原点復帰モードの場合にステージを駆動する
		End If
		' Polling restarts on both paths, even when validation failed and nothing was sent.
		Timer1.Enabled = True			'ステージの状態をモニターするタイマーを再スタート
		Timer1_Tick(Timer1, New System.EventArgs())
	End Sub

	'********************************************************************
	'* Procedure: btnStop_Click()
	'*
	'* Purpose: "停止"ボタンがクリックされたとき呼ばれる。ステージを即
	'*          時停止させる。
	'*
	'********************************************************************
	Private Sub btnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStop.Click
		g_flgTimeOut = 0
		fncSendString("Stop 0")		'ステージを制御対象軸に関わらず、即時停止させる
		' Set at once without waiting for the controller; the next status poll replaces it with
		' the real state.
		g_flgStop = True
		' Restarts the polling interval and refreshes status and position immediately.
		Timer1.Stop()
		Timer1.Enabled = True
		Timer1_Tick(Timer1, New System.EventArgs())
	End Sub

	'********************************************************************
	'* Procedure: btnSetPosition_Click()
	'*
	'* Purpose: ステージのポジションを設定するボタンがクリックされたとき呼ば
	'*          れる。別のダイアログボックスを呼び出し、入力された値でポジシ
	'*          ョンの設定を行う。
	'*
	'********************************************************************
	Private Sub btnSetPosition_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetPosition.Click
		Dim dlgNextWindow As dlgSetPosition

		' The dialog is offered only while no reply timeout is pending.
		If g_flgTimeOut = 0 Then
			'ポジションを設定するためのダイアログを呼び出す。
			dlgNextWindow = New dlgSetPosition
			dlgNextWindow.ShowDialog()
			If dlgNextWindow.OK Then
				' Val turns blank or non-numeric text into 0, and that value is what gets sent.
				fncSendString("Position " & Val(dlgNextWindow.txtNewPosition.Text))
				Timer1_Tick(Timer1, New System.EventArgs)	'ポジションを更新する
			End If
			dlgNextWindow.Close()								'ダイアログボックスを閉じる
		End If
	End Sub

	'********************************************************************
	'* Procedure: D200Control_Load()
	'*
	'* Purpose: プログラムが実行を開始すると、最初に呼ばれる関数である。ここで通
	'*          信ハンドルの生成、ポートのオープン、コントローラの接続確認など
	'*          を行う。
	'*
	'********************************************************************
	Private Sub D200Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' The port name is fixed; the operator messages below also name port 1.
		Dim strComPort As String = "COM1"	'通信ポートの定義
		Dim typDCB As RS232C.DCB				'シリアルポートの設定
		Dim typTimeouts As RS232C.COMMTIMEOUTS

		'RS232Cのポート１を読み書き可能でオープンする。
		g_hComm = RS232C.CreateFile(strComPort, &HC0000000, 0, IntPtr.Zero, 3, 128, IntPtr.Zero)
		' Only a message is shown here; loading continues, and the identification check below
		' decides whether the program ends.
		If g_hComm = -1 Then MessageBox.Show("通信に失敗しました。")
		' The current settings are read first, so any field not set below keeps its existing
		' value.
		RS232C.GetCommState(g_hComm, typDCB)
		'9600bpsに設定
		typDCB.BaudRate = 9600
		typDCB.fBitFields = 1 Or 8192
		typDCB.ByteSize = 8				'8ビットのビット構造
		typDCB.Parity = 0				'パリティは無し（なし＝０，奇数＝１，偶数＝２，マーク＝３，スペース＝４）
		typDCB.StopBits = 0				'ストップビットは１ビット

		'送受信兼用のシリアルポートとして設定
		RS232C.SetCommState(g_hComm, typDCB)

		'監視間隔設定
		Timer1.Interval = 100				'単位はms

		'通信タイムアウトの設定
		typTimeouts.ReadIntervalTimeout = 20			'数値の単位は、ms
		' Under Win32 COMMTIMEOUTS, each one-byte ReadFile in fncReceiveString can wait at most 15
		' × 1 + 10 = 25 ms, so its 102-read limit bounds a silent reply at about 2.5 s.
		typTimeouts.ReadTotalTimeoutMultiplier = 15
		typTimeouts.ReadTotalTimeoutConstant = 10
		' A write may take at most 10 ms per byte plus 10 ms; for example, "*IDN?" plus the
		' carriage return is 6 bytes, giving 70 ms.
		typTimeouts.WriteTotalTimeoutMultiplier = 10
		typTimeouts.WriteTotalTimeoutConstant = 10
		RS232C.SetCommTimeouts(g_hComm, typTimeouts)

		'コントローラに対応するRS232C通信ポートが開いているかチェックする
		fncSendString("*IDN?")
		'D200シリーズコントローラが接続されていなければ警告を発する
		If g_flgPortOpen = False Then		'開いてないので警告を発する
			' End stops the whole program at once; the form does not stay open.
			MsgBox("ポート１にD200シリーズコントローラを接続してください")
			End
		End If
		' Reads the reply to *IDN? into g_message.
		fncReceiveString()			 		'データを受信する
		'機器に正しいコントローラ名が返していればOK
		If Strings.Left(g_message, 11) <> "VALNEMEX,D2" Then
			MsgBox("ポート１にD200シリーズコントローラを接続してください")
			End
		End If

		'<<コントローラの初期状態設定>>

		cmbOrg.SelectedIndex = 0
		txtPosition.Text = ""		'ポジションをブランクに（ウェイトしている間）表示させるため
		txtStatus.Text = ""			'ステータスをブランクに（ウェイトしている間）表示させるため
	End Sub

	'********************************************************************
	'* Procedure: rbtAxisX_CheckedChanged()
	'*
	'* Purpose: 操作軸選択ラジオボタン"X"がオンになったとき呼ばれる。
	'*          制御対象軸をX軸にする。
	'*
	'********************************************************************
	Private Sub rbtAxisX_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbtAxisX.CheckedChanged
		' The axis number 1–6 is placed into the "Axis<n>:" prefix of each command. Clearing the
		' timeout lets the status poll, which the radio button's Click also triggers through
		' Timer1_Tick, read replies for the new axis.
		g_iAxis = 1									'軸の選択
		g_flgTimeOut = 0
	End Sub

	'********************************************************************
	'* Procedure: rbtAxisY_CheckedChanged()
	'*
	'* Purpose: 軸選択オプション"Y"がオンになったとき呼ばれる。
	'*          制御対象軸をY軸にする。
	'*
	'********************************************************************
	Private Sub rbtAxisY_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtAxisY.CheckedChanged
		g_iAxis = 2
		g_flgTimeOut = 0
	End Sub
	'********************************************************************
	'* Procedure: rbtAxisZ_CheckedChanged()
	'*
	'* Purpose: 軸選択オプション"Z"がオンになったとき呼ばれる。
	'*          制御対象軸をZ軸にする。
	'*
	'********************************************************************
	Private Sub rbtAxisZ_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtAxisZ.CheckedChanged
		g_iAxis = 3
		g_flgTimeOut = 0
	End Sub
	'********************************************************************
	'* Procedure: rbtAxisU_CheckedChanged()
	'*
	'* Purpose: 軸選択オプション"U"がオンになったとき呼ばれる。
	'*          制御対象軸をU軸にする。
	'*
	'********************************************************************
	Private Sub rbtAxisU_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtAxisU.CheckedChanged
		g_iAxis = 4
		g_flgTimeOut = 0
	End Sub
	'********************************************************************
	'* Procedure: rbtAxisV_CheckedChanged()
	'*
	'* Purpose: 軸選択オプション"V"がオンになったとき呼ばれる。
	'*          制御対象軸をV軸にする。
	'*
	'********************************************************************
	Private Sub rbtAxisV_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtAxisV.CheckedChanged
		g_iAxis = 5
		g_flgTimeOut = 0
	End Sub
	'********************************************************************
	'* Procedure: rbtAxisW_CheckedChanged()
	'*
	'* Purpose: 軸選択オプション"W"がオンになったとき呼ばれる。
	'*          制御対象軸をW軸にする。
	'*
	'********************************************************************
	Private Sub rbtAxisW_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtAxisW.CheckedChanged
		g_iAxis = 6
		g_flgTimeOut = 0
	End Sub


	'********************************************************************
	'* Procedure: D200Control_RS232C_Closed()
	'*
	'* Purpose: プログラムが終了するとき呼ばれる。ここでステージの停止
	'*          とポートの閉鎖処理を行う。
	'*
	'********************************************************************
	Private Sub D200Control_RS232C_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click, MyBase.Closed
		' Bound to both the close button and the form's Closed event; all axes are stopped before
		' the port is released.
		btnStop_Click(btnStop, New System.EventArgs)
		' The stop command just set this flag from its write result, and the handle is closed only
		' if it is True.
		If g_flgPortOpen = True Then
			RS232C.CloseHandle(g_hComm)
			g_flgPortOpen = False
		End If
		End
	End Sub

	'********************************************************************
	'* Procedure: fncCheckSpeed()
	'*
	'* Purpose: テキストボックスの入力値をチェックする。不適合値があった
	'*          場合、それを明記した警告ダイアログボックスを呼び出す。
	'*
	'********************************************************************
	Private Function fncCheckSpeed() As Boolean
		'入力データの確認
		If fncCheckData(txtLSpeed, 1, 9999) = False Then
			' Checking stops at the first bad field, so each check gives at most one message and
			' one focus move, and False keeps the caller from sending the move.
			MessageBox.Show("初速度が不正です。")
			Exit Function
		End If
		'入力データの確認
		If fncCheckData(txtRate, 1, 9999) = False Then
			' The rate has the same 1–9999 range as the initial speed; the drive speed below
			' allows up to 999999.
			MessageBox.Show("加減速レートが不正です。")
			Exit Function
		End If
		'入力データの確認
		If fncCheckData(txtSpeed, 1, 999999) = False Then
			MessageBox.Show("駆動速度が不正です。")
			Exit Function
		End If
		' Reached only when all three fields pass; every early exit returns the default False.
		fncCheckSpeed = True
	End Function

	'********************************************************************
	'* Procedure: Timer1_Tick()
	'*
	'* Purpose: タイマーオブジェクトのイベントが発生するたびに、ステージ
	'*          の内部状態をチェックし、ポジションの更新を行う。
	'*
	'********************************************************************
	Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick, rbtAxisX.Click, rbtAxisY.Click, rbtAxisU.Click, rbtAxisW.Click, rbtAxisV.Click, rbtAxisZ.Click
		'ステージの内部状態をチェックする。
		fncUpdateStatus()
		' The position is read only if the status exchange did not time out.
		If g_flgTimeOut = 0 Then 	'通信タイムアウトが発生していなければ
			fncGetPosition()			'ステージのポジションを取得して、表示する。
		End If
	End Sub

	'********************************************************************
	'* Procedure: fncUpdateStatus()
	'*
	'* Purpose: 制御対象軸の状態確認を行い、ステータスボックスに状態を表
	'*          示する。
	'*
	'********************************************************************
	Private Function fncUpdateStatus()
		Dim intData As Integer

		'"軸状態監視ステータス3"を調べて、更新処理の中止を判断する。
		fncSendString("Axis" & g_iAxis & ":SB3?")		'軸状態監視ステータス3を取得する
		fncReceiveString()				 		'データを受信する
		'もし軸選択が不可能なら
		intData = Val(g_message)
		' Bit 0 of status 3 marks the axis as usable. A reply of 4 gives 4 And 1 = 0, so "軸選択不可能"
		' is shown and no further status is asked for.
		If (intData And 1) <> 1 Then
			txtStatus.Text = "軸選択不可能"
			g_flgStop = True
		Else
			'"軸状態監視ステータス1"を調べて、ステージが動作中であれば動作中を表示する
			fncSendString("Axis" & g_iAxis & ":SB1?")		'データを送信する
			fncReceiveString()								'データを受信する
			intData = Val(g_message)
			'もし軸が動いていれば
			If (intData And &H40) = &H40 Then 			'if動作中フラグ
				txtStatus.Text = "動作中"
				g_flgStop = False
				'もし原点復帰動作中なら
			ElseIf (intData And &H10) = &H10 Then 		'原点、又は原点復帰中フラグ
				txtStatus.Text = "原点検出"
				g_flgStop = False
			ElseIf (intData And &H2) = &H2 Then 			'リミット検出
				fncSendString("Axis" & g_iAxis & ":SB2?")	'別のステータスでリミットの多重検出等をチェック
				fncReceiveString()							'データを受信する
				intData = Val(g_message)
				' Both low bits together are checked before either one alone; 3 shows "ステージ未接続"
				' and 1 shows "ＣＷリミット検出". If none of the tested bits is set, the status text is
				' left unchanged.
				If (intData And &H3) = &H3 Then
					txtStatus.Text = "ステージ未接続"
					g_flgStop = False
				ElseIf (intData And &H1) = &H1 Then
					txtStatus.Text = "ＣＷリミット検出"
					g_flgStop = False
				ElseIf (intData And &H2) = &H2 Then
					txtStatus.Text = "ＣＣＷリミット検出"
					g_flgStop = False
				ElseIf (intData And &H4) = &H4 Then
					txtStatus.Text = "CWソフトリミット検出"
					g_flgStop = False
				ElseIf (intData And &H8) = &H8 Then
					txtStatus.Text = "CCWソフトリミット検出"
					g_flgStop = False
				End If
			Else									'停止中ならなら
				txtStatus.Text = "停止"
				g_flgStop = True
			End If
		End If
		' A timeout replaces whatever status text was set above.
		If g_flgTimeOut = 1 Then txtStatus.Text = "通信タイムアウト発生"
	End Function

	'********************************************************************
	'* Procedure: fncSendString()
	'*
	'* Purpose: 指定された文字列を、RS232Cポートに出力する。
	'* 引数 strSendMessage : 指定された文字列
	'*
	'********************************************************************
	Private Function fncSendString(ByVal strSendMessage As String) As Boolean
		Dim strBuffer As String			'送信データの一時格納場所
		Dim i As Integer				'送信データの長さ
		Dim lpWorkLong As Integer 		'APIに渡す（送出されたデータ長）

		' Every command ends with a carriage return, which is the same terminator fncReceiveString
		' waits for in replies.
		strBuffer = strSendMessage & vbCr
		i = Len(strBuffer)

		g_flgPortOpen = RS232C.WriteFile(g_hComm, strBuffer, i, lpWorkLong, IntPtr.Zero)
		If g_flgPortOpen = False Then
			txtStatus.Text = "送信エラー発生"
		End If
	End Function

	'********************************************************************
	'* Procedure: fncReceiveString()
	'*
	'* Purpose: RS232C経由で受信した文字列をg_messageに格納する
	'*
	'********************************************************************
	Private Function fncReceiveString() As Boolean
		' Cleared first, so a skipped or failed read leaves an empty reply, which callers read as
		' 0 through Val.
		g_message = ""
		' With i = 1, each ReadFile asks for a single byte.
		g_rDATA = Space(1)		'受信データを格納する変数
		Dim i As Integer				'受信データ長
		Dim lpWorkLong As Integer		'APIのための（受信されたデータ長）
		Dim intWaitCounter As Integer	'待機時間カウンタ
		Const MAX_TIMEOUT_COUNTER = 100	'応答待機時間
		i = 1
		intWaitCounter = 0

		' When the previous receive timed out, no read is attempted here. The counter then stays
		' 0, so the last line of this method clears the flag, and the call after this one reads
		' again.
		If g_flgTimeOut = 0 Then	'１度もタイムアウトが起きていなければ
			'返事が返ってくるか、指定時間経過までループ
			Do While (Strings.Right(g_message, 1) <> vbCr)
				'データを受信する
				g_flgPortOpen = RS232C.ReadFile(g_hComm, g_rDATA, i, lpWorkLong, IntPtr.Zero)
				If g_flgPortOpen = False Then 					'データ受信が正常に行われなかったならば
					txtStatus.Text = "受信エラー発生"		'エラーメッセージをステータスバーに送る
					Exit Do							'無限ループから脱出する
				End If
				'正常に受信できていれば
				g_message = g_message & Strings.Left(g_rDATA, lpWorkLong)	'受信データを更なる受信データのためにとっておく
				' The counter counts reads, not time. Reads happen at counter values 0 to 101, so
				' the 102nd read without a carriage return ends the loop and trips the flag below.
				If intWaitCounter > MAX_TIMEOUT_COUNTER Then Exit Do	'時間がたち過ぎていればループから
				'抜け出す
				intWaitCounter = intWaitCounter + 1
			Loop
		End If
		'時間がたち過ぎている場合
		If (intWaitCounter > MAX_TIMEOUT_COUNTER) Then
			g_flgTimeOut = 1		'通信タイムアウトの発生フラグを立てる
			' Polling stays stopped until a button handler or axis click restarts Timer1.
			Timer1.Stop()
			txtStatus.Text = "通信タイムアウト発生"
		End If
		If intWaitCounter <= MAX_TIMEOUT_COUNTER Then g_flgTimeOut = 0	'正常な範囲ならば、タイムアウトを解除する
	End Function

	'********************************************************************
	'* Procedure: fncMoveStage()
	'*
	'* Purpose: ステージの駆動命令を発生する。
	'*
	'********************************************************************
	Private Function fncMoveStage()
		' Cleared before sending, so the flag shows "moving" until the next status poll.
		g_flgStop = False							'停止フラグを落とす
		Select Case g_flgMode						'動作モードにしたがって、処理を分岐
			Case 0									'連続移動モードの時
				' A very large pulse count keeps the axis running until Stop 0 is sent on
				' mouse-up. For axis 2 with values 100, 50 and 1000 moving CW, this sends
				' "Axis2:Unit 0:Selsp 0:LSpeed0 100:Rate0 50:FSpeed0 1000:Pulse 99999999:GO CW".
				' The text boxes go out exactly as typed.
				fncSendString("Axis" & g_iAxis & ":Unit 0" & ":Selsp 0" & ":LSpeed0 " & txtLSpeed.Text & ":Rate0 " & txtRate.Text & ":FSpeed0 " & txtSpeed.Text & ":Pulse 99999999:GO " & g_strDirection)
			Case 1									'ステップに動作モードの時
				' txtStep is sent as typed; fncCheckSpeed does not check it.
				fncSendString("Axis" & g_iAxis & ":Unit 0" & ":Selsp 0" & ":LSpeed0 " & txtLSpeed.Text & ":Rate0 " & txtRate.Text & ":FSpeed0 " & txtSpeed.Text & ":Pulse " & txtStep.Text & ":Go " & g_strDirection)
			Case 2 									'原点復帰モードの時
				' The combo index starts at 0 and the setting starts at 1, so index 0 sends
				' "Memsw0 1". This command goes out before the GO ORG command.
				fncSendString("Axis" & g_iAxis & ":Memsw0 " & (cmbOrg.SelectedIndex + 1))
				fncSendString("Axis" & g_iAxis & ":Unit 0" & ":Selsp 0" & ":LSpeed0 " & txtLSpeed.Text & ":Rate0 " & txtRate.Text & ":FSpeed0 " & txtSpeed.Text & ":GO ORG")
		End Select
	End Function

	'********************************************************************
	'* Procedure: fncGetPosition()
	'*
	'* Purpose: 軸情報メモリ中のポジションを読み込む。
	'*
	'********************************************************************
	Private Function fncGetPosition() As Long
		fncSendString("Axis" & g_iAxis & ":Position?")		'データを送信する
		fncReceiveString()								'データを受信する
		' Val keeps only the leading number of the reply, so "-1500" followed by a carriage return
		' displays as -1500.
		txtPosition.Text = Val(g_message)				'ポジション表示を更新する
	End Function

	'********************************************************************
	'* Procedure: fncSetPosition()
	'*
	'* Purpose: 軸情報メモリに現在ポジションを設定する。
	'*
	'********************************************************************
	Private Function fncSetPosition(ByVal lngPositionData As Long) As Long
		fncSendString("Axis" & g_iAxis & ":Position " & lngPositionData)	'ポジションをセットする命令を送る
	End Function

End Class
