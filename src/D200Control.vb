''' <summary>
''' A dialog collects a new position in txtNewPosition and reports through the public OK flag
''' whether the user confirmed it. OK is reset to False on Load and set to True only after the value
''' passes the range check. Both buttons hide the form instead of closing it, so the caller can
''' still read OK and the text box afterwards. RS232C only declares kernel32 serial-port functions
''' and the DCB and COMMTIMEOUTS structures they fill or read.
''' </summary>
Public Class dlgSetPosition

    ''' <summary>
    ''' The caller reads this after the dialog is hidden; True means the entered position passed the
    ''' range check.
    ''' </summary>
    Public OK As Boolean
    ''' <summary>
    ''' Used here only for its fncCheckData validation.
    ''' </summary>
    Dim D200Control As New D200Control_RS232C

    'ロード時
    Private Sub dlgSetPosition_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts unconfirmed, so a dialog that is dismissed without pressing OK reports False.
        OK = False
    End Sub

    'キャンセルボタンを押したら
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' OK is left as it is, so Cancel never marks the value as confirmed.
        Me.Hide()
    End Sub

    'OKボタンを押したら
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The allowed range is symmetric, -99999999 to 99999999 (eight digits either way); when
        ' the check returns False the dialog stays open for correction.
        If D200Control.fncCheckData(txtNewPosition, -99999999, 99999999) = False Then
            MessageBox.Show("値の範囲を超えています。")
        Else
            OK = True
            Me.Hide()
        End If
    End Sub
End Class

''' <summary>
''' Handles are typed Integer throughout, matching CreateFile's Integer return so they can be passed
''' straight to the other calls.
''' </summary>
Public Class RS232C
    'HANDLE CreateFile(lpFileName, dwDesiredAccess, dwShareMode, lpSecurityAttributes, dwCreationDisposition, dwFlagsAndAttributes, hTemplateFile)
    Public Structure DCB
        Dim DCBlength As Integer            'sizeof(DCB)
        Dim BaudRate As Integer             '現在のボーレート
        Dim fBitFields As Integer           'この メンバは ビットフィールド値を保持します
        Dim wReserved As Int16              'リザーブされている。0でなければいけない
        Dim XonLim As Int16                 'フロー制御における送信可能となる最小の文字数
        Dim XoffLim As Int16                'フロー制御における文字の受信をとめる時点の最大文字数
        Dim ByteSize As Byte                '送受信したデータのビット数( 5...8 )
        Dim Parity As Byte                  '採用したパリティスキーム
        Dim StopBits As Byte                 'ストップビットの数
        Dim XonChar As Byte                 '受信時/送信時の XON 文字
        Dim XoffChar As Byte                '送信時/受信時の XOFF 文字
        Dim ErrorChar As Byte               'パリティエラー発生時に代わりに置かれる文字
        Dim EofChar As Byte                 'データの終わりを表す文字
        Dim EvtChar As Byte                 'イベントが発生した時に送信する文字
        Dim wReserved2 As Int16             'リザーブされている
    End Structure
    Declare Function GetCommState Lib "kernel32.dll" _
    (ByVal hComm As Integer, _
      ByRef lpDCB As DCB) As Boolean
    Declare Function SetCommState Lib "kernel32.dll" _
    (ByVal hComm As Integer, _
      ByRef lpDCB As DCB) As Boolean
    ''' <summary>
    ''' The CreateFileA alias selects the ANSI entry point, which matches Declare's default ANSI
    ''' marshaling of lpFileName.
    ''' </summary>
    Declare Function CreateFile Lib "kernel32.dll" Alias "CreateFileA" (ByVal lpFileName As String, _
                                      ByVal dwDesiredAccess As Integer, _
                                      ByVal dwShareMode As Integer, _
                                      ByVal lpSecurityAttributes As IntPtr, _
                                      ByVal dwCreationDisposition As Integer, _
                                      ByVal dwFlagsAndAttributes As Integer, _
                                      ByVal hTemplateFile As IntPtr) As Integer
    Declare Function CloseHandle Lib "kernel32.dll" (ByVal hComm As Integer) As Boolean
    Declare Function WriteFile Lib "kernel32.dll" (ByVal hComm As Integer, _
                                      ByVal lpBuffer As String, _
                                      ByVal nNumberOfBytesToWrite As Integer, _
                                      ByRef lpNumberOfBytesWritten As Integer, _
                                      ByVal lpOverlapped As IntPtr) As Boolean

    ''' <summary>
    ''' lpNumberOfBytesRead can come back smaller than nNumberOfBytesToRead when a timeout set
    ''' through SetCommTimeouts expires first.
    ''' </summary>
    Declare Function ReadFile Lib "kernel32.dll" (ByVal hComm As Integer, _
                                      ByVal lpBuffer As String, _
                                      ByVal nNumberOfBytesToRead As Integer, _
                                      ByRef lpNumberOfBytesRead As Integer, _
                                      ByVal lpOverlapped As IntPtr) As Boolean

    ''' <summary>
    ''' Values are milliseconds; a total timeout is multiplier times byte count plus constant, e.g.
    ''' multiplier 10, constant 100 and 20 bytes give 300 ms.
    ''' </summary>
    Structure COMMTIMEOUTS
        Dim ReadIntervalTimeout As Integer
        Dim ReadTotalTimeoutMultiplier As Integer
        Dim ReadTotalTimeoutConstant As Integer
        Dim WriteTotalTimeoutMultiplier As Integer
        Dim WriteTotalTimeoutConstant As Integer
    End Structure

    Declare Function SetCommTimeouts Lib "kernel32.dll" _
    (ByVal hComm As Integer, _
    ByRef lpCommTimeouts As COMMTIMEOUTS) As Boolean

End Class
