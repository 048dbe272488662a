<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Form1を起動時と同じく New Form1 で開き、コントロール・タイマー・UDPで操作する。
' user32の代役 (stubs/user32) が記録したメッセージと画面の表示を確かめる。
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' The port is appended to the saved Option1 string by Start and is also the loopback port
    ''' SendUdp sends to, so both must agree.
    ''' </summary>
    Const Port As Integer = 2333
    ReadOnly logPath As String = Path.Combine(Path.GetTempPath(), "linkerudp-user32.log")
    ReadOnly messages As New List(Of String)
    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so form, closer and messages start
    ''' fresh and Dispose closes them afterwards.
    ''' </summary>
    Dim form As Form1
    ''' <summary>
    ''' Polls for message boxes. It is a WinForms timer, so its Tick also runs inside the modal loop
    ''' of a shown box, and the box is closed even while the form is blocked on it.
    ''' </summary>
    Dim closer As Timer

    Public Sub New()
        ' Removing the key without throwing when it is missing makes every test begin as a first
        ' run with no saved options.
        Registry.CurrentUser.DeleteSubKeyTree("Software\SYDARA\LinkerUDP", False)
        ' Deleting the log and pointing USER32_LOG at it means Recorded returns only what the stub
        ' wrote during this test.
        File.Delete(logPath)
        Environment.SetEnvironmentVariable("USER32_LOG", logPath)
        OpenWindows("TThwin")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If form IsNot Nothing Then form.Close()
        If closer IsNot Nothing Then closer.Dispose()
    End Sub

    ' 代役が開いているとするウィンドウクラス
    Private Shared Sub OpenWindows(classes As String)
        ' The stub reads this comma-separated list of class names. Passing an empty string makes
        ' it report that no window is open.
        Environment.SetEnvironmentVariable("USER32_WINDOWS", classes)
    End Sub

    ' 保存済みのOption1 (10文字 + ポート番号) で起動
    Private Sub Start(Optional option1 As String = Nothing)
        If option1 IsNot Nothing Then
            Registry.CurrentUser.CreateSubKey("Software\SYDARA\LinkerUDP").SetValue("Option1", option1 & Port)
        End If
        ' The timer is created once per test, so calling Restart does not add a second Tick
        ' handler.
        If closer Is Nothing Then
            closer = New Timer With {.Interval = 100}
            AddHandler closer.Tick, AddressOf CloseMessageBoxes
            closer.Start()
        End If
        form = New Form1()
        form.Show()
        ' One DoEvents lets the Load and Shown work finish before the test reads the controls.
        Application.DoEvents()
    End Sub

    ' 閉じて起動し直す (保存されないMy.MySettingsは既定値に戻る)
    Private Sub Restart()
        form.Close()
        form = Nothing
        ' Reload drops in-memory setting values that were never saved, so the new form sees only
        ' what the old one persisted.
        Global.LinkerUDP.My.MySettings.Default.Reload()
        Start()
    End Sub

    ' MessageBoxの文を記録して閉じる
    Private Sub CloseMessageBoxes(sender As Object, e As EventArgs)
        ' The list is copied before the loop because closing a box removes it from OpenForms
        ' during iteration.
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If box.GetType().Name = "MessageBoxForm" Then
                ' The box type and its text field are not public, so the text is read by
                ' reflection. Tests compare this list to the exact messages the form showed.
                messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                box.Close()
            End If
        Next
    End Sub

    ' 条件が満たされるまで (最長seconds秒) メッセージを処理する
    Private Shared Function Pump(seconds As Double, Optional until As Func(Of Boolean) = Nothing) As Boolean
        Dim sw = Stopwatch.StartNew()
        Do While sw.Elapsed.TotalSeconds < seconds
            ' The condition is checked before pumping, so an already-true condition returns at
            ' once. With no condition the loop runs for the full time, which tests use to show
            ' that nothing happens.
            If until IsNot Nothing AndAlso until() Then Return True
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return False
    End Function

    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        ' Eight seconds is the limit for anything a test waits on.
        Assert.True(Pump(8, condition), "timed out")
    End Sub

    ' Hamlogが見つかり、UDPを受信中になるまで待つ
    Private Sub WaitListening()
        ' A blue notice colour is the sign of listening. The watch test expects red while Hamlog
        ' is missing.
        WaitFor(Function() form.LabelNotice.ForeColor = Color.Blue)
    End Sub

    Private Shared Sub SendUdp(text As String)
        Using client As New UdpClient()
            Dim bytes = Encoding.UTF8.GetBytes(text)
            client.Send(bytes, bytes.Length, "127.0.0.1", Port)
        End Using
    End Sub

    ''' <summary>
    ''' Waiting until the form listens keeps the datagram from being lost before the socket is
    ''' bound. The wait for completion needs TextCall to be empty before the call, so a previous QSO
    ''' must already be sent or cleared.
    ''' </summary>
    Private Sub Receive(adif As String)
        WaitListening()
        SendUdp(adif)
        WaitFor(Function() form.TextCall.Text <> "")
    End Sub

    Private Function Recorded() As String()
        ' When no message was sent the stub may never create the file, and this case counts as an
        ' empty record.
        If Not File.Exists(logPath) Then Return New String() {}
        Return File.ReadAllLines(logPath, Encoding.UTF8)
    End Function

    Const JaQso As String = "<CALL:6>JA1ABC <GRIDSQUARE:4>PM95 <MODE:4>MFSK <SUBMODE:3>FT4 <RST_SENT:3>-10 <RST_RCVD:3>-12 " &
        "<QSO_DATE_OFF:8>20261215 <TIME_OFF:6>233456 <FREQ:9>14.080123 <NAME:16>Mr. Taro Yamada <QTH:20>Minato-ku, Tokyo 105 <COUNTRY:5>Japan <EOR>"
    Const DxQso As String = "<CALL:6>DL1ABC <GRIDSQUARE:4>JN58 <MODE:3>FT8 <RST_SENT:3>-05 <RST_RCVD:3>+02 " &
        "<QSO_DATE_OFF:8>20261215 <TIME_OFF:6>123456 <FREQ:6>7.0745 <NAME:10>Hans Maier <QTH:8>Muenchen <COUNTRY:20>Fed. Rep. of Germany <EOR>"

    ' ---- 受信 (stage 3) ----
    <Fact>
    Public Sub Receive_FillsFieldsAndSendsCallToHamlog()
        ' With this option string, receiving fills the fields and sends two messages to Hamlog.
        ' The time 233456 UTC is shown as "23:34U" without seconds, the frequency keeps three
        ' decimals, the title is dropped from the name, and punctuation and the trailing number
        ' are removed from the QTH.
        Start("NCNNNNNEN0")
        Receive(JaQso)
        Assert.Equal("WSJT/JTDX ダイレクトモード", form.LabelNotice.Text)
        Assert.Equal({"JA1ABC", "26/12/15", "23:34U", "14.080", "FT4", "-10", "-12", "PM95"},
                     {form.TextCall.Text, form.TextDate.Text, form.TextTime.Text, form.TextFreq.Text, form.TextMode.Text,
                      form.TextRSTSENT.Text, form.TextRSTRCV.Text, form.TextGrid.Text})
        Assert.Equal({"Taro Yamada", "Taro", "Minato ku Tokyo", "Minato ku Tokyo", "Japan"},
                     {form.TextFullName.Text, form.TextFirstName.Text, form.TextQTH.Text, form.TextCity.Text, form.TextCountry.Text})
        Assert.Equal({"TThwin WM_COPYDATA 16:", "TThwin WM_COPYDATA 65537:JA1ABC"}, Recorded())
        Assert.True(form.Button3.Enabled)
        Assert.Empty(messages)
        ' 送信待ちの間に届いた次のQSOは、送信後に表示される
        SendUdp(DxQso)
        Pump(1.5)
        Assert.Equal("JA1ABC", form.TextCall.Text)
        form.Button3.PerformClick()
        WaitFor(Function() form.TextCall.Text = "DL1ABC")
    End Sub

    <Fact>
    Public Sub Receive_DropsDataWithoutCall_AndReportsBrokenData()
        Start("NCNNNNNEN0")
        WaitListening()
        ' A record without CALL is dropped silently, with no message and no fields filled.
        SendUdp("<QSO_DATE_OFF:8>20261215 <TIME_OFF:6>123456 <EOR>")
        Pump(1.5)
        Assert.Equal("", form.TextDate.Text)
        ' CALL with no EOR, and then a non-numeric length, each raise one "broken data" box.
        ' Nothing reaches Hamlog, and the next valid QSO is still received.
        SendUdp("<CALL:2>AB")
        WaitFor(Function() messages.Count > 0)
        SendUdp("<CALL:X>JA1ABC <TIME_OFF:6>123456 <EOR>")
        WaitFor(Function() messages.Count > 1)
        Assert.Equal({"読み取ったデーターが異常です", "読み取ったデーターが異常です"}, messages)
        Assert.Empty(Recorded())
        ' 異常なデーターの後も受信を続ける
        Receive(JaQso)
    End Sub

    ' ---- 送信 (Data to Hamlog / Auto, stage 4) ----
    <Fact>
    Public Sub Send_JapaneseCallWithJccg()
        Start("NCNNNNNEN2")
        Receive(JaQso)
        ' This option shows JST. 23:34 UTC plus nine hours gives 08:34 on the next day, so the
        ' date also moves forward by one.
        Assert.Equal("26/12/16", form.TextDate.Text)
        Assert.Equal("08:34J", form.TextTime.Text)
        form.CheckBox5.Checked = True
        form.TextRem1.Text = "rem1"
        form.TextRem2.Text = "rem2"
        form.TextJCCG.Text = "1002"
        ' Only the messages of the send are compared. They include a second 12: entry that carries
        ' the place name for JCCG 1002.
        File.Delete(logPath)
        form.Button3.PerformClick()
        Assert.Equal({"2:26/12/16", "3:08:34J", "4:-10", "5:-12", "6:14.080", "7:FT4", "9:PM95", "10:JE", "13:rem1", "14:rem2",
                      "111:", "11:Taro", "112:", "12:Minato ku Tokyo", "8:1002", "12:東京都八王子市", "524306:", "16:"},
                     Recorded().Select(Function(l) l.Replace("TThwin WM_COPYDATA ", "")))
        ' After sending, the call, time, JCCG and Rem2 are cleared while Rem1 is kept.
        Assert.Equal({"", "", "", "rem1", ""}, {form.TextCall.Text, form.TextTime.Text, form.TextJCCG.Text, form.TextRem1.Text, form.TextRem2.Text})
    End Sub

    <Fact>
    Public Sub Send_DxCallByAutoWithShortenedQth()
        Start("FQNNNNNJA2")
        Receive(DxQso)
        Assert.Equal("12:34U", form.TextTime.Text)
        File.Delete(logPath)
        ' With this option no click is needed, and the emptied call field shows that the automatic
        ' send has finished. The country in the QTH is shortened to "FR. of Germany".
        WaitFor(Function() form.TextCall.Text = "")
        Assert.Equal({"2:26/12/15", "3:12:34U", "4:-05", "5:+02", "6:7.074", "7:FT8", "9:JN58",
                      "11:Hans Maier", "12:Muenchen FR. of Germany", "524306:", "16:"},
                     Recorded().Select(Function(l) l.Replace("TThwin WM_COPYDATA ", "")))
    End Sub

    ' QSLの記号: JARLは送らず、8N/8J/8K局は2文字目を置き換え
    <Fact>
    Public Sub Send_QslLetterFollowsQslChoiceAnd8JOption()
        Start("NCNNNNNJN0")
        ' With CheckBox11 and the letter "K", the 8J call's entry becomes "JK". The later ordinary
        ' JA call sends no 10: entry at all.
        form.CheckBox11.Checked = True
        form.TextBox1.Text = "K"
        Receive(JaQso.Replace("<CALL:6>JA1ABC", "<CALL:6>8J1XYZ"))
        form.Button3.PerformClick()
        Assert.Contains("TThwin WM_COPYDATA 10:JK", Recorded())
        File.Delete(logPath)
        Receive(JaQso)
        WaitFor(Function() form.TextCall.Text = "")
        Assert.DoesNotContain(Recorded(), Function(l) l.StartsWith("TThwin WM_COPYDATA 10:"))
        ' 1文字のコールでも送れる
        File.Delete(logPath)
        form.CheckBox10.Checked = False
        ' A one-character call still goes through to the final message when CheckBox10 is off.
        form.TextCall.Text = "8"
        form.Button3.PerformClick()
        Assert.Contains("TThwin WM_COPYDATA 524306:", Recorded())
    End Sub

    <Fact>
    Public Sub Send_WithHamlogClosed_SaysSo()
        Start("NCNNNNNEN0")
        Receive(JaQso)
        ' With the stub reporting no window, a manual send shows a message and keeps the QSO in
        ' the fields.
        OpenWindows("")
        form.Button3.PerformClick()
        Assert.Equal({"ハムログが開いていません。"}, messages)
        Assert.Equal("JA1ABC", form.TextCall.Text)
    End Sub

    ' Autoで送る時にHamlogが閉じている: メッセージを閉じた後にまた送る
    <Fact>
    Public Sub Send_ByAutoWithHamlogClosed_SaysSoAndRetries()
        Start("NCNNNNNEA0")
        Receive(JaQso)
        ' An automatic send shows the message. Once the window is back, it sends again without a
        ' click.
        OpenWindows("")
        WaitFor(Function() messages.Count > 0)
        Assert.Equal({"ハムログが開いていません。"}, messages)
        Assert.Equal("JA1ABC", form.TextCall.Text)
        OpenWindows("TThwin")
        WaitFor(Function() form.TextCall.Text = "")
        Assert.Contains("TThwin WM_COPYDATA 524306:", Recorded())
    End Sub

    ' ---- hQSL ----
    <Fact>
    Public Sub HQsl_MenuItemPressedAfterSend_OrSaysItIsClosed()
        Start("NCNNNNNEN0")
        form.CheckBox12.Checked = True
        ' When the hQSL window exists, a WM_COMMAND goes to it after the send. Without that
        ' window, the next QSO brings up a message instead.
        OpenWindows("TThwin,TThmlQSL")
        Receive(JaQso)
        form.Button3.PerformClick()
        Assert.Equal("TThmlQSL WM_COMMAND 501", Recorded().Last())
        OpenWindows("TThwin")
        Receive(DxQso)
        WaitFor(Function() messages.Count > 0)
        Assert.Equal({"e-Mail(hQSL)が開いていません。"}, messages)
    End Sub

    ' ---- クリアー ----
    <Fact>
    Public Sub Clear_EmptiesFields()
        Start("NCNNNNNEN0")
        Receive(JaQso)
        form.TextJCCG.Text = "1002"
        ' Button2 empties every QSO field, including a JCCG typed by hand.
        form.Button2.PerformClick()
        Assert.All({form.TextCall, form.TextDate, form.TextTime, form.TextMode, form.TextRSTRCV, form.TextRSTSENT, form.TextGrid,
                    form.TextFullName, form.TextFirstName, form.TextQTH, form.TextCity, form.TextCountry, form.TextFreq, form.TextJCCG},
                   Sub(box) Assert.Equal("", box.Text))
    End Sub

    ' ---- 監視 (stage 0-2) ----
    <Fact>
    Public Sub Watch_WithoutPort_AsksForIt()
        ' With no saved Option1 there is no port, so the form asks for one instead of listening.
        Start()
        WaitFor(Function() messages.Count > 0)
        Assert.Equal({"ポート番号をセットしてから再起動してください。"}, messages)
    End Sub

    <Fact>
    Public Sub Watch_WaitsForHamlog_ThenListens()
        ' If only this window class is open, the notice first names the linker mode and then
        ' reports Hamlog missing in red. Listening starts once TThwin also appears.
        OpenWindows("AutoIt v3 GUI")
        Start("NCNNNNNEN0")
        WaitFor(Function() form.LabelNotice.Text = "JTAlert Linkerモード")
        WaitFor(Function() form.LabelNotice.Text = "Hamlogが見つかりません。")
        Pump(1.5)
        Assert.Equal(Color.Red, form.LabelNotice.ForeColor)
        OpenWindows("AutoIt v3 GUI,TThwin")
        Receive(JaQso)
        Assert.Equal({"TThwin WM_COPYDATA 16:", "TThwin WM_COPYDATA 65537:JA1ABC"}, Recorded())
    End Sub

    ' ---- 起動とオプション ----
    <Fact>
    Public Sub Start_FirstRunDefaults_AndOptionsComeBack()
        Start()
        Assert.Equal("LinkerUDP V1.4.3", form.Text)
        Assert.Equal({True, True, True, True}, {form.CheckBox2.Checked, form.CheckBox4.Checked, form.RadioButton2.Checked, form.CheckBox10.Checked})
        Assert.Equal({"JE", "UTC/JST"}, {form.TextBox2.Text, form.ComboUTCJST.Text})
        Assert.True(form.Timer1.Enabled)
        ' Every changed option and the window position must survive a restart.
        form.CheckBox1.Checked = True
        form.CheckBox3.Checked = True
        form.CheckBox6.Checked = True
        form.RadioButton3.Checked = True
        form.CheckBox10.Checked = False
        form.CheckBox11.Checked = True
        form.CheckBox12.Checked = True
        form.TextBox1.Text = "K"
        form.TextBox2.Text = "XY"
        form.PortNum.Text = "2333"
        form.Location = New Point(40, 50)
        Restart()
        Assert.Equal({True, True, True, True, False, True, True},
                     {form.CheckBox1.Checked, form.CheckBox3.Checked, form.CheckBox6.Checked, form.RadioButton3.Checked,
                      form.CheckBox10.Checked, form.CheckBox11.Checked, form.CheckBox12.Checked})
        Assert.Equal({"K", "XY", "2333"}, {form.TextBox1.Text, form.TextBox2.Text, form.PortNum.Text})
        Assert.Equal(New Point(40, 50), form.Location)
        form.PortNum.Text = "2334"
        ' No pumping is needed here, because the message box is modal and the timer closes it
        ' during the Text setter.
        Assert.Equal({"ポート番号変更後は、再起動下さい"}, messages)
    End Sub

    <Fact>
    Public Sub Start_UnchangedFirstRunOptionsComeBack()
        Start()
        Restart()
        ' Options left unchanged on the first run come back as these defaults after a restart.
        Assert.Equal({False, False, False, False}, {form.CheckBox11.Checked, form.CheckBox12.Checked, form.CheckBox1.Checked, form.CheckBox3.Checked})
        Assert.Equal({"JE", "N"}, {form.TextBox2.Text, form.TextBox1.Text})
    End Sub

    <Fact>
    Public Sub Start_WithoutJccg_SaysSoAndDoesNotWatch()
        Dim csv = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Jccg.csv")
        ' The file is restored in Finally so that later tests still find it, even if Start throws.
        File.Move(csv, csv & ".bak")
        Try
            Start("NCNNNNNEN0")
        Finally
            File.Move(csv & ".bak", csv)
        End Try
        Assert.Equal({"JCCG.csv読み込み中にエラーが発生しました。"}, messages)
        ' Without the file the watch timer stays off, so nothing is received.
        Assert.False(form.Timer1.Enabled)
    End Sub

    ' CQ・1・2 (Option1の5-7文字目)
    <Fact>
    Public Sub Options_CqAnd2ComeBack()
        Start()
        form.CheckBox7.Checked = True
        form.CheckBox9.Checked = True
        Restart()
        ' Only the boxes that were checked come back checked. CheckBox8 stays off.
        Assert.Equal({True, False, True}, {form.CheckBox7.Checked, form.CheckBox8.Checked, form.CheckBox9.Checked})
    End Sub

    ' UTC/JSTの選択 (TZ=Asia/Tokyo)
    <Fact>
    Public Sub Options_UtcJstChoiceIsUsedAndSaved()
        Start("NCNNNNNEA2")
        ' Index 1 shows JST, so 12:34 UTC becomes "21:34J" on the same day. Index 0 keeps UTC, and
        ' a restart shows the saved "UTC".
        form.ComboUTCJST.SelectedIndex = 1
        Receive(DxQso)
        Assert.Equal({"26/12/15", "21:34J"}, {form.TextDate.Text, form.TextTime.Text})
        WaitFor(Function() form.TextCall.Text = "")
        form.ComboUTCJST.SelectedIndex = 0
        Receive(JaQso)
        Assert.Equal({"26/12/15", "23:34U"}, {form.TextDate.Text, form.TextTime.Text})
        Restart()
        Assert.Equal("UTC", form.ComboUTCJST.Text)
    End Sub

End Class
