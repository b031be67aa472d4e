'********************************************************************
'* The jobs that end the process (End): the built program runs as a
'* child process under the same display, driven with xdotool. The form
'* of the other tests is hidden by then, or not yet started.
'********************************************************************
Public Class EndingTests
	Implements IDisposable

	Private ReadOnly m_programs As New List(Of Process)

	Private Function Run(ByVal com1 As String) As Process
		Dim info As New ProcessStartInfo("mono", """" & Here("D200ControlRS232C.exe") & """") With {.UseShellExecute = False}
		info.EnvironmentVariables("COM1") = com1
		m_programs.Add(Process.Start(info))
		Return m_programs.Last()
	End Function

	'a program that a failed test left running would stand in the way of the next
	Public Sub Dispose() Implements IDisposable.Dispose
		For Each program As Process In m_programs
			If Not program.HasExited Then program.Kill()
		Next
	End Sub

	Private Shared Function XDo(ByVal args As String) As String
		Dim info As New ProcessStartInfo("timeout", "15 xdotool " & args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
		Using tool As Process = Process.Start(info)
			Dim output As String = tool.StandardOutput.ReadToEnd()
			tool.WaitForExit()
			Return output.Trim()
		End Using
	End Function

	<Fact>
	Public Sub Close_StopsTheStageAndEnds()
		Using controller As New StandIn
			Dim program As Process = Run(controller.Link)
			Dim window As String = XDo("search --sync --onlyvisible --name D212/220")
			Dim size() As String = XDo("getwindowgeometry " & window).Split(" "c).Last().Split("x"c)
			'閉じる: (376, 8) to (464, 32) on the 472 x 261 client, scaled as the window is
			XDo(String.Format("mousemove --window {0} {1} {2} click 1", window, 420 * CInt(size(0)) \ 472, 20 * CInt(size(1)) \ 261))
			Assert.True(program.WaitForExit(10000))
			Assert.True(controller.Gets("Stop 0"))
		End Using
	End Sub

	<Fact>
	Public Sub Start_WithoutAController_TellsTwiceAndEnds()
		Dim program As Process = Run("/nonexistent/d200")
		'通信に失敗しました。 and then ポート１にD200シリーズコントローラを接続してください, each waiting for its OK
		Dim button As String = ""
		For Each box As Integer In {1, 2}
			Dim last As String = button
			Assert.True(WaitFor(Function()
									button = XDo("search --onlyvisible --name ^OK$")
									Return button <> "" AndAlso button <> last
								End Function, 15), "no message box " & box)
			Assert.False(program.HasExited, "ended before message box " & box)
			XDo("key Return")
		Next
		Assert.True(program.WaitForExit(10000))
	End Sub

End Class
