'********************************************************************
'* Stand-in of the D212/D220 stage controller, not part of the program.
'* It serves the commands that D200Control_RS232C writes on a
'* pseudo-terminal: D200Sim.exe PATH makes PATH a link to it, and the
'* program reaches it with COM1=PATH. Axes X and Y (1 and 2) exist.
'* Each command line received is printed.
'********************************************************************
Module D200Sim

	Const O_RDWR As Integer = 2
	Const O_NOCTTY As Integer = &H100
	Const LIMIT As Double = 100000		'ハードリミット (CW +, CCW -)

	Declare Function posix_openpt Lib "libc" (ByVal flags As Integer) As Integer
	Declare Function grantpt Lib "libc" (ByVal fd As Integer) As Integer
	Declare Function unlockpt Lib "libc" (ByVal fd As Integer) As Integer
	Declare Function ptsname Lib "libc" (ByVal fd As Integer) As IntPtr
	Declare Function symlink Lib "libc" (ByVal target As String, ByVal linkPath As String) As Integer
	Declare Function OpenFile Lib "libc" Alias "open" (ByVal path As String, ByVal flags As Integer) As Integer
	Declare Function ReadBytes Lib "libc" Alias "read" (ByVal fd As Integer, ByVal buffer As Byte(), ByVal count As IntPtr) As IntPtr
	Declare Function WriteBytes Lib "libc" Alias "write" (ByVal fd As Integer, ByVal buffer As Byte(), ByVal count As IntPtr) As IntPtr

	Class Axis
		Public Values As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
		Public From As Double			'移動開始位置
		Public Target As Double			'移動先 (リミットまで)
		Public Since As DateTime = DateTime.UtcNow
		Public AtOrigin As Boolean		'GO ORG の後

		Function Value(ByVal name As String) As Double
			If Values.ContainsKey(name) Then Return Values(name)
			Return 0
		End Function

		'位置は GO からの経過時間で求める
		Function Position() As Double
			Dim way As Double = Target - From
			Return From + Math.Sign(way) * Math.Min(Math.Abs(way), Value("FSpeed0") * (DateTime.UtcNow - Since).TotalSeconds)
		End Function

		Sub MoveTo(ByVal goal As Double)
			From = Position()
			Target = Math.Max(-LIMIT, Math.Min(LIMIT, goal))
			Since = DateTime.UtcNow
		End Sub
	End Class

	Dim g_axes As New Dictionary(Of Integer, Axis)
	Dim g_iAxis As Integer = 1

	Function AxisOf(ByVal number As Integer) As Axis
		If Not g_axes.ContainsKey(number) Then g_axes(number) = New Axis
		Return g_axes(number)
	End Function

	'1行のコマンドを処理し、問い合わせの応答を返す
	Function Serve(ByVal line As String) As List(Of String)
		Dim replies As New List(Of String)
		For Each part As String In line.Split(":"c)
			Dim words() As String = part.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
			If words.Length = 0 Then Continue For
			Dim key As String = words(0).ToUpperInvariant()
			Dim arg As String = If(words.Length > 1, words(1).ToUpperInvariant(), "")
			Dim ax As Axis = AxisOf(g_iAxis)
			If key.StartsWith("AXIS") Then
				g_iAxis = CInt(Val(key.Substring(4)))
			ElseIf key = "*IDN?" Then
				replies.Add("VALNEMEX,D220")
			ElseIf key = "SB3?" Then
				replies.Add(If(g_iAxis = 1 Or g_iAxis = 2, "1", "0"))
			ElseIf key = "SB1?" Then
				Dim at As Double = ax.Position()
				replies.Add(If(at <> ax.Target, &H40, If(ax.AtOrigin, &H10, If(Math.Abs(at) >= LIMIT, &H2, 0))).ToString())
			ElseIf key = "SB2?" Then
				Dim at As Double = ax.Position()
				replies.Add(((If(at >= LIMIT, 1, 0)) Or (If(at <= -LIMIT, 2, 0))).ToString())
			ElseIf key = "POSITION?" Then
				replies.Add(CLng(Math.Round(ax.Position())).ToString())
			ElseIf key = "POSITION" Then
				ax.From = Val(arg) : ax.Target = ax.From : ax.AtOrigin = False
			ElseIf key = "STOP" Then
				For Each other As Axis In g_axes.Values
					other.MoveTo(other.Position())
				Next
			ElseIf key = "GO" Then
				ax.AtOrigin = (arg = "ORG")
				Select Case arg
					Case "CW" : ax.MoveTo(ax.Position() + ax.Value("Pulse"))
					Case "CCW" : ax.MoveTo(ax.Position() - ax.Value("Pulse"))
					Case "ORG" : ax.MoveTo(0)
				End Select
			ElseIf words.Length = 2 Then
				ax.Values(key) = Val(arg)		'Unit, Selsp, LSpeed0, Rate0, FSpeed0, Pulse, Memsw0
			End If
		Next
		Return replies
	End Function

	Sub Main(ByVal args() As String)
		Dim master As Integer = posix_openpt(O_RDWR Or O_NOCTTY)
		If master < 0 OrElse grantpt(master) <> 0 OrElse unlockpt(master) <> 0 Then
			Console.Error.WriteLine("D200Sim: no pseudo-terminal")
			Environment.Exit(1)
		End If
		Dim slavePath As String = Marshal.PtrToStringAnsi(ptsname(master))
		'相手側も開いたままにして、プログラムがいない間も読み出しが失敗しないようにする
		OpenFile(slavePath, O_RDWR Or O_NOCTTY)
		File.Delete(args(0))
		symlink(slavePath, args(0))
		Console.WriteLine("D200Sim: " & args(0) & " -> " & slavePath)

		Dim buffer(255) As Byte
		Dim line As New System.Text.StringBuilder
		Do
			Dim count As Integer = ReadBytes(master, buffer, New IntPtr(buffer.Length)).ToInt32()
			If count <= 0 Then Exit Do
			For i As Integer = 0 To count - 1
				If buffer(i) <> 13 Then
					line.Append(ChrW(buffer(i)))
					Continue For
				End If
				Console.WriteLine(line.ToString())
				For Each reply As String In Serve(line.ToString())
					Dim bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(reply & vbCr)
					WriteBytes(master, bytes, New IntPtr(bytes.Length))
				Next
				line.Clear()
			Next
		Loop
	End Sub

End Module
