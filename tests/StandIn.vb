'********************************************************************
'* What the tests run the program on: the controller stand-in
'* (stubs/D200Sim) as a child process, and the program's own form,
'* started by its Main on a thread of its own.
'********************************************************************
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Waiting
	'条件が成り立つまで待つ (最大 seconds 秒)
	Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 5) As Boolean
		Dim until As DateTime = DateTime.UtcNow.AddSeconds(seconds)
		Do Until condition()
			If DateTime.UtcNow > until Then Return False
			Thread.Sleep(20)
		Loop
		Return True
	End Function

	Function Here(ByVal name As String) As String
		Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name)
	End Function
End Module

Public Class StandIn
	Implements IDisposable

	Public ReadOnly Link As String = Path.Combine(Path.GetTempPath(), "d200-" & Guid.NewGuid().ToString("N"))
	Private ReadOnly m_lines As New List(Of String)
	Private ReadOnly m_sim As Process

	Public Sub New()
		m_sim = Process.Start(New ProcessStartInfo("mono", """" & Here("D200Sim.exe") & """ " & Link) With {.UseShellExecute = False, .RedirectStandardOutput = True})
		AddHandler m_sim.OutputDataReceived,
			Sub(sender, e)
				SyncLock m_lines
					If e.Data IsNot Nothing Then m_lines.Add(e.Data)
				End SyncLock
			End Sub
		m_sim.BeginOutputReadLine()
		Assert.True(WaitFor(Function() File.Exists(Link)), "the stand-in made no link")
	End Sub

	'スタンドインが受け取ったコマンド行 (from 行目以降)
	Public Function Received(Optional ByVal from As Integer = 0) As List(Of String)
		SyncLock m_lines
			Return m_lines.Skip(from).ToList()
		End SyncLock
	End Function

	Public Function Mark() As Integer
		SyncLock m_lines
			Return m_lines.Count
		End SyncLock
	End Function

	Public Function Gets(ByVal line As String, Optional ByVal from As Integer = 0) As Boolean
		Return WaitFor(Function() Received(from).Contains(line))
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		m_sim.Kill()
		File.Delete(Link)
	End Sub
End Class

Public Class ProgramOnStandIn
	Implements IDisposable

	Public ReadOnly Controller As New StandIn
	Public ReadOnly Form As D200Control_RS232C.D200Control_RS232C

	Public Sub New()
		Environment.SetEnvironmentVariable("COM1", Controller.Link)
		Dim ui As New Thread(AddressOf D200Control_RS232C.D200Control_RS232C.Main) With {.IsBackground = True}
		ui.SetApartmentState(ApartmentState.STA)
		ui.Start()
		Assert.True(WaitFor(Function() Application.OpenForms.OfType(Of D200Control_RS232C.D200Control_RS232C).Any(Function(f) f.Visible), 20), "the window did not open")
		Form = Application.OpenForms.OfType(Of D200Control_RS232C.D200Control_RS232C).First()
	End Sub

	'フォームのスレッドで実行する
	Public Sub Ui(ByVal action As Action)
		Form.Invoke(action)
	End Sub

	Public Function Ctl(ByVal name As String) As Control
		Return Form.Controls.Find(name, True)(0)
	End Function

	Public Function Text(ByVal name As String) As String
		Return Form.Invoke(Function() Ctl(name).Text)
	End Function

	Public Sub SetText(ByVal name As String, ByVal value As String)
		Ui(Sub() Ctl(name).Text = value)
	End Sub

	Public Sub Click(ByVal name As String)
		Ui(Sub() CObj(Ctl(name)).PerformClick())
	End Sub

	'ボタンのマウスダウン/マウスアップ (OnMouseDown, OnMouseUp)
	Public Sub Mouse(ByVal name As String, ByVal what As String)
		Ui(Sub() GetType(Control).GetMethod(what, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
			.Invoke(Ctl(name), New Object() {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)}))
	End Sub

	'********************************************************************
	'* Runs body on the form's thread. Meanwhile each message box that
	'* opens is closed and its text kept, and each time the position
	'* dialog stands open with nothing pending, answer gives what to do
	'* with it. Returns the texts of the message boxes.
	'********************************************************************
	Public Function Answering(ByVal body As Action, Optional ByVal answer As Func(Of dlgSetPosition, Action) = Nothing) As List(Of String)
		Dim messages As New List(Of String)
		Dim pending As Boolean = False
		Dim watch As New Windows.Forms.Timer With {.Interval = 50}
		AddHandler watch.Tick,
			Sub()
				For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
					If Not open.Visible OrElse TypeOf open Is D200Control_RS232C.D200Control_RS232C Then
						Continue For
					ElseIf TypeOf open Is dlgSetPosition Then
						If pending OrElse answer Is Nothing Then Continue For
						Dim act As Action = answer(open)
						pending = True
						open.BeginInvoke(
							Sub()
								act()
								pending = False
							End Sub)
					Else
						'Mono's message box keeps its text in msgbox_text
						messages.Add(open.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(open))
						open.Close()
					End If
				Next
			End Sub
		Ui(Sub()
			   watch.Start()
			   body()
			   watch.Dispose()
		   End Sub)
		Return messages
	End Function

	Public Sub Dispose() Implements IDisposable.Dispose
		'Close would end the process (End), so the window is only hidden.
		Ui(Sub() Form.Hide())
		Controller.Dispose()
	End Sub
End Class
