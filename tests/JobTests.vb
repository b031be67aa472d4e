'********************************************************************
'* One short test a job of the window, through the program's own form
'* (started by its Main) on the kernel32 replacement and the
'* controller stand-in.
'********************************************************************
Public Class JobTests
	Implements IClassFixture(Of ProgramOnStandIn)

	Private ReadOnly p As ProgramOnStandIn
	Private ReadOnly controller As StandIn

	Public Sub New(ByVal program As ProgramOnStandIn)
		p = program
		controller = program.Controller
		'各テストは X 軸、連続移動、既定の速度から始める
		p.SetText("txtLSpeed", "100")
		p.SetText("txtRate", "10")
		p.SetText("txtSpeed", "1000")
		p.Click("rbtContinueMode")
		p.Click("rbtAxisX")
	End Sub

	Private Function Position() As Long
		' CLng throws if the field holds no number, which fails the test at that point.
		Return CLng(p.Text("txtPosition"))
	End Function

	Private Sub Press(ByVal button As String)
		' Buttons are pressed through OnMouseDown and OnMouseUp, called by reflection rather than
		' through Click, so a press is this pair in this order.
		p.Mouse(button, "OnMouseDown")
		p.Mouse(button, "OnMouseUp")
	End Sub

	<Fact>
	Public Sub Start_OpensOnTheStandIn()
		Assert.True(p.Form.Visible)
		Assert.Contains("*IDN?", controller.Received())
		Assert.Equal("ORG 1", p.Text("cmbOrg"))		'set only after the identity check
		Dim stty As Process = Process.Start(New ProcessStartInfo("stty", "-F " & controller.Link & " speed") With {.UseShellExecute = False, .RedirectStandardOutput = True})
		Assert.Equal("9600", stty.StandardOutput.ReadToEnd().Trim())		'SetCommState took
	End Sub

	<Fact>
	Public Sub Axis_AddressesTheChosenAxisAndRefusesOneTheControllerLacks()
		Dim mark As Integer = controller.Mark()
		p.Click("rbtAxisY")
		Assert.True(controller.Gets("Axis2:SB3?", mark))
		Assert.Equal("停止", p.Text("txtStatus"))
		mark = controller.Mark()
		p.Click("rbtAxisZ")
		Assert.Equal("軸選択不可能", p.Text("txtStatus"))
		Assert.DoesNotContain("Axis3:SB1?", controller.Received(mark))
	End Sub

	<Fact>
	Public Sub Monitoring_ShowsMovingThenStoppedWithThePosition()
		p.Click("rbtStepMode")
		p.SetText("txtStep", "500")
		Dim start As Long = Position()
		Press("btnCCW")
		Assert.Equal("動作中", p.Text("txtStatus"))
		'the timer goes on polling by itself
		Assert.True(WaitFor(Function() p.Text("txtStatus") = "停止"))
		Assert.Equal(start + 500, Position())
	End Sub

	<Fact>
	Public Sub DriveMode_SetsCaptionsAndInputs()
		' Invoke runs the join on the form's thread, and the two Booleans come out as True or
		' False.
		Dim shown As Func(Of String) = Function() p.Form.Invoke(Function() String.Join("|", p.Ctl("btnCCW").Text, p.Ctl("btnCW").Text, p.Ctl("txtStep").Enabled, p.Ctl("cmbOrg").Enabled))
		p.Click("rbtStepMode")
		Assert.Equal("<  (+)|(-)  >|True|False", shown())
		p.Click("rbtOrgMode")
		Assert.Equal("原点復帰開始|原点復帰開始|False|True", shown())
		p.Click("rbtContinueMode")
		Assert.Equal("<<<|>>>|False|False", shown())
	End Sub

	<Fact>
	Public Sub ContinuousMove_RunsWhileAButtonIsHeld()
		Dim start As Long = Position()
		Dim mark As Integer = controller.Mark()
		p.Mouse("btnCCW", "OnMouseDown")		'"<<<" drives CW
		Assert.True(controller.Gets("Axis1:Unit 0:Selsp 0:LSpeed0 100:Rate0 10:FSpeed0 1000:Pulse 99999999:GO CW", mark))
		Thread.Sleep(300)
		p.Mouse("btnCCW", "OnMouseUp")
		Assert.True(controller.Gets("Stop 0", mark))
		Dim stopped As Long = Position()
		Assert.InRange(stopped, start + 100, start + 5000)
		Thread.Sleep(300)
		Assert.Equal(stopped, Position())
		mark = controller.Mark()
		Press("btnCW")							'">>>" drives CCW
		Assert.True(controller.Gets("Axis1:Unit 0:Selsp 0:LSpeed0 100:Rate0 10:FSpeed0 1000:Pulse 99999999:GO CCW", mark))
	End Sub

	'速い駆動速度でステップ移動する
	Private Sub StepBy(ByVal pulses As Long, ByVal button As String)
		p.Click("rbtStepMode")
		p.SetText("txtSpeed", "999999")
		p.SetText("txtStep", CStr(pulses))
		Press(button)
	End Sub

	<Fact>
	Public Sub StepMove_AddsOrTakesOffThePulsesAndStopsAtTheLimit()
		Dim start As Long = Position()
		StepBy(1000, "btnCCW")					'"<  (+)"
		Assert.True(WaitFor(Function() Position() = start + 1000))
		StepBy(1000, "btnCW")					'"(-)  >"
		Assert.True(WaitFor(Function() Position() = start))
		StepBy(300000, "btnCCW")
		Assert.True(WaitFor(Function() p.Text("txtStatus") = "ＣＷリミット検出"))
		Assert.Equal(100000, Position())
		StepBy(100000 - start, "btnCW")
		Assert.True(WaitFor(Function() Position() = start))
	End Sub

	<Fact>
	Public Sub OriginReturn_SendsTheMethodAndReturnsToZero()
		Dim start As Long = Position()
		StepBy(500, "btnCCW")
		Assert.True(WaitFor(Function() Position() = start + 500))
		p.Click("rbtOrgMode")
		' Index 2 is expected to go out as Memsw0 3.
		p.Ui(Sub() CType(p.Ctl("cmbOrg"), ComboBox).SelectedIndex = 2)
		Dim mark As Integer = controller.Mark()
		Press("btnCW")
		Assert.True(controller.Gets("Axis1:Memsw0 3", mark))
		Assert.True(controller.Gets("Axis1:Unit 0:Selsp 0:LSpeed0 100:Rate0 10:FSpeed0 999999:GO ORG", mark))
		Assert.True(WaitFor(Function() p.Text("txtStatus") = "原点検出"))
		Assert.Equal(0, Position())
	End Sub

	<Fact>
	Public Sub SpeedCheck_NamesTheFirstBadFieldWithinInclusiveBounds()
		p.Click("rbtStepMode")					'in step mode a press only checks; the move waits for the release
		Dim press As Func(Of List(Of String)) = Function() p.Answering(Sub() p.Mouse("btnCCW", "OnMouseDown"))
		' For each field, the first value is refused and the next one passes: 0 and 1 for the
		' initial speed, 10000 and 9999 for the rate, 1000000 and 999999 for the drive speed. Each
		' step mends the previous field, so that only the next field is wrong.
		p.SetText("txtLSpeed", "0")
		Assert.Equal({"初速度が不正です。"}, press())
		p.SetText("txtLSpeed", "1")
		p.SetText("txtRate", "10000")
		Assert.Equal({"加減速レートが不正です。"}, press())
		p.SetText("txtRate", "9999")
		p.SetText("txtSpeed", "1000000")
		Assert.Equal({"駆動速度が不正です。"}, press())
		p.SetText("txtSpeed", "999999")
		Assert.Empty(press())
		'a refused press sends no move: in step mode on its release, in continuous mode at once
		p.SetText("txtLSpeed", "abc")
		Dim mark As Integer = controller.Mark()
		p.Answering(Sub()
						Me.Press("btnCCW")
						p.Click("rbtContinueMode")
						Me.Press("btnCCW")
						Me.Press("btnCW")
					End Sub)
		Assert.True(WaitFor(Function() controller.Received(mark).FindAll(Function(line) line = "Stop 0").Count = 2))
		Assert.DoesNotContain(controller.Received(mark), Function(line) line.ToUpper().Contains(":GO "))
	End Sub

	<Fact>
	Public Sub Stop_HaltsAContinuousMove()
		p.Mouse("btnCCW", "OnMouseDown")
		' The sleep lets the continuous move get under way before Stop is clicked.
		Thread.Sleep(200)
		Dim mark As Integer = controller.Mark()
		p.Click("btnStop")
		Assert.True(controller.Gets("Stop 0", mark))
		Assert.Equal("停止", p.Text("txtStatus"))
		Dim stopped As Long = Position()
		Thread.Sleep(300)
		Assert.Equal(stopped, Position())
	End Sub

	'ダイアログに値を入れてボタンを押す
	Private Shared Function Answer(ByVal value As String, ByVal button As String) As Func(Of dlgSetPosition, Action)
		' Answering calls the returned function with the open dialog, then runs the resulting
		' action later on the dialog's thread through BeginInvoke.
		Return Function(dlg) Sub() Fill(dlg, value, button)
	End Function

	Private Shared Sub Fill(ByVal dlg As dlgSetPosition, ByVal value As String, ByVal button As String)
		dlg.Controls.Find("txtNewPosition", True)(0).Text = value
		' CObj lets PerformClick be called late-bound on whatever control the name finds.
		CObj(dlg.Controls.Find(button, True)(0)).PerformClick()
	End Sub

	'Mono leaves the owner disabled when a modal dialog ends by Hide, which Windows does not
	Private Function SetPositionWith(ByVal answer As Func(Of dlgSetPosition, Action)) As List(Of String)
		Try
			Return p.Answering(Sub() p.Click("btnSetPosition"), answer)
		Finally
			' This sits in Finally so that a failed assertion still leaves the form usable for the
			' next test.
			p.Ui(Sub() p.Form.Enabled = True)
		End Try
	End Function

	<Fact>
	Public Sub SetPosition_SendsAValueInRangeAndKeepsTheDialogOtherwise()
		Dim mark As Integer = controller.Mark()
		Assert.Empty(SetPositionWith(Answer("1234", "btnOK")))
		Assert.True(controller.Gets("Position 1234", mark))
		Assert.Equal(1234, Position())

		mark = controller.Mark()
		Dim seen As New List(Of String)
		Dim messages As List(Of String) = SetPositionWith(
			Function(dlg)
				' dlg.OK is recorded at each opening; it is False both times, because the first
				' value is refused and the second answer cancels.
				seen.Add("open, OK " & dlg.OK)
				' The first opening gets an out-of-range value, which brings the message and
				' leaves the dialog open; the second gets Cancel, which closes it.
				Return If(seen.Count = 1, Answer("100000000", "btnOK"), Answer("5", "btnCancel"))(dlg)
			End Function)
		Assert.Equal({"値の範囲を超えています。"}, messages)
		Assert.Equal({"open, OK False", "open, OK False"}, seen)
		Thread.Sleep(300)
		Assert.DoesNotContain(controller.Received(mark), Function(line) line.StartsWith("Position "))
	End Sub

End Class
