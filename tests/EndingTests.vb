'********************************************************************
'* The jobs that end the process (End): the built program runs as a
'* child process under the same display, driven with xdotool. The form
'* of the other tests is hidden by then, or not yet started.
'********************************************************************
Public Class EndingTests

	Private Shared Function Run(ByVal com1 As String) As Process
		Dim info As New ProcessStartInfo("mono", """" & Here("D200ControlRS232C.exe") & """") With {.UseShellExecute = False}
		info.EnvironmentVariables("COM1") = com1
		Return Process.Start(info)
	End Function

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
		'通信に失敗しました。 and then ポート１にD200シリーズコントローラを接続してください each wait for OK
		For Each box As Integer In {1, 2}
			Assert.False(program.WaitForExit(3000), "ended before message box " & box)
			XDo("key Return")
		Next
		Assert.True(program.WaitForExit(10000))
	End Sub

End Class
