Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Net
Imports System.Net.Sockets

Public Class Form1

    ''' <summary>
    ''' Holds the socket opened by UDPStart and stays Nothing until a port has been bound.
    ''' Form1_FormClosed closes it only when it is not Nothing.
    ''' </summary>
    Dim udpClient As UdpClient = Nothing
    ''' <summary>
    ''' Each of the ten characters stands for one setting, read in Form1_Load and rewritten by the
    ''' matching handler: 0 F/N full name, 1 Q/C QTH or city, 2 "1"/N keep Remarks1, 3 "2"/N keep
    ''' Remarks2, 4–6 combined codes for CheckBox7–9, 7 J/E/N QSL choice, 8 A/N auto send, 9 UTC/JST
    ''' combo index. The handlers cut at fixed offsets up to 10, so the string must keep at least
    ''' ten characters.
    ''' </summary>
    Private Const DEFAULT_OPTION_DATA1 As String = "NCNNNNNEA2"
    ''' <summary>
    ''' Layout of the second option string: characters 0–1 are TextBox2 (padded to two), 2 is C/N
    ''' for CheckBox11, 3 is the first character of TextBox1, and 4 is Y/N for CheckBox12.
    ''' </summary>
    Private Const DEFAULT_OPTION_DATA2 As String = "JENNN"

    ' 各WindowsメッセージのDecimal値
    '------------------------------------------------------------------------------------------------>>
    Const BM_CLICK As UInteger = &HF5UI
    ''' <summary>
    ''' Managed copy of the Win32 COPYDATASTRUCT sent with WM_COPYDATA. Here dwData carries the
    ''' numeric field code, cbData the byte count including any terminating NUL, and lpData points
    ''' to the bytes.
    ''' </summary>
    Public Structure COPYDATASTRUCT
        Public dwData As IntPtr
        Public cbData As Integer
        Public lpData As IntPtr
    End Structure

    Public Const WM_COPYDATA As UInteger = &H4AUI
    Public Const WM_USER As UInteger = &H400UI
    Public Const WM_COMMAND As UInteger = &H111UI

    Public Declare Ansi Function FindWindow Lib "user32" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As IntPtr
    Public Declare Ansi Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hwndParent As IntPtr, ByVal hwndChildAfter As IntPtr, ByVal lpszClass As String, ByVal lpszWindow As String) As IntPtr
    Public Declare Ansi Function SendMessageA Lib "user32" (ByVal hwnd As IntPtr, ByVal wMsg As UInteger, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    ''' <summary>
    ''' Same entry point as SendMessageA, but lParam is declared ByRef. The marshaller therefore
    ''' passes a pointer to the COPYDATASTRUCT, which is what WM_COPYDATA expects in lParam.
    ''' </summary>
    Public Declare Ansi Function SendMessageB Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As UInteger, ByVal wParam As IntPtr, ByRef lParam As COPYDATASTRUCT) As IntPtr
    Public Declare Ansi Function GetWindowText Lib "user32" Alias "GetWindowTextW" (ByVal hWnd As IntPtr, ByVal lpString As StringBuilder, ByVal nMaxCount As Integer) As Integer
    Public Declare Ansi Function GetMenu Lib "user32" (ByVal hWnd As IntPtr) As IntPtr
    Public Declare Ansi Function GetSubMenu Lib "user32" (ByVal hMenu As IntPtr, ByVal nPos As Integer) As IntPtr
    Public Declare Ansi Function GetMenuItemID Lib "user32" (ByVal hMenu As IntPtr, ByVal nPos As Integer) As UInteger
    Public Declare Ansi Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As UInteger)

    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Ansi, SetLastError:=True)>
    Private Shared Function SendMessage(ByVal hwnd As IntPtr, ByVal wMsg As UInteger, ByVal wParam As IntPtr, ByRef lParam As COPYDATASTRUCT) As IntPtr
    End Function

    ''' <summary>
    ''' Step of the Timer1 state machine: 0 checks the port, 1 detects the helper window, 2 waits
    ''' for the TThwin window and opens UDP, 3 parses queued data, and 4 sends automatically.
    ''' </summary>
    Private stage As Integer
    Private ssUTC As String
    Private ssJSTDate As String
    Private ssJSTTime As String
    ''' <summary>
    ''' Date separator used to build the yy/mm/dd text, and the "&gt;" that closes a tag header such
    ''' as "&lt;CALL:5&gt;".
    ''' </summary>
    Dim sss5 As String = "/"
    Dim sssZ As String = ">"
    Dim OptionData1 As String
    Dim OptionData2 As String
    ''' <summary>
    ''' Selected UTC/JST mode: 0 keeps UTC, 1 always converts to local time, and 2 converts only
    ''' when the parsed call is domestic (DXflg False).
    ''' </summary>
    Dim UtJs As Integer
    ''' <summary>
    ''' UTC date and time parts parsed from the QSO_DATE_OFF and TIME_OFF fields. UTCtoJST reads
    ''' them back when a conversion is wanted.
    ''' </summary>
    Dim ssUYear As Integer
    Dim ssUMonth As Integer
    Dim ssUDate As Integer
    Dim ssUHour As Integer
    Dim ssUMin As Integer
    Dim ssUSec As Integer
    ''' <summary>
    ''' Filled by WndProc when a WM_COPYDATA reply with dwData 1 arrives. SendtoHamlog clears each
    ''' one before sending a request and polls it with WaitForValue.
    ''' </summary>
    Dim HamName As String = ""
    Dim HamQth As String = ""
    ''' <summary>
    ''' Index of the checked QSL radio button (0, 1 or 2). SendtoHamlog maps it to "J", the TextBox2
    ''' text, or "N".
    ''' </summary>
    Dim BtnNo As Integer
    ''' <summary>
    ''' True when the first two characters of the parsed call fall outside the domestic prefix
    ''' ranges. It picks the domestic or the DX branch in SendtoHamlog.
    ''' </summary>
    Dim DXflg As Boolean
    ''' <summary>
    ''' Set True only at the end of Form1_Load. Stage 0 will not move on until it is set.
    ''' </summary>
    Dim UDPSet As Boolean
    ''' <summary>
    ''' Ensures the "set the port and restart" box is shown once, not on every one-second tick.
    ''' </summary>
    Dim ShowCount As Integer = 0
    ''' <summary>
    ''' The received message currently being worked on. String.Empty means the next tick should pull
    ''' a new message from udpQueue. Clearing it (send, Clear button, parse error) releases the
    ''' slot.
    ''' </summary>
    Dim ssUDP As String
    ''' <summary>
    ''' Written by ReceiveCallback on a thread-pool thread and read by Timer1_Tick on the UI thread.
    ''' A ConcurrentQueue is used because the producer and the consumer run on different threads.
    ''' </summary>
    Dim udpQueue As New System.Collections.Concurrent.ConcurrentQueue(Of String) ' 受信スレッドから渡す受信データー
    ''' <summary>
    ''' Kept False while Form1_Load writes the stored port into PortNum, so that PortNum_TextChanged
    ''' does not ask for a restart during startup.
    ''' </summary>
    Dim Portset As Boolean = False
    ''' <summary>
    ''' Raw Option1 and Option2 registry strings. Either one is Nothing when the value is absent or
    ''' not a string.
    ''' </summary>
    Dim Keyss As String
    Dim Keysl As String
    ''' <summary>
    ''' Parallel arrays filled from Jccg.csv: code(i) is the first column and QTH(i) the second
    ''' column of line i.
    ''' </summary>
    Dim code() As String
    Dim QTH() As String
    ''' <summary>
    ''' Highest valid index into code and QTH, which is the line count minus one, not the count
    ''' itself.
    ''' </summary>
    Dim jccgCount As Integer = 0

    ''' <summary>
    ''' CreateSubKey opens the key if it exists and creates it otherwise, returning it writable for
    ''' the save routines. The load routines use OpenSubKey instead, so a missing key simply leaves
    ''' the defaults.
    ''' </summary>
    Private Function GetRegistryKey() As RegistryKey
        ' レジストリキーを取得または作成
        Return Registry.CurrentUser.CreateSubKey("Software\SYDARA\LinkerUDP")
    End Function
    ''' <summary>
    ''' Round-trips the text through the system default ANSI code page. Characters that the code
    ''' page cannot hold come back as the encoder's replacement character, so the result can differ
    ''' from the input.
    ''' </summary>
    Function ConvertUnicodeToANSI(ByVal unicodeString As String) As String
        ' 入力のUnicode文字列をバイト配列に変換
        Dim unicodeBytes() As Byte = System.Text.Encoding.Unicode.GetBytes(unicodeString)

        ' ANSIエンコーディングに変換
        Dim ansiBytes() As Byte = System.Text.Encoding.Convert(System.Text.Encoding.Unicode, System.Text.Encoding.Default, unicodeBytes)

        ' バイト配列をANSI文字列に変換
        Dim ansiString As String = System.Text.Encoding.Default.GetString(ansiBytes)

        Return ansiString
    End Function
    ''' <summary>
    ''' Restores the saved bounds. Any single missing value falls back to the form's current value
    ''' for that edge, and a missing key leaves the form untouched.
    ''' </summary>
    Private Sub LoadWindowSettings()
        Try
            Using regKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\SYDARA\LinkerUDP")
                If regKey IsNot Nothing Then
                    ' レジストリからウィンドウの設定をロードするコード
                    Dim Left As Integer = CInt(regKey.GetValue("Left", Me.Left))
                    Dim Top As Integer = CInt(regKey.GetValue("Top", Me.Top))
                    Dim Width As Integer = CInt(regKey.GetValue("Width", Me.Width))
                    Dim Height As Integer = CInt(regKey.GetValue("Height", Me.Height))
                    ' ウィンドウの開始位置を手動に設定
                    StartPosition = FormStartPosition.Manual
                    ' ウィンドウの位置とサイズを設定
                    Bounds = New Rectangle(Left, Top, Width, Height)
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show("ウィンドウの設定の読み込み中にエラーが発生しました。" & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the two option strings into Keyss and Keysl. Form1_Load validates their lengths before
    ''' using them.
    ''' </summary>
    Private Sub LoadStringSettings()
        Try
            Using regKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\SYDARA\LinkerUDP")
                If regKey IsNot Nothing Then
                    ' 文字列型の設定をロード
                    Keyss = TryCast(regKey.GetValue("Option1"), String)
                    Keysl = TryCast(regKey.GetValue("Option2"), String)

                End If
            End Using
        Catch ex As Exception
            MessageBox.Show("文字列の設定の読み込み中にエラーが発生しました。" & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Startup order matters: window bounds, then the default option strings, then the stored
    ''' options, then the check boxes that mirror each character, then the combo, then the CSV
    ''' table, and only then Timer1. A missing CSV returns before the timer starts, so the state
    ''' machine never runs.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' レジストリからのロード
        LoadWindowSettings()

        Dim filePath As String
        Dim lines() As String

        ' Defaults are assigned first so that a stored value that is missing or shorter than the
        ' limits checked below leaves every setting at its default.
        OptionData1 = DEFAULT_OPTION_DATA1
        OptionData2 = DEFAULT_OPTION_DATA2

        LoadStringSettings()

        ' A stored Option1 is ten option characters followed by the port digits that
        ' Form1_FormClosed appended. For example, "NCNNNNNEA22237" gives options "NCNNNNNEA2" and
        ' port "2237".
        If Not String.IsNullOrEmpty(Keyss) AndAlso Keyss.Length >= 10 Then
            OptionData1 = Keyss.Substring(0, 10)
            If Keyss.Length > 10 Then
                ' 10文字目以降にポート番号が含まれている
                Portset = False
                PortNum.Text = Keyss.Substring(10)
                Portset = True
            End If
        End If

        ' オプションデータの初期化
        If OptionData1.Length >= 1 Then ' 1文字目 F/N
            Dim isFull As Boolean = (OptionData1(0) = "F")
            CheckBox1.Checked = isFull
            CheckBox2.Checked = Not isFull
        End If

        If OptionData1.Length >= 2 Then    '# 2番目の文字 (C:City / Q:QTH)
            Dim isQth As Boolean = (OptionData1(1) = "Q")
            CheckBox3.Checked = isQth
            CheckBox4.Checked = Not isQth
        End If

        If OptionData1.Length >= 3 Then    '# 3文字目 1 1:Always / N No
            ' Only "1" ticks CheckBox5. Any other character, including the default "N", leaves it
            ' cleared.
            Select Case OptionData1(2)
                Case "1"
                    CheckBox5.Checked = True
                Case Else
                    CheckBox5.Checked = False
            End Select
        End If
        If OptionData1.Length >= 4 Then    '# 4文字目 2 2:Always / N No
            Select Case OptionData1(3)
                Case "2"
                    CheckBox6.Checked = True
                Case Else
                    CheckBox6.Checked = False
            End Select
        End If

        ' Position 4 holds CheckBox7's combined code. O = 7+8+9, P = 7+8, Q = 7+9, R = 7 only, S =
        ' 8+9, T = 8 only, U = 9 only, V = none. This case list is the set of codes in which box 7
        ' is ticked; "C" is also accepted.
        If OptionData1.Length >= 5 Then '# 5番目の文字 (C? C:CQ/ 9:No)
            Select Case OptionData1(4)
                Case "C", "O", "P", "Q", "R" '-- CQ
                    CheckBox7.Checked = True
                Case Else
                    CheckBox7.Checked = False
            End Select
        End If

        ' Position 5 uses the same code table but is tested for box 8: O, P, S and T include it,
        ' and "1" is also accepted.
        If OptionData1.Length >= 6 Then
            Select Case OptionData1(5)   '#1文字目選択
                Case "1", "O", "P", "S", "T"
                    CheckBox8.Checked = True
                Case Else
                    CheckBox8.Checked = False
            End Select
        End If

        ' Position 6 is tested for box 9: O, Q, S and U include it, and "2" is also accepted.
        If OptionData1.Length >= 7 Then
            Select Case OptionData1(6)   '#2文字目選択
                Case "2", "O", "Q", "S", "U"
                    CheckBox9.Checked = True
                Case Else
                    CheckBox9.Checked = False
            End Select
        End If


        ' Any character other than J or E selects the third radio button. Its handler then stores
        ' "N" here and sets BtnNo to 2.
        If OptionData1.Length >= 8 Then  '# 8文字目 QSL選択
            Select Case OptionData1(7)
                Case "J"
                    RadioButton1.Checked = True
                Case "E"
                    RadioButton2.Checked = True
                Case Else
                    RadioButton3.Checked = True

            End Select
        End If

        If OptionData1.Length >= 9 Then  ' #AUTO_SEND CheckBox10
            ' "A" turns auto send on. The manual send button is disabled while auto is on, because
            ' stage 4 sends by itself.
            CheckBox10.Checked = If(OptionData1(8) = "A", True, False)
            Button3.Enabled = Not CheckBox10.Checked
        End If

        ' Items are added only when the list is empty, so items defined in the designer are not
        ' duplicated.
        If ComboUTCJST.Items.Count = 0 Then
            ComboUTCJST.Items.Add("UTC")
            ComboUTCJST.Items.Add("JST")
            ComboUTCJST.Items.Add("UTC/JST")
        End If

        ' The tenth character must be a single digit from 0 to 2 to select an item. Anything else
        ' leaves the combo selection as it was.
        If OptionData1.Length >= 10 Then  ' #ComboUTCJST int

            Dim utcChar As Char = OptionData1(9)
            If Char.IsDigit(utcChar) Then
                UtJs = Integer.Parse(utcChar.ToString())
                If UtJs >= 0 AndAlso UtJs <= 2 Then
                    ComboUTCJST.SelectedIndex = UtJs
                End If
            End If

        End If

        ' Only the first five characters are mapped onto controls, but the whole stored string is
        ' kept as OptionData2.
        If Not String.IsNullOrEmpty(Keysl) AndAlso Keysl.Length >= 5 Then
            OptionData2 = Keysl
            TextBox2.Text = OptionData2.Substring(0, 2)
            CheckBox11.Checked = If(OptionData2(2) = "C", True, False)
            TextBox1.Text = OptionData2(3).ToString()
            CheckBox12.Checked = If(OptionData2(4) = "Y", True, False)
        End If

        ' Jccg.csv is read from the executable's folder. Each line is expected to be "code,name",
        ' and only the first two comma-separated fields are used.
        filePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Jccg.csv")
        ' ファイルが存在するか確認して読み込み
        If Not File.Exists(filePath) Then
            MessageBox.Show("JCCG.csv読み込み中にエラーが発生しました。")
            Return
        End If

        lines = File.ReadAllLines(filePath, Encoding.UTF8)
        ' Both arrays are sized to the line count. A line with fewer than two fields gets empty
        ' strings, so index i still matches line i.
        ReDim code(lines.Length - 1)
        ReDim QTH(lines.Length - 1)
        For i As Integer = 0 To lines.Length - 1
            Dim parts = lines(i).Split(","c)
            If parts.Length >= 2 Then
                code(i) = parts(0).Trim()
                QTH(i) = parts(1).Trim()
            Else
                code(i) = ""
                QTH(i) = ""
            End If
            ' After the loop this holds lines.Length - 1, the last index that the lookup loop in
            ' SendtoHamlog may read.
            jccgCount = i
        Next

        ' Starts the state machine at stage 0 with a one-second tick. UDPSet lets stage 0 move on
        ' once the port text is present.
        stage = 0
        Timer1.Interval = 1000 ' 1000ms間隔でタイマーを設定
        Timer1.Enabled = True
        UDPSet = True

    End Sub

    ''' <summary>
    ''' Binds a UdpClient to the PortNum port on all local addresses and starts the receive loop. A
    ''' non-numeric port or a failed bind (for example, a port already in use) only shows a message,
    ''' and no socket is kept open.
    ''' </summary>
    Private Sub UDPStart()

        Dim port As Integer

        ' ポート番号の検証
        If Not Integer.TryParse(PortNum.Text, port) Then
            MessageBox.Show("ポート番号が正しくありません。")
            Exit Sub
        End If

        Try
            Dim localEndPoint As New IPEndPoint(IPAddress.Any, port)
            udpClient = New UdpClient(localEndPoint)

            ' 非同期受信の開始
            udpClient.BeginReceive(AddressOf ReceiveCallback, udpClient)
            stage = 3

        Catch ex As Exception
            MessageBox.Show("UDP受信の開始に失敗しました。" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread, not the UI thread. It therefore touches no controls and only
    ''' enqueues the text for Timer1_Tick. Each successful receive re-arms the next BeginReceive,
    ''' which keeps the loop going.
    ''' </summary>
    Private Sub ReceiveCallback(ar As IAsyncResult)
        Dim client As UdpClient = TryCast(ar.AsyncState, UdpClient)

        ' Nothing チェックを追加
        If client IsNot Nothing Then
            Dim remoteEndPoint As IPEndPoint = Nothing
            Dim receivedBytes As Byte()
            Dim message As String = ""
            Try
                ' EndReceive returns the datagram bytes and fills remoteEndPoint with the sender.
                ' The payload is decoded as UTF-8.
                receivedBytes = client.EndReceive(ar, remoteEndPoint)
                message = Encoding.UTF8.GetString(receivedBytes)
            Catch ex As SocketException
                ' ソケットエラーを処理する
                Console.WriteLine("受信エラー: {0} (コード: {1})", ex.Message, ex.ErrorCode)
                ' Returning from any of these catches skips the BeginReceive below, so receiving
                ' stops until the program restarts.
                Return
            Catch ex As ObjectDisposedException
                ' ソケットがすでに閉じられている場合のエラーを処理する
                Console.WriteLine("UDPソケットはすでに閉じられています。")
                Return
            Catch ex As Exception
                ' 他の一般的なエラーを処理する
                Console.WriteLine("受信中に予期しないエラー: " & ex.Message)
                Return
            End Try

            ' 受信したデータを処理
            udpQueue.Enqueue($"[{remoteEndPoint.Address}:{remoteEndPoint.Port}] > {message}")

            ' 次の受信を開始
            Try
                client.BeginReceive(AddressOf ReceiveCallback, client)
            Catch ex As Exception
                ' 次の受信開始時にエラーがあれば処理する
                Console.WriteLine("次の受信開始時にエラー: " & ex.Message)
            End Try
        End If
    End Sub

    ' Windowsメッセージの受信処理
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' Handles the replies that other windows send to this form. WM_COPYDATA text fills
        ' HamName/HamQth, and WM_USER shows its lParam number in the call box. All messages are
        ' then passed on to the base WndProc.
        Dim cds As COPYDATASTRUCT
        Dim data() As Byte
        Dim MSGstr As String
        Dim reason As Long

        Select Case m.Msg
            Case WM_COPYDATA
                ' COPYDATASTRUCT構造体を取得
                cds = DirectCast(Marshal.PtrToStructure(m.LParam, GetType(COPYDATASTRUCT)), COPYDATASTRUCT)
                ' dataをシフトＪＩＳでデコード
                ReDim data(cds.cbData - 1)
                Marshal.Copy(cds.lpData, data, 0, cds.cbData)
                ' A trailing NUL terminator is dropped before decoding. For example, cbData 6
                ' ending in 0 leaves five bytes to decode.
                If data(cds.cbData - 1) = 0 Then
                    ReDim Preserve data(cds.cbData - 2)
                End If
                ' The incoming text is decoded as Shift-JIS, whereas SendAnsiString encodes
                ' outgoing text with the system default code page.
                MSGstr = Encoding.GetEncoding("shift_jis").GetString(data)
                ' 判定
                ' 第1引数データ取得
                ' MSGstr にデータが格納されている
                ' 第2引数データ取得
                reason = cds.dwData.ToInt32
                ' Only a reply whose dwData is 1 is used. It sets both HamName and HamQth, so one
                ' reply satisfies whichever WaitForValue is currently polling.
                If reason = 1 Then
                    HamName = MSGstr
                    HamQth = MSGstr
                End If

            ' The numeric lParam is shown in decimal in the call box. No text is read from memory
            ' for this message.
            Case WM_USER
                ' ユーザー定義メッセージの処理
                TextCall.Text = m.LParam.ToString()

        End Select

        ' 標準のWndProc処理を呼び出し
        MyBase.WndProc(m)

    End Sub

    ' AUTOチェックボタンのイベントハンドラ
    Private Sub CheckBox10_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox10.CheckedChanged

        ' Rewrites position 8 as "A" or "N" and keeps the rest: characters 0–7 and everything from
        ' position 9 onward. For example, "NCNNNNNEA2" becomes "NCNNNNNEN2" when the box is
        ' cleared.
        Dim number As Integer = OptionData1.Length
        Dim start As String = OptionData1.Substring(0, 8)
        Dim AC As String = OptionData1.Substring(9, number - 9)
        If CheckBox10.Checked Then
            Button3.Enabled = False
            OptionData1 = start + "A" + AC
        Else
            Button3.Enabled = True
            OptionData1 = start + "N" + AC
        End If

    End Sub
    ' ConfirmationチェックボックスのCheckedChangedイベント
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

        ' CheckBox1 and CheckBox2 act as a pair that is always opposite. Each handler writes "F"
        ' or "N" at position 0 and flips the other box. The flip raises the partner's handler,
        ' which writes the same character again, and it stops there.
        Dim number As Integer = OptionData1.Length
        Dim FN As String = OptionData1.Substring(1, number - 1)

        If CheckBox1.Checked Then
            CheckBox2.Checked = False
            OptionData1 = "F" + FN
        Else
            CheckBox2.Checked = True
            OptionData1 = "N" + FN
        End If

    End Sub
    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged

        Dim number As Integer = OptionData1.Length
        Dim FN As String = OptionData1.Substring(1, number - 1)

        If CheckBox2.Checked Then
            CheckBox1.Checked = False
            OptionData1 = "N" + FN
        Else
            CheckBox1.Checked = True
            OptionData1 = "F" + FN
        End If

    End Sub
    ''' <summary>
    ''' CheckBox3 and CheckBox4 form the same kind of pair for position 1: "Q" means QTH and "C"
    ''' means city. SendtoHamlog reads CheckBox3 to choose between TextQTH and TextCity.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged

        Dim number As Integer = OptionData1.Length
        Dim start As String = OptionData1.Substring(0, 1)
        Dim AC As String = OptionData1.Substring(2, number - 2)

        If CheckBox3.Checked Then
            CheckBox4.Checked = False
            OptionData1 = start + "Q" + AC
        Else
            CheckBox4.Checked = True
            CheckBox3.Checked = False
            OptionData1 = start + "C" + AC
        End If

    End Sub
    Private Sub CheckBox4_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox4.CheckedChanged

        Dim number As Integer = OptionData1.Length
        Dim start As String = OptionData1.Substring(0, 1)
        Dim AC As String = OptionData1.Substring(2, number - 2)

        If CheckBox4.Checked Then
            CheckBox3.Checked = False
            OptionData1 = start + "C" + AC
        Else
            CheckBox3.Checked = True
            CheckBox4.Checked = False
            OptionData1 = start + "Q" + AC
        End If

    End Sub

    ''' <summary>
    ''' Position 2 is "1" or "N". When CheckBox5 is ticked, SendtoHamlog leaves TextRem1 filled
    ''' after sending, so the remark carries over to the next QSO.
    ''' </summary>
    Private Sub CheckBox5_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox5.CheckedChanged

        Dim number As Integer = OptionData1.Length
        Dim start As String = OptionData1.Substring(0, 2)
        Dim AC As String = OptionData1.Substring(3, number - 3)

        If CheckBox5.Checked Then
            OptionData1 = start + "1" + AC
        Else
            OptionData1 = start + "N" + AC
        End If

    End Sub
    ''' <summary>
    ''' Position 3 is "2" or "N". It controls whether TextRem2 is kept after a send, in the same way
    ''' as CheckBox5 does for Remarks1.
    ''' </summary>
    Private Sub CheckBox6_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox6.CheckedChanged

        Dim number As Integer = OptionData1.Length
        Dim start As String = OptionData1.Substring(0, 3)
        Dim AC As String = OptionData1.Substring(4, number - 4)

        If CheckBox6.Checked Then
            OptionData1 = start + "2" + AC
        Else
            OptionData1 = start + "N" + AC
        End If

    End Sub
    ''' <summary>
    ''' CheckBox7, 8 and 9 share one code table, and each handler writes the combined code only into
    ''' its own position (4, 5 or 6). The tests run from most to fewest boxes ticked and stop at the
    ''' first match. For example, 7 and 9 ticked without 8 skips O and P and stores "Q".
    ''' </summary>
    Private Sub CheckBox7_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox7.CheckedChanged

        Dim number As Integer = OptionData1.Length
        Dim start As String = OptionData1.Substring(0, 4)
        Dim AC As String = OptionData1.Substring(5, number - 5)

        If CheckBox7.Checked AndAlso CheckBox8.Checked AndAlso CheckBox9.Checked Then
            OptionData1 = start + "O" + AC
            Exit Sub
        End If

        If CheckBox7.Checked AndAlso CheckBox8.Checked Then
            OptionData1 = start + "P" + AC
            Exit Sub
        End If
        If CheckBox7.Checked AndAlso CheckBox9.Checked Then
            OptionData1 = start + "Q" + AC
            Exit Sub
        End If
        If CheckBox7.Checked Then
            OptionData1 = start + "R" + AC
            Exit Sub
        End If

        If Not CheckBox7.Checked AndAlso CheckBox8.Checked AndAlso CheckBox9.Checked Then
            OptionData1 = start + "S" + AC
            Exit Sub
        End If

        If Not CheckBox7.Checked AndAlso CheckBox8.Checked Then
            OptionData1 = start + "T" + AC
            Exit Sub
        End If

        If Not CheckBox7.Checked AndAlso CheckBox9.Checked Then
            OptionData1 = start + "U" + AC
        Else
            OptionData1 = start + "V" + AC
        End If

    End Sub
    ''' <summary>
    ''' Writes the same combined code as CheckBox7's handler, but at position 5. Form1_Load decodes
    ''' this position only for box 8.
    ''' </summary>
    Private Sub CheckBox8_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox8.CheckedChanged

        Dim number As Integer = OptionData1.Length
        Dim start As String = OptionData1.Substring(0, 5)
        Dim AC As String = OptionData1.Substring(6, number - 6)

        If CheckBox7.Checked AndAlso CheckBox8.Checked AndAlso CheckBox9.Checked Then
            OptionData1 = start + "O" + AC
            Exit Sub : End If

        If CheckBox7.Checked AndAlso CheckBox8.Checked Then
            OptionData1 = start + "P" + AC
            Exit Sub
        End If
        If CheckBox7.Checked AndAlso CheckBox9.Checked Then
            OptionData1 = start + "Q" + AC
            Exit Sub
        End If
        If CheckBox7.Checked Then
            OptionData1 = start + "R" + AC
            Exit Sub
        End If

        If Not CheckBox7.Checked AndAlso CheckBox8.Checked AndAlso CheckBox9.Checked Then
            OptionData1 = start + "S" + AC
            Exit Sub
        End If

        If Not CheckBox7.Checked AndAlso CheckBox8.Checked Then
            OptionData1 = start + "T" + AC
            Exit Sub
        End If

        If Not CheckBox7.Checked AndAlso CheckBox9.Checked Then
            OptionData1 = start + "U" + AC
        Else
            OptionData1 = start + "V" + AC
        End If

    End Sub
    ''' <summary>
    ''' Writes the combined code at position 6. Form1_Load decodes this position only for box 9.
    ''' </summary>
    Private Sub CheckBox9_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox9.CheckedChanged


        Dim number As Integer = OptionData1.Length
        Dim start As String = OptionData1.Substring(0, 6)
        Dim AC As String = OptionData1.Substring(7, number - 7)

        If CheckBox7.Checked AndAlso CheckBox8.Checked AndAlso CheckBox9.Checked Then
            OptionData1 = start + "O" + AC
            Exit Sub
        End If

        If CheckBox7.Checked AndAlso CheckBox8.Checked Then
            OptionData1 = start + "P" + AC
            Exit Sub
        End If
        If CheckBox7.Checked AndAlso CheckBox9.Checked Then
            OptionData1 = start + "Q" + AC
            Exit Sub
        End If
        If CheckBox7.Checked Then
            OptionData1 = start + "R" + AC
            Exit Sub
        End If

        If Not CheckBox7.Checked AndAlso CheckBox8.Checked AndAlso CheckBox9.Checked Then
            OptionData1 = start + "S" + AC
            Exit Sub
        End If

        If Not CheckBox7.Checked AndAlso CheckBox8.Checked Then
            OptionData1 = start + "T" + AC
            Exit Sub
        End If

        If Not CheckBox7.Checked AndAlso CheckBox9.Checked Then
            OptionData1 = start + "U" + AC
        Else
            OptionData1 = start + "V" + AC
        End If

    End Sub
    ' UTC/JST選択のイベントハンドラ
    Private Sub ComboUTCJST_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboUTCJST.SelectedIndexChanged

        ' Position 9 takes the selected index as text, and UtJs is updated at the same time, so
        ' parsing picks up the new mode without a restart.
        Dim number As Integer = OptionData1.Length
        Dim start As String = OptionData1.Substring(0, 9)
        Dim AC As String = OptionData1.Substring(10, number - 10)

        UtJs = ComboUTCJST.SelectedIndex
        OptionData1 = start + UtJs.ToString() + AC

    End Sub
    ' JJYXYZ= チェックボタンのイベントハンドラ
    Private Sub CheckBox11_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox11.CheckedChanged

        ' Keeps characters 0–1 and 3–4 and swaps character 2, so OptionData2 must already be at
        ' least five characters long.
        Dim start As String = OptionData2.Substring(0, 2)
        Dim AC As String = OptionData2.Substring(3, 2)

        If CheckBox11.Checked Then
            OptionData2 = start + "C" + AC
        Else
            OptionData2 = start + "N" + AC
        End If

    End Sub
    ' hQSL チェックボタンのイベントハンドラ
    Private Sub CheckBox12_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox12.CheckedChanged

        ' Keeps the first four characters and replaces the fifth with Y or N.
        Dim start As String = OptionData2.Substring(0, 4)

        If CheckBox12.Checked Then
            OptionData2 = start + "Y"
        Else
            OptionData2 = start + "N"
        End If

    End Sub
    ' QSL選択RadioJLのイベントハンドラ
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged

        ' Unchecking a radio button also raises CheckedChanged, so each handler acts only when its
        ' own button is now checked. Otherwise the button being cleared would overwrite position
        ' 7.
        Dim number As Integer = OptionData1.Length
        Dim start As String = OptionData1.Substring(0, 7)
        Dim AC As String = OptionData1.Substring(8, number - 8)

        If RadioButton1.Checked Then
            OptionData1 = start + "J" + AC
            BtnNo = 0
        End If

    End Sub
    ' QSL選択RadioeQSLのイベントハンドラ
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged

        Dim number As Integer = OptionData1.Length
        Dim start As String = OptionData1.Substring(0, 7)
        Dim AC As String = OptionData1.Substring(8, number - 8)

        If RadioButton2.Checked Then
            OptionData1 = start + "E" + AC
            BtnNo = 1
        End If

    End Sub
    ' QSL選択RadioNoQSLのイベントハンドラ
    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged

        Dim number As Integer = OptionData1.Length
        Dim start As String = OptionData1.Substring(0, 7)
        Dim AC As String = OptionData1.Substring(8, number - 8)

        If RadioButton3.Checked Then
            OptionData1 = start + "N" + AC
            BtnNo = 2
        End If

    End Sub
    ' クリアーボタンのイベントハンドラ
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' Empties every QSO field and ssUDP, so the next stage-3 tick takes a fresh message from
        ' the queue.
        TextCall.Text = ""
        TextDate.Text = ""
        TextTime.Text = ""
        TextMode.Text = ""
        TextRSTRCV.Text = ""
        TextRSTSENT.Text = ""
        TextGrid.Text = ""
        TextFullName.Text = ""
        TextFirstName.Text = ""
        TextQTH.Text = ""
        TextCity.Text = ""
        TextCountry.Text = ""
        TextFreq.Text = ""
        TextRem1.Text = ""
        TextJCCG.Text = ""

        ssUDP = String.Empty

    End Sub
    ' ポート番号変更時のイベント
    Private Sub PortNum_TextChanged(sender As Object, e As EventArgs) Handles PortNum.TextChanged

        ' The socket is bound only once, in UDPStart, so a new port number takes effect only after
        ' a restart.
        If Portset Then
            MessageBox.Show("ポート番号変更後は、再起動下さい")
        End If
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

        Dim start As String
        Dim AC As String

        ' Only the first character typed is stored, at position 3. An empty box leaves the
        ' previous character unchanged.
        If OptionData2 <> "" AndAlso TextBox1.Text <> "" Then

            start = OptionData2.Substring(0, 3)
            AC = OptionData2.Substring(4, 1)
            OptionData2 = start + TextBox1.Text.Substring(0, 1) + AC

        End If

    End Sub
    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged

        Dim start As String
        Dim AC As String

        ' The text is padded with two spaces and cut to two characters, so positions 0–1 always
        ' stay two wide. For example, "E" is stored as "E " and "ABC" as "AB".
        If OptionData2 <> "" Then

            AC = OptionData2.Substring(2, 3)
            start = TextBox2.Text
            start = start + "  "
            start = start.Substring(0, 2)
            OptionData2 = start + AC

        End If

    End Sub
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        ' Manual send. It is enabled only while auto send is off, or after a parse has left the
        ' data waiting for the user.
        SendtoHamlog()

    End Sub
    ''' <summary>
    ''' Converts the parsed UTC fields to the machine's local time zone, not a fixed offset, and
    ''' overwrites the date and time boxes. On a UTC+9 machine, 23:30 UTC becomes "08:30J" and the
    ''' date moves to the next day.
    ''' </summary>
    Private Sub UTCtoJST()
        Dim dt As DateTime = TimeZoneInfo.ConvertTimeFromUtc(New DateTime(ssUYear, ssUMonth, ssUDate, ssUHour, ssUMin, ssUSec), TimeZoneInfo.Local)
        Dim year As String
        Dim month As String
        Dim day As String
        Dim hour As String
        Dim min As String

        year = dt.ToString("yyyy")
        month = dt.ToString("MM")
        day = dt.ToString("dd")
        ' Only the last two digits of the year are used, giving yy/MM/dd to match the format of
        ' the UTC date text.
        ssJSTDate = year.Substring(2, 2) + "/" + month + "/" + day
        TextDate.Text = ssJSTDate

        ' ToStringメソッドの引数に、時・分を指定
        hour = dt.ToString("HH")
        min = dt.ToString("mm")
        ssJSTTime = hour + ":" + min + "J"
        TextTime.Text = ssJSTTime

    End Sub
    ''' <summary>
    ''' Sends one text field to another window through WM_COPYDATA, with msgCode in dwData telling
    ''' the receiver which field the text is for. The text is encoded in the system default code
    ''' page.
    ''' </summary>
    Private Sub SendAnsiString(ByVal hWnd As IntPtr, ByVal msgCode As Integer, ByVal text As String)
        Dim cds As New COPYDATASTRUCT

        ' ANSI で送る
        Dim sendBytes As Byte() = Encoding.Default.GetBytes(text & vbNullChar)
        Dim pData As IntPtr = Marshal.AllocHGlobal(sendBytes.Length)
        Marshal.Copy(sendBytes, 0, pData, sendBytes.Length)
        With cds
            .dwData = CType(msgCode, IntPtr)
            .cbData = sendBytes.Length
            .lpData = pData
        End With
        ' SendMessage does not return until the target window has handled the message, so freeing
        ' the buffer on the next line cannot pull it away while it is still being read.
        SendMessageB(hWnd, WM_COPYDATA, Me.Handle, cds)
        Marshal.FreeHGlobal(pData)

    End Sub
    ''' <summary>
    ''' Polls for up to waitMs milliseconds while pumping messages with DoEvents. This is needed
    ''' because a WM_COPYDATA reply can only reach WndProc through the message loop. Because the
    ''' field itself is passed ByRef, WndProc's write is visible here. Returns True once the text is
    ''' non-empty.
    ''' </summary>
    Private Function WaitForValue(ByRef target As String, ByVal waitMs As Integer) As Boolean
        Dim sw As New Stopwatch()      ' 高精度なタイマーの作成
        sw.Start()                     ' 計測開始
        Do While target = "" AndAlso sw.ElapsedMilliseconds < waitMs
            Application.DoEvents()     ' メッセージループを許可
        Loop
        Return target <> ""             ' 値が設定されたかどうかを返す
    End Function
    ' #19 HamlogへLog送信処理をSub化
    Private Sub SendtoHamlog()

        ' Sends the fields on screen to the TThwin window one message at a time, then clears the
        ' form and re-arms stage 3. The domestic path asks the target window for name and QTH
        ' before sending its own. When CheckBox12 is ticked, it also triggers a menu command in
        ' the TThmlQSL window.
        Dim SpaceP As Integer
        Dim KKI As String
        Dim hWnd As IntPtr
        Dim ClassName As String = "TThwin"
        Dim WindowTitle As String = Nothing

        '------------------------------------------------------->>
        hWnd = FindWindow(ClassName, WindowTitle)
        If hWnd = IntPtr.Zero Then
            MessageBox.Show("ハムログが開いていません。")
            Exit Sub
        End If

        ' QSL Data In
        SendAnsiString(hWnd, 2, TextDate.Text)
        SendAnsiString(hWnd, 3, TextTime.Text)
        SendAnsiString(hWnd, 4, TextRSTSENT.Text)
        SendAnsiString(hWnd, 5, TextRSTRCV.Text)
        SendAnsiString(hWnd, 6, TextFreq.Text)
        SendAnsiString(hWnd, 7, TextMode.Text)

        ' send 9,"Grid"
        SendAnsiString(hWnd, 9, TextGrid.Text)

        ' #20 JARLはNULL
        '---------------------------------------------------------- Added. rev.0.2.0
        If BtnNo = 0 Then
            KKI = "J"
        ElseIf BtnNo = 1 Then
            KKI = TextBox2.Text
        Else
            KKI = "N"
        End If
        '----------------------------------------------------------
        If CheckBox11.Checked Then
            Select Case Mid(TextCall.Text, 1, 2)
                Case "8N", "8J", "8K"
                    If TextBox1.Text <> "" Then
                        KKI = KKI.Substring(0, 1) & TextBox1.Text.Substring(0, 1)
                    End If
            End Select
        End If

        ' Code 10 is sent only when the value is not "J", so the "J" choice leaves that field
        ' alone.
        If KKI <> "J" Then
            SendAnsiString(hWnd, 10, KKI)
        End If

        ' Send Remarks
        If TextRem1.Text <> "" Then
            SendAnsiString(hWnd, 13, TextRem1.Text)
        End If
        If TextRem2.Text <> "" Then
            'Send 14,"Remarks2"
            SendAnsiString(hWnd, 14, TextRem2.Text)
        End If
        '---------------------------------------------------------- Added. rev.0.2.0
        If DXflg = False Then
            ' The field is cleared first so that WaitForValue can tell a fresh reply from old
            ' text. Codes 111 and 112 are the requests; when no reply arrives within 200 ms, code
            ' 11 or 12 sends the form's value instead.
            HamName = ""
            SendAnsiString(hWnd, 111, "")
            If WaitForValue(HamName, 200) = False Then

                ' Send Full Name
                If CheckBox1.Checked Then
                    KKI = TextFullName.Text
                Else
                    KKI = TextFirstName.Text
                End If
                SendAnsiString(hWnd, 11, KKI)
            End If

            HamQth = ""
            SendAnsiString(hWnd, 112, "")
            If WaitForValue(HamQth, 200) = False Then

                ' Send QTH/CITY
                If CheckBox3.Checked Then
                    KKI = TextQTH.Text
                Else
                    KKI = TextCity.Text
                End If
                ' Send 12,"QTH"
                SendAnsiString(hWnd, 12, KKI)

            End If

            ' #expCQ JCCG送信
            KKI = TextJCCG.Text

            ' With a JCCG code present, the code goes out as field 8. The name from the first
            ' matching CSV line then goes out as field 12 after any QTH already sent.
            If KKI <> "" Then
                ' COUNTRY CODE
                SendAnsiString(hWnd, 8, TextJCCG.Text)
                ' COUNTRY
                For i As Integer = 0 To jccgCount
                    If code(i).Trim = KKI.Trim Then
                        SendAnsiString(hWnd, 12, QTH(i))
                        Exit For
                    End If
                Next
            End If

        Else
            '---------------------------------------------------------------------------
            If CheckBox1.Checked Then
                KKI = TextFullName.Text
            Else
                KKI = TextFirstName.Text
            End If
            'Send 11,"NAME"
            SendAnsiString(hWnd, 11, KKI)

            ' Send 12,"QTH"
            If CheckBox3.Checked Then
                KKI = TextQTH.Text
            Else
                KKI = TextCity.Text
            End If
            ' QTH or city is joined with the country by one space. The result is shortened to at
            ' most 28 characters before it is sent as field 12.
            KKI = KKI + " " + TextCountry.Text

            SpaceP = KKI.Length
            Dim newP As Integer
            ' Abbreviations are applied only when the text exceeds 28 characters. Longer phrases
            ' are replaced before their shorter forms ("Republic of the" before "Republic of"
            ' before "Republic"), so that a shorter rule cannot break up a longer match.
            If SpaceP > 28 Then

                KKI = KKI.Replace("Europian", "Euro")
                KKI = KKI.Replace("Asiatic", "Asia")
                KKI = KKI.Replace("Equatorial", " ")
                KKI = KKI.Replace("Dem Rep. Of", " ")
                KKI = KKI.Replace("United Arab Emirates", "U.A.E.")
                KKI = KKI.Replace("Fed. Rep. Of", "FR.")
                KKI = KKI.Replace("Fed. Rep.", "FR.")
                KKI = KKI.Replace("Northern", "North")              ' #expCQ
                KKI = KKI.Replace("People's Republic of China", "China")
                KKI = KKI.Replace("Republic of the", "Rep.")        ' #expCQ
                KKI = KKI.Replace("Republic of", "Rep.")
                KKI = KKI.Replace("Republic", "Rep.")
                KKI = KKI.Replace("Commonwelth of", "Comm.")
                KKI = KKI.Replace("Western", "West")
                KKI = KKI.Replace("Darussalam", " ")
                KKI = KKI.Replace("European", "EU")
                KKI = KKI.Replace("United State of America", "U.S.A.")
                KKI = KKI.Replace("United States", "U.S.A.")
                KKI = KKI.Replace("West Malaysia", "W.Malaysia")
                KKI = KKI.Replace("East Malaysia", "E.Malaysia")

                KKI = KKI.TrimStart()
                KKI = KKI.TrimEnd()
            End If

            SpaceP = KKI.Length

            ' Leading words are dropped until the text fits in 28 characters, and a text with no
            ' space left stops the loop. For example, "Upper Hill Riverbank Rep. Korea" (31)
            ' becomes "Hill Riverbank Rep. Korea" (25).
            Do While SpaceP > 28
                newP = KKI.IndexOf(" ")
                KKI = KKI.Substring(newP + 1, SpaceP - newP - 1)
                SpaceP = KKI.Length
                If (newP < 0) Then
                    SpaceP = 28
                End If
            Loop

            KKI = KKI.TrimStart()
            KKI = KKI.TrimEnd()

            SendAnsiString(hWnd, 12, KKI)
        End If
        '---------------------------------------------------------------------
        ' データ表示クリア
        TextCall.Text = ""
        TextDate.Text = ""
        TextTime.Text = ""
        TextMode.Text = ""
        TextRSTRCV.Text = ""
        TextRSTSENT.Text = ""
        TextGrid.Text = ""

        TextFullName.Text = ""
        TextFirstName.Text = ""
        TextQTH.Text = ""
        TextCity.Text = ""
        TextCountry.Text = ""
        TextFreq.Text = ""
        If CheckBox5.Checked = False Then
            TextRem1.Text = ""
        End If
        If CheckBox6.Checked = False Then
            TextRem2.Text = ""
        End If

        TextJCCG.Text = ""

        ' Releases the current message so that stage 3 takes the next one from the queue.
        ssUDP = String.Empty

        ' After the fields, two empty messages go out with codes 524306 and 16, in that order.
        SendAnsiString(hWnd, 524306, "")
        SendAnsiString(hWnd, 16, "")

        ' Resets for the next QSO: the manual button is disabled, auto send is ticked again (its
        ' handler stores "A"), and the timer goes back to stage 3 at one-second ticks.
        Button3.Enabled = False
        CheckBox10.Checked = True
        stage = 3
        Timer1.Interval = 1000 ' 1000ms間隔でタイマーを設定
        Timer1.Enabled = True

        ' e-Mail(hQSL)を表示

        If CheckBox12.Checked Then

            ' Happens only when CheckBox12 is ticked. If the TThmlQSL window or its menu cannot be
            ' found, the routine returns with a message, and the reset above has already taken
            ' place.
            Timer1.Interval = 1000 ' 1000ms間隔でタイマーを設定
            Timer1.Enabled = True

            ' The class name is passed through ConvertUnicodeToANSI before the ANSI FindWindow
            ' call.
            ClassName = ConvertUnicodeToANSI("TThmlQSL")
            WindowTitle = Nothing

            hWnd = FindWindow(ClassName, WindowTitle)
            If hWnd = IntPtr.Zero Then
                MessageBox.Show("e-Mail(hQSL)が開いていません。")
                Return
            End If

            ' メインメニューのハンドルを取得
            Dim hMenu As IntPtr = GetMenu(hWnd)
            ' A window without a menu bar returns a zero handle.
            If hMenu = IntPtr.Zero Then
                MessageBox.Show("メニューが見つかりませんでした。")
                Return
            End If

            ' [HAMLOG]メニューのハンドルを取得
            Dim hHamlogMenu As IntPtr = GetSubMenu(hMenu, 4)
            ' The submenu is taken by position, the fifth top-level entry (index 4), not by its
            ' caption.
            If hHamlogMenu = IntPtr.Zero Then
                MessageBox.Show("[HAMLOG]メニューが見つかりませんでした。")
                Return
            End If

            ' 子メニュー項目のハンドルを取得
            Dim SubmenuItemID As UInteger = GetMenuItemID(hHamlogMenu, 0)
            ' GetMenuItemID returns 0xFFFFFFFF (UInteger.MaxValue) when position 0 opens a submenu
            ' or does not exist.
            If SubmenuItemID = UInteger.MaxValue Then
                Console.WriteLine("子メニュー項目が見つかりませんでした。")
                Return
            End If

            '******************************************************************
            ' WM_COMMANDメッセージを送信
            SendMessageA(hWnd, WM_COMMAND, CType(SubmenuItemID, IntPtr), IntPtr.Zero)
            '******************************************************************

        End If

    End Sub


    ''' <summary>
    ''' Drives the whole flow one stage per tick. Stages 0–2 check the port, detect the helper
    ''' window, and wait for the TThwin window before opening UDP. Stage 3 parses one queued message
    ''' into the form. Stage 4 sends it when auto send is on.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Dim hWnd As Long
        Dim ClassName As String
        Dim ToStr As String
        Dim TmpStr As String
        Dim Lenf As Integer
        Dim KM As Integer
        Dim KP As Integer
        Dim El As Integer
        Dim KK As Integer
        Dim SP As Integer
        Dim data As Integer
        Dim ss5 As String
        Dim ClassName2 As String
        Dim WindowTitle As String

        '---------------------------------------------------------

        Select Case stage
            Case 0
                ToStr = PortNum.Text
                ' With no port text, the timer stays in stage 0 and shows its message only once.
                If ToStr = "" Or UDPSet = False Then
                    If ShowCount = 0 Then
                        ShowCount = 1
                        MessageBox.Show("ポート番号をセットしてから再起動してください。")
                    End If

                ElseIf UDPSet = True Then
                    stage = 1
                End If

            Case 1
                ' ***********************************************************
                ClassName2 = "AutoIt v3 GUI"
                WindowTitle = Nothing
                ' Only the label changes here; stage 2 follows whichever window is found. hWnd is
                ' a Long, so the returned handle is compared with 0.
                hWnd = FindWindow(ClassName2, WindowTitle)
                If hWnd = 0 Then
                    LabelNotice.ForeColor = Color.Red
                    LabelNotice.Text = "WSJT/JTDX ダイレクトモード"
                Else
                    LabelNotice.Text = "JTAlert Linkerモード"
                End If

                stage = 2

            ' Repeats every tick until a TThwin window exists. UDP is opened only after that.
            Case 2
                ' **********************************************************

                '---------------------------------------------------------
                ClassName = "TThwin"
                WindowTitle = Nothing

                ' Hamlogが開いている状態を確認
                hWnd = FindWindow(ClassName, WindowTitle)
                '---------------------------------------------------------

                If hWnd = 0 Then
                    ' QSOデータ受信ボタンを禁止
                    LabelNotice.ForeColor = Color.Red
                    LabelNotice.Text = "Hamlogが見つかりません。"
                Else
                    LabelNotice.ForeColor = Color.Blue
                    ' Stage 3 is set before UDPStart, so even if the bind fails the timer moves to
                    ' stage 3. The queue then just stays empty.
                    stage = 3

                    ' Hamlogが閉じている、UDPデータを受信中の処理
                    ' QSOデーター受信ボタンを有効にする
                    ' DX局の場合は、MsgBoxで表示
                    UDPStart()


                End If
            Case 3


                ' A new message is taken only when ssUDP is empty. The current one stays in ssUDP
                ' until a send, the Clear button, or a parse error clears it.
                If ssUDP = String.Empty Then udpQueue.TryDequeue(ssUDP)
                ToStr = ssUDP
                If ToStr <> String.Empty Then
                    ' ハムログから(CQ)ボタンの取り込み
                    ' #expCQ ToStr.IndexOf 関数使用
                    If ToStr.Contains("<CALL:") = False Then
                        ' 受信データー処理を終了
                        ssUDP = String.Empty
                        ' Messages without a "<CALL:" tag are dropped at once, and the timer keeps
                        ' running.
                        Exit Sub
                    End If
                    ' データ処理中
                    Timer1.Enabled = False
                    Try
                    Lenf = ToStr.Length
                    ' Every field scan below works the same way: it slides KP along the string
                    ' until the tag text matches, reads a one- or two-digit length ending at ">",
                    ' and takes that many characters after the ">". Each scan stops at the first
                    ' match.
                    KM = Lenf - 7
                    KP = 0

                    Do While KP <= KM
                        ' For "<CALL:5>JA1AB", the ">" sits at KP+7, so the length is the single
                        ' digit at KP+6 (5) and the value starts at KP+8. For a two-digit length,
                        ' the ">" is at KP+8 and the value starts at KP+9.
                        If ToStr.Substring(KP, 6) = "<CALL:" Then
                            If ToStr.Substring(KP + 7, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 6, 1)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 8
                            ElseIf ToStr.Substring(KP + 8, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 6, 2)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 9
                            End If
                            TmpStr = ToStr.Substring(KK, El)
                            KK += El
                            TextCall.Text = TmpStr

                            ' The first two characters of the call decide domestic or DX. The
                            ' Select Case ranges compare strings, so "JA" To "JS" also matches
                            ' prefixes such as "JH".
                            ClassName2 = TmpStr.Substring(0, 2)

                            SP = 0
                            Select Case ClassName2
                                Case "JA" To "JS"
                                    SP = 1
                                Case "7J" To "7N"
                                    SP = 1
                                Case "8J" To "8N"
                                    SP = 1
                            End Select

                            If SP = 0 Then
                                DXflg = True
                            Else
                                DXflg = False
                            End If

                            Exit Do
                        End If
                        KP += 1
                    Loop

                    ' エラー処理
                    If KP >= Lenf - 10 Then
                        ' When no CALL tag was found, KP ends at KM+1 = Lenf-6, which meets this
                        ' test. A match too close to the end of the string is rejected in the same
                        ' way.
                        MessageBox.Show("読み取ったデーターが異常です")
                        ssUDP = String.Empty
                        Timer1.Enabled = True
                        Exit Sub
                    End If

                    ClassName = "TThwin"
                    WindowTitle = Nothing

                    ' Hamlogが開いている状態を確認
                    hWnd = FindWindow(ClassName, WindowTitle)

                    ' The call is sent to the TThwin window as soon as it is parsed: first an
                    ' empty code-16 message, then the call with code 1 Or 65536, which is 65537.
                    TmpStr = ""

                    '---------------------------------------------------------------------
                    SendAnsiString(hWnd, 16, "")
                    TmpStr = TextCall.Text
                    data = 1
                    data = data Or 65536
                    SendAnsiString(hWnd, data, TmpStr)

                    '-------------------------------------------------------------------

                    ' ハムログから DATE の取り込み
                    KM = Lenf - 16
                    ' QSO_DATE_OFF holds yyyymmdd. Characters 0–3, 4–5 and 6–7 go to the UTC
                    ' fields, and the box shows yy/mm/dd built from characters 2–7.
                    KP = 0
                    Do While KP <= KM
                        If ToStr.Substring(KP, 14) = "<QSO_DATE_OFF:" Then
                            If ToStr.Substring(KP + 15, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 14, 1)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 16
                            ElseIf ToStr.Substring(KP + 16, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 14, 2)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 17
                            End If
                            TmpStr = ToStr.Substring(KK, El)
                            ssUYear = Integer.Parse(TmpStr.Substring(0, 4))
                            ssUMonth = Integer.Parse(TmpStr.Substring(4, 2))
                            ssUDate = Integer.Parse(TmpStr.Substring(6, 2))
                            TextDate.Text = TmpStr.Substring(2, 2) + sss5 + TmpStr.Substring(4, 2) + sss5 + TmpStr.Substring(6, 2)
                            Exit Do
                        End If
                        KP += 1
                    Loop

                    ' ハムログから TIME_OFF の取り込み
                    KM = Lenf - 11
                    ' TIME_OFF holds hhmmss. All three parts are stored, but the box shows only
                    ' hh:mm with a "U" suffix.
                    KP = 0
                    Do While KP <= KM
                        If ToStr.Substring(KP, 10) = "<TIME_OFF:" Then
                            If ToStr.Substring(KP + 11, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 10, 1)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 12
                            ElseIf ToStr.Substring(KP + 12, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 10, 2)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 13
                            End If
                            TmpStr = ToStr.Substring(KK, El)
                            ' Timeの解析
                            ssUHour = Integer.Parse(TmpStr.Substring(0, 2))
                            ssUMin = Integer.Parse(TmpStr.Substring(2, 2))
                            ssUSec = Integer.Parse(TmpStr.Substring(4, 2))
                            TextTime.Text = TmpStr.Substring(0, 2) + ":" + TmpStr.Substring(2, 2) + "U"
                            Exit Do
                        End If
                        KP += 1
                    Loop

                    ' The conversion runs after both date and time are parsed, because UTCtoJST
                    ' needs all six UTC parts.
                    If UtJs = 1 Then
                        UTCtoJST()
                    End If

                    ' Mode 2 converts only domestic calls, so DX contacts keep their UTC time.
                    If DXflg = False And UtJs = 2 Then
                        UTCtoJST()
                    End If

                    ' ハムログから FREQの取り込み
                    KM = Lenf - 7
                    ' The frequency keeps at most three digits after the point. For example,
                    ' "14.07412" has the point at index 2, leaving five decimals, and becomes
                    ' "14.074". A value without a point is kept whole.
                    KP = 0
                    Do While KP <= KM
                        If ToStr.Substring(KP, 6) = "<FREQ:" Then
                            If ToStr.Substring(KP + 7, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 6, 1)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 8
                            ElseIf ToStr.Substring(KP + 8, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 6, 2)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 9
                            End If
                            TmpStr = ToStr.Substring(KK, El)
                            KM = TmpStr.IndexOf(".")
                            If KM >= 0 Then
                                ClassName2 = TmpStr.Substring(0, KM + 1)
                                KK = TmpStr.Length
                                El = KK - KM - 1
                                If El >= 3 Then
                                    El = 3
                                End If
                                ClassName2 = ClassName2 + TmpStr.Substring(KM + 1, El)
                            Else
                                ClassName2 = TmpStr
                            End If
                            TextFreq.Text = ClassName2
                            Exit Do
                        End If
                        KP += 1
                    Loop


                    ' ハムログから MODE(SUBMODE)の取り込み
                    If ToStr.Contains("<SUBMODE") = True Then
                        ' SUBMODE, when present, is shown instead of MODE. The Contains test
                        ' chooses which of the two scans runs.
                        KM = Lenf - 7
                        KP = 0
                        Do While KP <= KM
                            If ToStr.Substring(KP, 9) = "<SUBMODE:" Then
                                If ToStr.Substring(KP + 10, 1) = sssZ Then
                                    TmpStr = ToStr.Substring(KP + 9, 1)
                                    El = Integer.Parse(TmpStr)
                                    KK = KP + 11
                                ElseIf ToStr.Substring(KP + 11, 1) = sssZ Then
                                    TmpStr = ToStr.Substring(KP + 9, 2)
                                    El = Integer.Parse(TmpStr)
                                    KK = KP + 12
                                End If
                                TmpStr = ToStr.Substring(KK, El)
                                TextMode.Text = TmpStr
                                Exit Do
                            End If
                            KP += 1
                        Loop
                    Else
                        KM = Lenf - 7
                        KP = 0
                        Do While KP <= KM
                            If ToStr.Substring(KP, 6) = "<MODE:" Then
                                If ToStr.Substring(KP + 7, 1) = sssZ Then
                                    TmpStr = ToStr.Substring(KP + 6, 1)
                                    El = Integer.Parse(TmpStr)
                                    KK = KP + 8
                                ElseIf ToStr.Substring(KP + 8, 1) = sssZ Then
                                    TmpStr = ToStr.Substring(KP + 6, 2)
                                    El = Integer.Parse(TmpStr)
                                    KK = KP + 9
                                End If
                                TmpStr = ToStr.Substring(KK, El)
                                TextMode.Text = TmpStr
                                Exit Do
                            End If
                            KP += 1
                        Loop
                    End If

                    ' ハムログから RST_SENTの取り込み
                    KM = Lenf - 11
                    ' Both RST values are copied as given, with no check of their content.
                    KP = 0
                    Do While KP <= KM
                        If ToStr.Substring(KP, 10) = "<RST_SENT:" Then
                            If ToStr.Substring(KP + 11, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 10, 1)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 12
                            ElseIf ToStr.Substring(KP + 12, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 10, 2)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 13
                            End If
                            TmpStr = ToStr.Substring(KK, El)
                            TextRSTSENT.Text = TmpStr
                            Exit Do
                        End If
                        KP += 1
                    Loop

                    ' ハムログから RST_RCVD の取り込み
                    KM = Lenf - 11
                    KP = 0
                    Do While KP <= KM
                        If ToStr.Substring(KP, 10) = "<RST_RCVD:" Then
                            If ToStr.Substring(KP + 11, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 10, 1)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 12
                            ElseIf ToStr.Substring(KP + 12, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 10, 2)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 13
                            End If
                            TmpStr = ToStr.Substring(KK, El)
                            TextRSTRCV.Text = TmpStr
                            ' An empty received report stops the automatic flow. Auto send is
                            ' unticked, so the end of this stage enables the manual button instead
                            ' of moving to stage 4.
                            If TmpStr = "" Then
                                MessageBox.Show("受信レベルのデーターが有りません。")
                                TextRSTRCV.Focus()
                                CheckBox10.Checked = False
                            End If
                            Exit Do
                        End If
                        KP += 1
                    Loop

                    ' ハムログから GRID SQUAREの取り込み
                    KK = 0
                    ' KK is reset to 0 so that "KK <= 0" catches a tag whose length header matched
                    ' neither form. The scan then ends without reading a value.
                    KM = Lenf - 13
                    KP = 0

                    Do While KP <= KM
                        If ToStr.Substring(KP, 12) = "<GRIDSQUARE:" Then
                            If ToStr.Substring(KP + 13, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 12, 1)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 14
                            ElseIf ToStr.Substring(KP + 14, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 12, 2)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 15
                            End If
                            If KK <= 0 Then Exit Do
                            TmpStr = ToStr.Substring(KK, El)
                            TextGrid.Text = TmpStr
                            Exit Do
                        End If
                        KP += 1
                    Loop

                    '-------------------------------------------------------
                    TmpStr = ""
                    ' The name is cleaned by turning titles and punctuation into spaces.
                    ' Single-letter initials are then blanked, the full result goes to
                    ' TextFullName, and its first word goes to TextFirstName.
                    KK = 0
                    KM = Lenf - 7
                    KP = 0

                    Do While KP <= KM
                        If ToStr.Substring(KP, 6) = "<NAME:" Then
                            If ToStr.Substring(KP + 7, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 6, 1)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 8
                            ElseIf ToStr.Substring(KP + 8, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 6, 2)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 9
                            End If
                            If KK <= 0 Then Exit Do
                            TmpStr = ToStr.Substring(KK, El)
                            TmpStr = TmpStr.Replace("Mr.", " ")
                            TmpStr = TmpStr.Replace("Dr.", " ")
                            TmpStr = TmpStr.Replace("=", " ")
                            TmpStr = TmpStr.Replace(", ", " ")
                            TmpStr = TmpStr.Replace("(", " ")
                            TmpStr = TmpStr.Replace(")", " ")
                            TmpStr = TmpStr.Replace("-", " ")
                            TmpStr = TmpStr.TrimStart()
                            TmpStr = TmpStr.TrimEnd()
                            KP = TmpStr.Length
                            KK = 0
                            ' A space at index 1 means the name begins with a single letter, and a
                            ' gap of 2 between spaces means a single letter in the middle. Both
                            ' are overwritten with spaces without changing the length. For
                            ' example, "A B Doe" becomes "    Doe", which trims to "Doe".
                            For KM = 0 To KP - 2
                                If TmpStr.Substring(KM, 1) = " " Then
                                    If KK = 0 And KM = 1 Then
                                        TmpStr = " " & TmpStr.Substring(1, KP - 1)
                                    ElseIf KM - KK = 2 Then
                                        TmpStr = TmpStr.Substring(0, KK) & "   " & TmpStr.Substring(KM + 1, KP - KM - 1)
                                    End If
                                    KK = KM
                                End If
                            Next
                            ' A last space at KP-2 means the name ends in a single letter, which
                            ' is cut off.
                            If KK = KP - 2 Then
                                TmpStr = TmpStr.Substring(0, KK + 1)
                            End If
                            TmpStr = TmpStr.TrimStart()
                            TmpStr = TmpStr.TrimEnd()
                            TextFullName.Text = TmpStr
                            If TmpStr = "" Then Exit Do
                            ' The first name is the text up to the first space, or the whole
                            ' cleaned name when it has no space.
                            KK = TmpStr.IndexOf(" ")
                            If KK > 0 Then
                                TmpStr = TmpStr.Substring(0, KK)
                            End If
                            TextFirstName.Text = TmpStr
                            Exit Do
                        End If
                        KP += 1
                    Loop

                    ' #modiCQ
                    ' -------------------------------------------
                    KK = 0
                    ' This scan only finds the QTH tag and its length. The value is read
                    ' afterwards, and only when KK shows the tag was found.
                    KM = Lenf - 6
                    KP = 0
                    Do While KP <= KM
                        If ToStr.Substring(KP, 5) = "<QTH:" Then
                            If ToStr.Substring(KP + 6, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 5, 1)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 7
                            ElseIf ToStr.Substring(KP + 7, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 5, 2)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 8
                            End If
                            Exit Do
                        End If
                        KP += 1
                    Loop

                    If KK > 0 Then
                        TmpStr = ToStr.Substring(KK, El) ' #modiCQ
                        If TmpStr <> "" Then
                            ' Labels, punctuation and common region words become spaces, so that
                            ' only place words remain before the digits are stripped.
                            TmpStr = TmpStr.Replace("Tel:", " ")
                            TmpStr = TmpStr.Replace("WeChat", " ")
                            TmpStr = TmpStr.Replace("CN:", " ")
                            TmpStr = TmpStr.Replace("/", " ")
                            TmpStr = TmpStr.Replace("=", " ")
                            TmpStr = TmpStr.Replace(",", " ")
                            TmpStr = TmpStr.Replace("(", " ")
                            TmpStr = TmpStr.Replace(")", " ")
                            TmpStr = TmpStr.Replace("-", " ")
                            TmpStr = TmpStr.Replace("?", " ")
                            TmpStr = TmpStr.Replace(":", " ")
                            TmpStr = TmpStr.Replace(" obl", " ")
                            TmpStr = TmpStr.Replace(" Oblas", " ")
                            TmpStr = TmpStr.Replace("P.R.", " ")
                            TmpStr = TmpStr.Replace("China", " ")
                            TmpStr = TmpStr.Replace("People's Republic of", " ")
                            TmpStr = TmpStr.Replace("Province", " ")
                            TmpStr = TmpStr.Replace("province", " ")
                            TmpStr = TmpStr.Replace("District", " ")
                            TmpStr = TmpStr.Replace("City", " ")
                            TmpStr = TmpStr.Replace("district", " ")
                            TmpStr = TmpStr.Replace("stadt", " ")
                            TmpStr = TmpStr.Replace("Town", " ")
                            TmpStr = TmpStr.Replace("Road", " ")
                            TmpStr = TmpStr.TrimStart()
                            TmpStr = TmpStr.TrimEnd()

                            KP = TmpStr.Length
                            ClassName2 = ""
                            ss5 = ""
                            ' Every character outside "0"–"9" is kept, which removes postal codes
                            ' and house numbers but leaves letters and spaces.
                            For KM = 0 To KP - 1
                                ss5 = TmpStr.Substring(KM, 1)
                                If ss5 < "0" Or ss5 > "9" Then
                                    ClassName2 = ClassName2 + ss5
                                End If
                            Next
                            TmpStr = ClassName2
                            TmpStr = TmpStr.TrimStart()
                            TmpStr = TmpStr.TrimEnd()
                            KP = TmpStr.Length
                            KK = 0
                            For KM = 0 To KP - 2
                                If TmpStr.Substring(KM, 1) = " " Then
                                    If KK = 0 And KM = 1 Then
                                        TmpStr = " " & TmpStr.Substring(1, KP - 1)
                                    ElseIf KM - KK = 2 Then
                                        TmpStr = TmpStr.Substring(0, KK) & "   " & TmpStr.Substring(KM + 1, KP - KM - 1)
                                    End If
                                    KK = KM
                                End If
                            Next
                            If KK = KP - 2 Then
                                TmpStr = TmpStr.Substring(0, KK + 1)
                            End If
                            ' Each pass turns double spaces into single ones. Two passes reduce
                            ' runs of up to four spaces to one.
                            TmpStr = TmpStr.Replace("  ", " ")
                            TmpStr = TmpStr.Replace("  ", " ")
                            TmpStr = TmpStr.TrimStart()
                            TmpStr = TmpStr.TrimEnd()
                            TextQTH.Text = TmpStr

                            KP = TmpStr.Length

                            ' TextCity gets the QTH with leading words dropped until it is at most
                            ' 15 characters. For example, "Upper Hill Riverbank" (20) becomes
                            ' "Hill Riverbank" (14). A text with no space left stops the loop.
                            Do While KP > 15
                                KK = TmpStr.IndexOf(" ")
                                TmpStr = TmpStr.Substring(KK + 1, KP - KK - 1)
                                KP = TmpStr.Length
                                If KK < 0 Then
                                    KP = 10
                                End If
                            Loop

                            TmpStr = TmpStr.TrimStart()
                            TmpStr = TmpStr.TrimEnd()
                            TextCity.Text = TmpStr

                        End If
                    End If

                    ' ########################################
                    KM = Lenf - 10
                    KP = 0
                    Do While KP <= KM
                        If ToStr.Substring(KP, 9) = "<COUNTRY:" Then
                            If ToStr.Substring(KP + 10, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 9, 1)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 11
                            ElseIf ToStr.Substring(KP + 11, 1) = sssZ Then
                                TmpStr = ToStr.Substring(KP + 9, 2)
                                El = Integer.Parse(TmpStr)
                                KK = KP + 12
                            End If
                            TmpStr = ToStr.Substring(KK, El)
                            TextCountry.Text = TmpStr
                            Exit Do
                        End If
                        KP += 1
                    Loop
                    ' In auto mode the send waits five seconds in stage 4, leaving time to correct
                    ' the form. In manual mode the timer stays stopped until SendtoHamlog starts
                    ' it again.
                    If CheckBox10.Checked Then
                        Timer1.Interval = 5000 ' 5000ms間隔でタイマーを設定
                        Timer1.Enabled = True
                        stage = 4
                    Else
                        Button3.Enabled = True
                    End If
                    Catch ex As Exception When TypeOf ex Is ArgumentOutOfRangeException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
                        ' Only range, format and overflow errors from Substring and Integer.Parse
                        ' are caught. They drop the message and restart the timer, while other
                        ' exception types propagate.
                        MessageBox.Show("読み取ったデーターが異常です")
                        ssUDP = String.Empty
                        Timer1.Enabled = True
                        Exit Sub
                    End Try

                End If
            ' The timer is stopped during the send so that no tick re-enters it. If SendtoHamlog
            ' returns early, stage stays 4 and the next tick tries again.
            Case 4
                ' 送信中はタイマーを止め、メッセージを重ねない
                Timer1.Enabled = False
                SendtoHamlog()
                Timer1.Enabled = True

        End Select

    End Sub

    ''' <summary>
    ''' Saves the form's bounds under the same key that LoadWindowSettings reads.
    ''' </summary>
    Private Sub SaveWindowSettings()
        Try
            Using regKey As RegistryKey = GetRegistryKey()
                regKey.SetValue("Left", Me.Left)
                regKey.SetValue("Top", Me.Top)
                regKey.SetValue("Width", Me.Width)
                regKey.SetValue("Height", Me.Height)
            End Using
        Catch ex As Exception
            MessageBox.Show("ウィンドウの設定の保存中にエラーが発生しました。" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub Form1_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' The timer is stopped first so that no tick runs while the socket is being closed.
        Timer1.Enabled = False

        If udpClient IsNot Nothing Then
            ' Closing the socket ends the pending receive. Its callback then lands in the
            ' ObjectDisposedException catch in ReceiveCallback.
            udpClient.Close()
        End If

        ' レジストリへのセーブ
        If Me.WindowState = FormWindowState.Normal Then
            ' Bounds are saved only in the Normal state, because minimized or maximized bounds
            ' would restore the window wrongly.
            SaveWindowSettings()
        End If

        Try
            Dim udpPort As Integer
            Dim udpPortStr As String

            ' ポート番号が有効かチェック
            ' ポート番号の処理
            udpPortStr = ""
            ' Only a numeric port is appended. The saved Option1 is the ten option characters plus
            ' the port digits, which is the exact form Form1_Load splits at position 10.
            If Integer.TryParse(PortNum.Text, udpPort) Then
                udpPortStr = udpPort.ToString
            End If

            ' レジストリへのオプションデータの保存
            Using regKey As RegistryKey = GetRegistryKey()
                regKey.SetValue("Option1", OptionData1 + udpPortStr)
                regKey.SetValue("Option2", OptionData2)
            End Using
        Catch ex As Exception
            MessageBox.Show("オプションデータの保存中にエラーが発生しました。" & vbCrLf & ex.Message)
        End Try


    End Sub
End Class
