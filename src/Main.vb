' Drives a serial link to a controller board from a Windows Forms window. It opens the port, keeps
' sending "M" until the board's top menu is recognised, and mirrors the board's two-line,
' escape-coded text screen in txt1 and txt2. Received bytes come from Serial1_DataReceived, or
' from the MonoReceive polling thread, and pass through BeginInvoke to AddData2. AddData2 runs the
' escape-sequence parser over Ansi_Buf, and AddData then renders the buffer and classifies the
' board from keywords on the screen. Monitor_Timer and Timer2 poll that rendered text and send
' keys back through send, which writes one character at a time with a 300 ms pause. Pressing 決定
' copies the chosen model and test types to shared variables and hands over to the SelectTest
' form.
Imports System.IO
Public Class Main
    '処理用変数定義
    Private Flg As Integer = 0

    ''' <summary>
    ''' Scratch strings that AddData fills with one rendered row each of Ansi_Buf, then empties
    ''' again after copying them to txt1 and txt2.
    ''' </summary>
    Private BufStr1 As String = ""
    Private BufStr2 As String = ""
    ''' <summary>
    ''' Numeric parameters of the escape sequence being parsed, reset to 0 on each ESC. A value of 0
    ''' means no digit was given, which the H, A and B handlers treat as absent.
    ''' </summary>
    Private iNo1 As Integer = 0
    Private iNo2 As Integer = 0
    ''' <summary>
    ''' Screen model of two rows (index 0 and 1) by columns 0 to 17. The parser writes columns 1 to
    ''' 17 through X and Y, while AddData renders columns 0 to 16 of each row.
    ''' </summary>
    Public Ansi_Buf(1, 17) As String
    ''' <summary>
    ''' Cursor column and row used by AddData2. The clamps in the escape handlers keep X within 1 to
    ''' 17 and Y within 0 to 1.
    ''' </summary>
    Private X As Integer = 0
    Private Y As Integer = 0
    ''' <summary>
    ''' Cursor position saved by ESC[s. ESC[u restores it only when Sav_X is non-zero, so a restore
    ''' before any save leaves the cursor where it is.
    ''' </summary>
    Private Sav_X As Integer = 0
    Private Sav_Y As Integer = 0

    ''' <summary>
    ''' Serial1_DataReceived processes incoming data only while this is 1; any other value makes it
    ''' discard the driver's input buffer instead.
    ''' </summary>
    Public RFlg As Integer = 1		'受信実行フラグ

    ''' <summary>
    ''' Set to 0 or 1 from rb1/rb2 in 決定_Click. 0 selects the first set of menu labels in
    ''' SelectTestType, and any other value selects the second.
    ''' </summary>
    Private Model_Type As Integer = 1
    ''' <summary>
    ''' Set to 0, 1 or 2 from rb3, rb4 or neither in 決定_Click; it picks which branch of
    ''' SelectTestType labels the buttons.
    ''' </summary>
    Private Test_Type As Integer = 0
    Public Stxt As String
    Public JobName As String = ""

    ''' <summary>
    ''' Directory holding COM_Port.ini. Main_Load creates it when missing, before ReadINI runs.
    ''' </summary>
    Public FileSpace As String = My.Application.Info.DirectoryPath

    Public TimerCount As Integer = 0
    Public fName As String = "ＭＳ ゴシック"

    ''' <summary>
    ''' Single-byte command buffer for Send_B, which writes only element 0. SerialOpen puts &amp;HF6
    ''' there and SerialClose puts &amp;HE1.
    ''' </summary>
    Public BufByte(1) As Byte

    'PSIBとの比較結果 0=OK 1=NG 255=Not connected
    Public SvtMode As Integer = 255

    'Debug 'Debugfg 結果.
    Public Debugfg As Boolean = False

    'ZKIP 未:=-1 ない:=0 ある:=1
    Public zkipFlg As Integer = -1

    '連続F6送信による対策用フラグ 0:=受信可能 1:=F6送信かつ受信不可能
    Public f6resultFlg As Integer = 0

    '受信データ処理用
    Public rcvcnt As Integer = 0

    '受信データ長さ
    Public rcvbyte(200) As Byte
    ''' <summary>
    ''' Holds the six characters of a 6-byte first packet that AddData2 skips after a disconnect and
    ''' reconnect.
    ''' </summary>
    Private s_buf As String = ""

    ''' <summary>
    ''' Main_Load calls its GetSN at startup, and key_Click calls it again after the Key dialog
    ''' closes.
    ''' </summary>
    Private serialInfo As New SN

    'Debug
    Private vTxt As String = My.Application.Info.Version.ToString()
    Private scnTxt As String = My.Application.Info.ProductName
    Private cTxt As String = My.Application.Info.Copyright
    ''' <summary>
    ''' Counted up by tim1_Tick. SerialOpen resets it to 0, so the ten-tick timeout starts over on
    ''' each connect.
    ''' </summary>
    Private TimCnt As Integer = 0
    ''' <summary>
    ''' Number of "M" retries sent by Timer2_Tick; ten retries without the menu being recognised
    ''' close the port.
    ''' </summary>
    Private conCnt As Integer = 0

    'Temp
    Private onePass As Integer = 0
    Public debug_01 As Boolean = True

    'state of Egle7 button flashing debug
    Public ForOnetime As ULong = 0

    ''' <summary>
    ''' テストタイプ選択
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SelectTestType()
        ' Clears all five button captions before the Select Case so that labels from an earlier
        ' selection never linger. btn5 stays blank in every branch. A Test_Type outside 0 to 2
        ' leaves the title unchanged and all buttons blank.
        SB1("")
        SB2("")
        SB3("")
        SB4("")
        SB5("")

        Select Case Test_Type
            Case 0
                ST(JobName & ", 確認")
                If Model_Type = 0 Then
                    SB1("ECO空転防止機能確認")
                    SB2("油圧・ECO" & vbCrLf & "リリーフバルブ動作確認")
                    SB3("ECO逆止弁異常判定")
                    SB4("VF油圧空転防止機能確認")
                Else
                    SB1("UCMP関連")
                    SB4("コントローラ関連")
                End If
            Case 1
                ST(JobName & ", 表示")
                If Model_Type = 0 Then
                    SB1("バッファースイッチ動作確認")
                    SB2("油温モニター動作確認")
                    SB3("運行データ表示")
                    SB4("非常停止時の減速距離")
                Else
                    SB1("運行データ表示")
                    SB2("非常停止時の減速距離")
                    SB3("")
                    SB4("")
                End If
            Case 2
                ST(JobName & ", 操作")
                SB1("")
                SB2("時計確認/設定")
                SB4("")
                If Model_Type = 0 Then
                    SB3("")
                Else
                    SB3("ロープ伸び検出解除")
                End If
        End Select
        ' Main stays visible next to the selection form only in debug mode.
        cSelectTest.Show()
        If Debugfg = False Then
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' タイトル名
    ''' </summary>
    ''' <param name="txt"></param>
    ''' <remarks></remarks>
    Private Sub ST(ByVal txt As String)
        cSelectTest.Text = txt
    End Sub

    ''' <summary>
    ''' ボタン1テキスト
    ''' </summary>
    ''' <param name="txt"></param>
    ''' <remarks></remarks>
    Private Sub SB1(ByVal txt As String)
        cSelectTest.btn1.Text = txt
    End Sub

    ''' <summary>
    ''' ボタン2テキスト
    ''' </summary>
    ''' <param name="txt"></param>
    ''' <remarks></remarks>
    Private Sub SB2(ByVal txt As String)
        cSelectTest.btn2.Text = txt
    End Sub

    ''' <summary>
    ''' ボタン3テキスト
    ''' </summary>
    ''' <param name="txt"></param>
    ''' <remarks></remarks>
    Private Sub SB3(ByVal txt As String)
        cSelectTest.btn3.Text = txt
    End Sub

    ''' <summary>
    ''' ボタン4テキスト
    ''' </summary>
    ''' <param name="txt"></param>
    ''' <remarks></remarks>
    Private Sub SB4(ByVal txt As String)
        cSelectTest.btn4.Text = txt
    End Sub

    ''' <summary>
    ''' ボタン5テキスト
    ''' </summary>
    ''' <param name="txt"></param>
    ''' <remarks></remarks>
    Private Sub SB5(ByVal txt As String)
        cSelectTest.btn5.Text = txt
    End Sub

    ''' <summary>
    ''' Closes the port first when it is open, which also sends the &amp;HE1 byte from SerialClose,
    ''' and then ends the whole application rather than just this form.
    ''' </summary>
    Private Sub Main_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Serial1.IsOpen Then
            SerialClose()
        End If
        Application.Exit()      'ｱﾌﾟﾘｹｰｼｮﾝ終了
    End Sub

    ''' <summary>
    ''' The caption of cn serves as the connection state: "接続" means disconnected and triggers a
    ''' connect; any other caption triggers a disconnect.
    ''' </summary>
    Private Sub 接続_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cn.Click
        If cn.Text = "接続" Then
            SerialOpen()
            'connect repetition time out goto SerialClose()
            conCnt = 0
            ' Timer2 repeats "M" until AddData recognises the menu and enables btn1. Monitor_Timer
            ' keeps watching the rendered screen until 決定_Click stops it.
            Timer2.Enabled = True
            Timer2.Start()
            'monitor the unit type change and activate
            Monitor_Timer.Enabled = True
            Monitor_Timer.Start()
        Else
            '画面クリア
            txt1.Text = ""
            txt2.Text = ""
            SerialClose()
            ' Flg 255 routes the first packet of the next connection to the branch in AddData2
            ' that skips it.
            Flg = 255
        End If
    End Sub


    ''' <summary>
    ''' Opens Serial1, pauses 500 ms, sends the single byte &amp;HF6, and resets the receive and
    ''' board-detection state so detection in AddData starts fresh. If the open throws, it shows the
    ''' error and returns before arming Tim1. If the port is already open, it warns but still
    ''' restarts the Tim1 timeout.
    ''' </summary>
    Private Sub SerialOpen()
        '未接続なら

        If Serial1.IsOpen = False Then

            Try
                'シリアルポート接続
                Serial1.Open()
                ' Mono では DataReceived が発生しないため、受信データを受信イベントへ渡す
                If Type.GetType("Mono.Runtime") IsNot Nothing Then
                    rcvThread = New System.Threading.Thread(AddressOf MonoReceive)
                    rcvThread.IsBackground = True
                    rcvThread.Start()
                End If
                wait(500)

                BufByte(0) = &HF6
                Send_B(BufByte)

                Dim i As Integer
                ' Clears the accumulation buffer and count used by the debug path of
                ' Serial1_DataReceived. Setting f6resultFlg to 1 makes that path collect the
                ' six-byte answer to &HF6.
                For i = 0 To rcvbyte.Length - 1
                    rcvbyte(i) = 0
                Next
                rcvcnt = 0
                f6resultFlg = 1

                ' Returns board detection to undecided so AddData classifies the board again on
                ' this connection.
                zkipFlg = -1
                onePass = 0
                zlb.Text = "未"

            Catch ex As Exception
                cn.Enabled = True
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
                Exit Sub
            End Try
        Else    'シリアルポートが接続されていたとき
            cn.Enabled = True
            MsgBox(Serial1.PortName & "は既に接続されています。", , "エラー")
        End If
        ' AddData2 disables Tim1 again when it parses the first packet; if none arrives within ten
        ' ticks, tim1_Tick reports the failure.
        TimCnt = 0
        Tim1.Enabled = True
    End Sub

    Private rcvThread As System.Threading.Thread = Nothing
    ''' <summary>
    ''' Polls Serial1 every 20 ms. When bytes are waiting, it calls the DataReceived handler
    ''' directly on this background thread with a Nothing event argument, which that handler never
    ''' reads. The loop ends when the port closes or a newer thread replaces rcvThread, and any
    ''' exception, such as the port closing mid-read, also ends it silently.
    ''' </summary>
    Private Sub MonoReceive()
        Try
            Do While Serial1.IsOpen AndAlso rcvThread Is System.Threading.Thread.CurrentThread
                If Serial1.BytesToRead > 0 Then
                    Serial1_DataReceived(Serial1, Nothing)
                Else
                    System.Threading.Thread.Sleep(20)
                End If
            Loop
        Catch ex As Exception
            'ポートが閉じられた
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' シリアルポート切断
    '-------------------------------------------------------------------------------
    Private Sub SerialClose()
        ' Sends &HE1 while the port is still open, then closes and disposes it. An error at any of
        ' these steps is shown but does not skip the state reset below.
        If Serial1.IsOpen Then
            Try

                BufByte(0) = &HE1
                Send_B(BufByte)

                Serial1.Close()         'ｼﾘｱﾙﾎﾟｰﾄを閉じる

                Serial1.Dispose()       '使用していたリソースを開放する
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
            End Try
        Else    'シリアルポートが接続されていないとき
            MsgBox(Serial1.PortName & "は既に切断されています。", , "エラー")
        End If

        ' The UI and detection state are reset only when the port really is closed. SvtMode
        ' returns to 255 and btn1 stays disabled until a board is recognised again.
        If Serial1.IsOpen = False Then
            cn.Text = "接続"
            SvtMode = 255
            btn1.Enabled = False
            zkipFlg = -1
            onePass = 0
            zlb.Text = "未"
        End If
    End Sub

    ''' <summary>
    ''' Shows the setup form modally, so this window is blocked until it closes.
    ''' </summary>
    Private Sub 接続設定_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles com.Click
        cSetUp.ShowDialog()
    End Sub

    ''' <summary>
    ''' Checks the installation marker in the registry and creates a default COM_Port.ini with port
    ''' COM0 when INIFILE is missing. It then reads the port name back, creates the shared form
    ''' instances, and sets the layout for normal or debug mode.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Work As String = ""

        Work = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Nippon Telmerio Elevator", "Name", Nothing)
        ' The pattern matches any value containing SVT_O. A missing value leaves Work as Nothing,
        ' which VB compares as an empty string, so it fails the match and the form is closed.
        If Work Like "*SVT_O*" = False Then
            MsgBox("ソフトウェアが正しくインストールされていません。" & vbCrLf & "再インストールしてください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "構成ファイルが見つかりませんでした。")
            Me.Close()
        End If
        If File.Exists(INIFILE) = False Then
            Serial1.PortName = "COM0"
            WriteINI()
        End If

        If Serial1.IsOpen Then
            cn.Text = "切断"
        End If

        If My.Computer.FileSystem.DirectoryExists(FileSpace) = False Then
            My.Computer.FileSystem.CreateDirectory(FileSpace)
        End If

        ReadINI()
        ' Replaces the buffer with a fresh array of unset cells, which AddData renders as spaces.
        Ansi_Buf = New String(1, 17) {}

        'フォーム参照設定
        cMain = Me
        cCountTimer = New CountTimer
        cHelp = New Help
        cKeyPad = New KeyPad
        cTest = New Test
        cSelectTest = New SelectTest
        cSetUp = New SetUp
        cUCMPRelay = New UCMPRelay

        f6resultFlg = 0

        ' The key button, which opens the Key dialog, is shown only when MASTERFILE exists.
        If File.Exists(MASTERFILE) Then
            key.Visible = True
        Else                   'Masterなしであれば非表示
            key.Visible = False
        End If

        serialInfo.GetSN()
        Timer2.Enabled = False

        'デバックボタン表示設定　Debugfg
        Debugfg = False
        ' Debugfg is forced to False just above, so the 310 by 215 layout with the debug controls
        ' hidden is what runs. The combo defaults 10 and 11 map through sendcmd to "M" and, with
        ' the +13 offset in cbt_Click, to ">".
        If Debugfg Then
            Dim siz As New System.Drawing.Size(310, 280)
            Me.MaximumSize = siz
            Me.Size = siz
            nbt.Visible = True
            cbt.Visible = True
            cb1.Visible = True
            cb2.Visible = True
            zlb.Visible = True
            cb1.SelectedIndex = 10
            cb2.SelectedIndex = 11
        Else
            Dim siz As New System.Drawing.Size(310, 215)
            Me.MaximumSize = siz
            Me.Size = siz
            nbt.Visible = False
            cbt.Visible = False
            cb1.Visible = False
            cb2.Visible = False
            zlb.Visible = False
            cb1.SelectedIndex = 10
            cb2.SelectedIndex = 11
        End If
        zlb.Text = "未"
    End Sub

    ''' <summary>
    ''' Sends data one character per recursion: it writes the first character, sleeps 300 ms, then
    ''' calls itself with the rest. For example, "M124&gt;" becomes five writes taking at least 1.5
    ''' s on the calling thread. Nothing is sent while DataSend_Stop is True or the port is closed.
    ''' On a write error the user may choose to reconnect, and then the unsent remainder, starting
    ''' with the failed character, is sent again; otherwise the port is closed.
    ''' callerFunction_number has no effect on what is sent.
    ''' </summary>
    Public Sub send(ByVal data As String, Optional ByVal callerFunction_number As Integer = 0)
        'callerFunction_number is for debugging reasons.
        If DataSend_Stop = False AndAlso Serial1.IsOpen Then
            If Not data.Length = 0 Then
                Try
                    'シリアルポートに書き込み
                    Serial1.Write(Str_L(data, 1))
                    wait(300)
                Catch ex As Exception
                    If MsgBox(ex.Message, MsgBoxStyle.YesNo, ex.Source) = MsgBoxResult.Yes Then
                        SerialClose()
                        SerialOpen()
                        send(data)
                    Else
                        SerialClose()
                    End If
                    Exit Sub
                End Try
                ' Str_R with length minus one drops the first character. A one-character string
                ' ends the recursion here, so the empty-data message appears only when a caller
                ' passes an empty string.
                If data.Length > 1 Then
                    data = Str_R(data, data.Length - 1)
                    send(data)
                End If
            Else
                MsgBox("送信するデータがありません。", , "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes only the first byte of buf_data, whatever its length. On failure it shows the error
    ''' and closes and disposes the port, without the UI reset that SerialClose performs.
    ''' </summary>
    Public Sub Send_B(ByVal buf_data() As Byte)
        If Me.Serial1.IsOpen Then
            Try
                'シリアルポートに書き込み
                Me.Serial1.Write(buf_data, 0, 1)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "エラー")
                Me.Serial1.Close() 'シリアルポートを閉じる
                Me.Serial1.Dispose() '使用していたリソースを開放する
            End Try
        End If
    End Sub


    Delegate Sub AddDataDelegate()
    ''' <summary>
    ''' Runs on the UI thread through BeginInvoke from AddData2. It renders columns 0 to 16 of each
    ''' Ansi_Buf row into txt1 and txt2, with unset cells shown as spaces, and publishes the trimmed
    ''' rows to realtime_monitor_1/2 for Monitor_Timer_Tick. It then classifies the board from
    ''' keywords found in both lines together.
    ''' </summary>
    Private Sub AddData()

        Dim ve As String
        Dim cnt As Integer = 0


        For cnt = 0 To 16
            If Not Ansi_Buf(0, cnt) = "" Then
                BufStr1 = BufStr1 + Ansi_Buf(0, cnt)
            Else
                BufStr1 = BufStr1 + " "
            End If
            If Not Ansi_Buf(1, cnt) = "" Then
                BufStr2 = BufStr2 + Ansi_Buf(1, cnt)
            Else
                BufStr2 = BufStr2 + " "
            End If
        Next
        txt1.Text = BufStr1
        txt2.Text = BufStr2

        realtime_monitor_1 = Trim(BufStr1)
        realtime_monitor_2 = Trim(BufStr2)

        BufStr1 = ""
        BufStr2 = ""

        ' ve joins both lines, so a keyword pair is found even when the two words sit on different
        ' rows.
        ve = txt1.Text & txt2.Text

        '-----------------------------------
        'ZKIP 未:=-1 ない:=0 ある:=1
        If (zkipFlg = -1) AndAlso (ve.IndexOf("OCSS") >= 0) AndAlso (ve.IndexOf("MCSS") >= 0) Then
                HardPlatform = HARD_PLTFORM.MCS        'HP2

                If onePass <= 1 Then
                    System.Threading.Thread.Sleep(100)
                    onePass = onePass + 1
                    Exit Sub
                Else
                    If (ve.IndexOf("DBSS") >= 0) AndAlso (ve.IndexOf("DCSS") >= 0) Then
                        zkipFlg = 0          'zkip無し
                        zlb.Text = "無"
                        If notgotoOCSSmenu = False Then
                        send("M124>")       'goto OCSS menu (zkip menu)
                        End If
                    Else
                        zkipFlg = 1          'zkip有り
                        zlb.Text = "有"
                    End If

                    cn.Enabled = True
                    btn1.Enabled = True
                End If
            ElseIf (zkipFlg = -1) AndAlso ((ve.IndexOf("GECB") >= 0) AndAlso (ve.IndexOf("DRIVE") >= 0)) Then
                ' A screen showing GECB and DRIVE enables the controls and records the ACD
                ' platform, but leaves zkipFlg at -1.
                cn.Enabled = True
                btn1.Enabled = True
                zkipFlg = -1
                HardPlatform = HARD_PLTFORM.ACD        'HP1
            ElseIf (ve.IndexOf("UCMPS") >= 0) Then
                'check if normal unit
                If onePass <= 1 Then
                    ' This branch is reached whatever zkipFlg is, and it shares the onePass
                    ' counter with the OCSS branch. Once that counter has passed 1, zkipFlg
                    ' becomes 0 and the controls are enabled.
                    System.Threading.Thread.Sleep(100)
                    onePass = onePass + 1
                    Exit Sub
                Else
                    zkipFlg = 0          'zkip無し
                    zlb.Text = "無"
                    cn.Enabled = True
                    btn1.Enabled = True
                End If
                'make SVT to restart so that the system will execute these functions 
                'to cut-off the relay
                ' Only while the board is not yet known: 決定 still disabled (which it also reads while a
                ' MsgBox is open), and neither zkipFlg nor the GECB platform decided.
            ElseIf zkipFlg = -1 AndAlso HardPlatform <> HARD_PLTFORM.ACD AndAlso btn1.Enabled = False AndAlso ForOnetime < 1 Then
                ' The increment limits this fallback "M" to a single send until something sets
                ' ForOnetime back below 1.
                ForOnetime += 1
                cMain.send("M")
            End If

    End Sub

    ''' <summary>
    ''' Feeds each received byte through a state machine kept in Flg. 0 means nothing has been
    ''' parsed yet: startup, after a skipped packet, or after an ESC not followed by '['. 1 follows
    ''' ESC, 2 follows ESC[, 3 follows a ';' separator, 4 is plain text, and 255 marks a packet to
    ''' skip. Text bytes are written into Ansi_Buf at cursor X/Y, escape sequences move the cursor
    ''' or blank cells, and after a full pass AddData is queued to render the result.
    ''' </summary>
    Private Sub AddData2(ByVal strbyte() As Byte, ByVal length As Integer)
        Dim d As New AddDataDelegate(AddressOf AddData)

        Dim int_count1, x1, x2, i As Integer

        For int_count1 = 0 To length - 1
            '電源投入時またはSVT電源切断後の最初の受信データは読み飛ばし
            If Flg = 0 Then
                ' Reaching Flg 0 stops the Tim1 timeout and sets SvtMode to 0, so later bytes take
                ' the parsing branch. It also clears JobName, so 決定_Click reads it from the screen
                ' again. While Flg stays 0, bytes other than ESC match no branch below, so they
                ' are ignored and each one passes through this block again.
                Flg = 0
                Tim1.Enabled = False
                SvtMode = 0
                If SvtMode = 0 Then

                    Static restart_count As New Integer

                    JobName = ""

                    'timeout_restart_count
                    If restart_count > 3 Then
                        send("M", 10557)
                        restart_count = 0
                    Else
                        restart_count = restart_count + 1
                    End If

                    cn.Text = "切断"

                Else
                    MsgBox("基板の通信モードが異なるため、本ツールは使用できません。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "基板の通信モードが異なります。")
                    SerialClose()
                End If

            End If

            'データの解析
            If SvtMode = 0 Then
                '------------------------------------------------
                'NEC or Hitachi
                '------------------------------------------------
                If strbyte(int_count1) = &H1B Then
                    ' ESC is checked before the current state, so a new sequence aborts any
                    ' unfinished one and clears both parameters.
                    Flg = 1
                    iNo1 = 0
                    iNo2 = 0
                ElseIf Flg = 1 Then
                    ' Any byte other than '[' after ESC drops back to Flg 0, so the bytes that
                    ' follow are ignored until the next ESC.
                    If Chr(strbyte(int_count1)) = "[" Then
                        Flg = 2
                    Else
                        Flg = 0
                    End If
                ElseIf Flg = 4 Then

                    'リターンコード処理
                    If strbyte(int_count1) = &HD Then
                        ' CR returns to column 1, and LF moves only from row 0 to row 1. There is
                        ' no scrolling, so further line feeds on row 1 have no effect.
                        X = 1
                        'ラインフィールド処理
                    ElseIf strbyte(int_count1) = &HA Then
                        If Y = 0 Then
                            Y = 1
                            'バックコース処理
                        End If

                    ElseIf strbyte(int_count1) = &H8 Then
                        ' Backspace blanks the cell left of the cursor. At column 1 of row 1 it
                        ' blanks row 0, column 16, without moving the cursor.
                        If X > 1 Then
                            X = X - 1
                            Ansi_Buf(Y, X) = " "
                        ElseIf X = 1 And Y = 1 Then
                            Ansi_Buf(0, 16) = " "
                        End If

                        'デリート処理
                    ElseIf strbyte(int_count1) = &H7F Then
                        Ansi_Buf(Y, X) = " "
                    Else

                        ' Printable ASCII is stored as is and every other byte as "*". The cursor
                        ' advances up to column 17, after which further characters keep
                        ' overwriting column 17.
                        If strbyte(int_count1) >= &H20 And strbyte(int_count1) < &H7F Then
                            Ansi_Buf(Y, X) = Chr(strbyte(int_count1))
                        Else
                            Ansi_Buf(Y, X) = "*"
                        End If

                        If X <= 16 Then
                            X = X + 1
                        End If

                    End If


                ElseIf Flg >= 2 Then
                    ' While Flg is 2, every digit replaces iNo1, so only the last digit before ';'
                    ' or the final letter counts. After ';' (Flg 3) the first digit sets iNo2 and
                    ' later ones append to it. For example, ESC[2;12H gives iNo1 2 and iNo2 12,
                    ' and H then sets X to 12 and Y to 1.
                    If IsNumeric(Chr(strbyte(int_count1))) Then
                        If iNo1 = 0 Or Flg = 2 Then
                            iNo1 = Val(Chr(strbyte(int_count1)))
                        ElseIf iNo2 = 0 Then
                            iNo2 = Val(Chr(strbyte(int_count1)))
                        Else
                            iNo2 = iNo2 * 10 + Val(Chr(strbyte(int_count1)))
                        End If
                    ElseIf Chr(strbyte(int_count1)) = "H" Then


                        ' ESC[row;colH needs both parameters non-zero; otherwise, as with a bare
                        ' ESC[H, the cursor goes home to column 1 of row 0. The row is one-based
                        ' in the sequence and zero-based in Y, and both values are clamped to the
                        ' two-by-sixteen screen.
                        If iNo1 <> 0 And iNo2 <> 0 Then


                            X = iNo2
                            Y = iNo1 - 1

                            If X < 1 Then
                                X = 1
                            ElseIf X > 16 Then
                                X = 16
                            End If

                            If Y < 0 Then
                                Y = 0
                            ElseIf Y > 1 Then
                                Y = 1
                            End If

                        Else
                            X = 1
                            Y = 0

                        End If

                        Flg = 4
                    ElseIf iNo1 <> 0 And Chr(strbyte(int_count1)) = ";" Then
                        Flg = 3
                    Else
                        ' Any other byte ends the sequence. The letters below act on the cursor or
                        ' the buffer, an unknown letter or a ';' with no first parameter does
                        ' nothing, and Flg returns to 4 in every case.
                        If Chr(strbyte(int_count1)) = "K" Then
                            ' Erase in line on row Y. A parameter of 2 blanks columns 1 to 16, 1
                            ' blanks from column 1 to the cursor, and anything else blanks from
                            ' the cursor to 16. For example, ESC[K with X at 5 blanks columns 5 to
                            ' 16.
                            If iNo1 = 2 Then
                                x1 = 1
                                x2 = 16
                            ElseIf iNo1 = 1 Then
                                x1 = 1
                                x2 = X
                            Else
                                x1 = X
                                x2 = 16
                            End If
                            For i = x1 To x2
                                Ansi_Buf(Y, i) = " "
                            Next
                        ElseIf Chr(strbyte(int_count1)) = "J" Then
                            ' Erase in display over the two rows. A parameter of 2 blanks both
                            ' rows. 1 blanks up to the cursor, plus all of row 0 when the cursor
                            ' is on row 1. Anything else blanks from the cursor on, plus all of
                            ' row 1 when the cursor is on row 0.
                            If iNo1 = 2 Then
                                For i = 1 To 16
                                    Ansi_Buf(0, i) = " "
                                    Ansi_Buf(1, i) = " "
                                Next
                            ElseIf iNo1 = 1 Then
                                For i = 1 To X
                                    Ansi_Buf(Y, i) = " "
                                Next
                                If Y = 1 Then
                                    For i = 1 To 16
                                        Ansi_Buf(0, i) = " "
                                    Next
                                End If
                            Else
                                For i = X To 16
                                    Ansi_Buf(Y, i) = " "
                                Next
                                If Y = 0 Then
                                    For i = 1 To 16
                                        Ansi_Buf(1, i) = " "
                                    Next
                                End If
                            End If

                        ElseIf Chr(strbyte(int_count1)) = "A" Then
                            ' Cursor up and down change Y by iNo1 and clamp it to 0 or 1; with no
                            ' parameter, Y stays as is.
                            If iNo1 > 0 Then
                                Y = Y - iNo1

                            End If
                            If iNo1 <> 0 And Y < 0 Then
                                Y = 0
                            End If
                        ElseIf Chr(strbyte(int_count1)) = "B" Then
                            If iNo1 > 0 Then
                                Y = Y + iNo1

                            End If

                            If iNo1 <> 0 And Y > 1 Then
                                Y = 1
                            End If
                        ElseIf Chr(strbyte(int_count1)) = "C" Then
                            ' Cursor right and left move X by iNo1 with no default of 1, so ESC[C
                            ' with no digit leaves X unchanged. The result is kept within 1 to 16.
                            X = X + iNo1

                            If X > 16 Then
                                X = 16
                            End If

                        ElseIf Chr(strbyte(int_count1)) = "D" Then
                            X = X - iNo1
                            If X < 1 Then
                                X = 1
                            End If

                        ElseIf Chr(strbyte(int_count1)) = "f" Then '20150212UTME3G039K_N　Neo　と同じ動作に変更 "f", "h"　→　同じ処理に変更
                            ' f positions like H but without the home fallback. A missing
                            ' parameter yields 0 or -1 before the clamp, so ESC[f also ends at
                            ' column 1 of row 0.
                            X = iNo2
                            Y = iNo1 - 1

                            If X < 1 Then
                                X = 1
                            ElseIf X > 16 Then
                                X = 16
                            End If

                            If Y < 0 Then
                                Y = 0
                            ElseIf Y > 1 Then
                                Y = 1
                            End If

                        ElseIf Chr(strbyte(int_count1)) = "s" Then
                            Sav_X = X
                            Sav_Y = Y

                        ElseIf Chr(strbyte(int_count1)) = "u" Then

                            If Sav_X <> 0 Then
                                X = Sav_X
                                Y = Sav_Y
                            End If

                        End If
                        Flg = 4
                    End If

                End If
                '------------------------------------------------
            ElseIf SvtMode <> 255 Then
                SvtMode = 255
                MsgBox("基板の通信モードが異なるため、本ツールは使用できません。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "基板の通信モードが異なります。")
                Exit Sub
            Else
                '------------------------------------------------
                'Mitsubishi
                '------------------------------------------------
                If Flg = 255 And length = 6 Then
                    ' When the port was closed through cn or Timer2_Tick, Flg is 255 and SvtMode
                    ' is 255, so the first packet of the next connection lands here. Its six
                    ' characters are kept in s_buf only when it is exactly 6 bytes long. In every
                    ' case the whole packet is dropped, Flg goes to 0, and AddData is not queued.
                    s_buf = Chr(strbyte(int_count1)) + Chr(strbyte(int_count1 + 1)) + Chr(strbyte(int_count1 + 2)) +
                            Chr(strbyte(int_count1 + 3)) + Chr(strbyte(int_count1 + 4)) + Chr(strbyte(int_count1 + 5))
                End If
                '6バイト以外の受信データも読み飛ばし、次のデータから解析する
                Flg = 0
                Exit Sub
            End If

        Next
        ' AddData runs as a separate queued call once the whole packet has been parsed; packets
        ' that exit early above never reach this line.
        Me.BeginInvoke(d)
    End Sub

    'シリアルポートデータ受信イベント
    Delegate Sub AddDataDelegate2(ByVal strbyte() As Byte, ByVal length As Integer)
    ''' <summary>
    ''' Reads up to 200 bytes per event into a fresh 201-byte array and passes the array with the
    ''' byte count to AddData2 via BeginInvoke. MonoReceive also calls this handler on its polling
    ''' thread.
    ''' </summary>
    Private Sub Serial1_DataReceived(sender As Object, _
          e As System.IO.Ports.SerialDataReceivedEventArgs) _
            Handles Serial1.DataReceived

        '別スレッドからコントロールにアクセスするためのデリゲート
        Dim d2 As New AddDataDelegate2(AddressOf AddData2)

        'バッファ用
        Dim tmp As String
        Dim strbyte(200) As Byte
        Dim length As Integer


        '受信実行時
        If RFlg = 1 Then

            'シリアルポートから読み込み
            Try
                ' Read returns how many bytes actually arrived, at most 200. length carries that
                ' count, so only those bytes of strbyte are parsed.
                length = Serial1.Read(strbyte, 0, 200)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
                Exit Sub
            End Try


            'デバッグ時
            If Debugfg = True Then
                ' The reply to &HF6 is reshaped only in debug mode, and only while f6resultFlg is
                ' 1 after SerialOpen. The goal is a six-byte frame that starts with "SN" and ends
                ' in digits. The bytes are decoded with code page 932 (Shift-JIS) for the search.
                tmp = System.Text.Encoding.GetEncoding(932).GetString(strbyte)

                If f6resultFlg = 1 Then     '←ここが1(送信済み)ならば受信を6長さへ制御

                    ' A read of exactly 6 bytes is accepted as the reply. A longer read is cut to
                    ' the first "SN" plus four characters, kept only when those four are numeric;
                    ' for example, "xxSN1234yy" is passed on as SN1234 with length 6. When no full
                    ' frame is found, Substring throws, tmp becomes empty, and the data is passed
                    ' on unchanged.
                    If length = 6 Then
                        f6resultFlg = 0
                    ElseIf length > 6 Then
                        Try
                            tmp = tmp.Substring(tmp.IndexOf("SN"), 6)
                        Catch ex As Exception
                            tmp = ""
                        End Try

                        If tmp.Length = 6 Then
                            If IsNumeric(tmp.Substring(2)) Then
                                length = 6
                                Dim buf As Byte() = System.Text.Encoding.GetEncoding(932).GetBytes(tmp)
                                Buffer.BlockCopy(buf, 0, rcvbyte, 0, length)
                                Buffer.BlockCopy(rcvbyte, 0, strbyte, 0, length)
                            End If
                        End If
                        f6resultFlg = 0 '受信完了
                    Else        '受信データ数1以上6未満
                        ' Short reads are appended to rcvbyte at rcvcnt, and nothing is passed on
                        ' until at least six bytes have gathered. If the total is exactly six, it
                        ' must start with "SN"; otherwise the handler returns with the flag still
                        ' set and keeps waiting.
                        Buffer.BlockCopy(strbyte, 0, rcvbyte, rcvcnt, length)
                        rcvcnt = rcvcnt + length

                        If rcvcnt < 6 Then  'まだ6バイト揃っていない
                            Exit Sub
                        ElseIf rcvcnt > 6 Then   '6バイト以上
                            'データの中に"SN"を含んでいればそれ以降を取り出し
                            tmp = System.Text.Encoding.GetEncoding(932).GetString(rcvbyte)
                            Try
                                tmp = tmp.Substring(tmp.IndexOf("SN"), 6)
                            Catch ex As Exception
                                tmp = ""
                            End Try
                            If tmp.Length = 6 Then
                                If IsNumeric(tmp.Substring(2)) Then
                                    length = 6
                                    Dim buf As Byte() = System.Text.Encoding.GetEncoding(932).GetBytes(tmp)
                                    Buffer.BlockCopy(buf, 0, rcvbyte, 0, length)
                                    Buffer.BlockCopy(rcvbyte, 0, strbyte, 0, length)
                                End If
                            End If
                        Else '6バイトジャストのとき
                            tmp = System.Text.Encoding.GetEncoding(932).GetString(rcvbyte)
                            If tmp.IndexOf("SN") <> 0 Then
                                'フレームのスタートが"SN"となっていない
                                Exit Sub
                            End If
                            length = 6
                            Buffer.BlockCopy(rcvbyte, 0, strbyte, 0, length)
                        End If
                        f6resultFlg = 0 '受信完了
                    End If

                End If

            End If
            ' length is the byte count, not the array size, so AddData2 ignores the unused tail of
            ' strbyte.
            Me.BeginInvoke(d2, strbyte, length)
        Else
            Serial1.DiscardInBuffer()
        End If
        Exit Sub

    End Sub

    Private Sub 終了_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ex.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Overwrites FileSpace\COM_Port.ini with the single line "Port Name:" plus the current port
    ''' name, in Shift-JIS, which is the format ReadINI parses. A write error is only shown.
    ''' </summary>
    Public Sub WriteINI()
        Try       'COM_Port.iniの書き込み
            Dim sw As New System.IO.StreamWriter(FileSpace & "\COM_Port.ini", False, System.Text.Encoding.GetEncoding("Shift-JIS"))
            sw.WriteLine("Port Name:" & Serial1.PortName)
            sw.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads only the first line and takes the text after the first colon as the port name, so
    ''' "Port Name:COM3" sets COM3. A missing file leaves PortName unchanged.
    ''' </summary>
    Private Sub ReadINI()
        If File.Exists(FileSpace & "\COM_Port.ini") = True Then
            Dim sr As New System.IO.StreamReader(FileSpace & "\COM_Port.ini", System.Text.Encoding.GetEncoding("Shift-JIS"))

            Dim readTxt As String
            readTxt = sr.ReadLine()
            Dim readWord() As String = readTxt.Split(New Char() {":"c})
            Serial1.PortName = readWord(1)
            sr.Close()
        End If
    End Sub

    ''' <summary>
    ''' Refuses to continue unless the port is open and SvtMode is 0, which AddData2 sets once data
    ''' has been parsed. It then reads the job name from the screen if none is known yet and records
    ''' the model and test type from the radio buttons. Finally it publishes them to
    ''' modelType_MainClass and testType_MainClass, stops Monitor_Timer, and opens the test
    ''' selection.
    ''' </summary>
    Private Sub 決定_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1.Click
        f6resultFlg = 0                     'HP2切断を確認の場合を考慮
        Dim tx As String = txt1.Text

        If Not Serial1.IsOpen Then
            MsgBox("接続をしてください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "シリアルポート接続されていません。")
            Exit Sub
        ElseIf SvtMode = 255 Then
            MsgBox("PSIBに接続されていないか、PSIBの電源が入っていない状態です。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "PSIBを接続してください。")
            Exit Sub

        ElseIf SvtMode <> 0 Then
            MsgBox("コントローラーの通信タイプが異なります。" & vbCrLf & "設定を確認してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "通信タイプが異なります。")
            Exit Sub
        End If

        '基板Type取得メニュー内BOARD, T-YPE　を利用
        If JobName = "" And (tx Like "*EE=*") Then
        tx = Str_R(tx, 13)
        tx = Trim(tx)
        JobName = Str_L(tx, InStr(tx & " ", " ") - 1)
        End If

        ' With neither rb1 nor rb2 checked, Model_Type keeps its previous value, whereas an
        ' unchecked rb3 and rb4 always give Test_Type 2.
        If rb1.Checked = True Then
            Model_Type = 0
        ElseIf rb2.Checked = True Then
            Model_Type = 1
        End If

        If rb3.Checked = True Then
            Test_Type = 0
        ElseIf rb4.Checked = True Then
            Test_Type = 1
        Else
            Test_Type = 2
        End If
        'Type変数をほかのフォームの反映
        modelType_MainClass = Model_Type
        testType_MainClass = Test_Type
        Monitor_Timer.Enabled = False
        Monitor_Timer.Stop()
        SelectTestType()

    End Sub

    ''' <summary>
    ''' Wraps the VB Left function; a len beyond the string's length returns the whole string.
    ''' </summary>
    Public Function Str_L(ByVal str As String, ByVal len As Integer) As String
        Return Microsoft.VisualBasic.Left(str, len)
    End Function

    ''' <summary>
    ''' Wraps the VB Right function; send calls it with length minus one to drop the first
    ''' character.
    ''' </summary>
    Public Function Str_R(ByVal str As String, ByVal len As Integer) As String
        Return Microsoft.VisualBasic.Right(str, len)
    End Function

    ''' <summary>
    ''' Blocks the calling thread. Every caller in this class runs on the UI thread, so the window
    ''' does not repaint during the pause.
    ''' </summary>
    Public Sub wait(ByVal msec As Integer)
        System.Threading.Thread.Sleep(msec)
    End Sub

    Private Sub ヘルプToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ヘルプToolStripMenuItem.Click
        Dim txt As String
        txt = "ソフトウェア : " & scnTxt
        txt = txt & vbCrLf & vbCrLf
        txt = txt & "バージョン : " & vTxt
        txt = txt & vbCrLf & vbCrLf
        txt = txt & cTxt
        txt = txt & vbCrLf & vbCrLf

        MsgBox(txt, , "バージョン表示")

    End Sub

    ''' <summary>
    ''' Counts ticks since the last connect. When TimCnt is already 10, the eleventh tick stops Tim1
    ''' and Timer2 and reports the failure. AddData2 disables Tim1 once a packet reaches its Flg 0
    ''' step, so the message appears only when that never happened in time.
    ''' </summary>
    Private Sub tim1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tim1.Tick
        If TimCnt = 10 Then '10秒間変化なし
            Tim1.Enabled = False
            TimCnt = 0
            MsgBox("接続に失敗しました。" & vbCrLf & "ツールを再起動してください。", , "")
            conCnt = 0
            Timer2.Enabled = False
        Else
            TimCnt = TimCnt + 1
        End If
    End Sub

    Private Sub key_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles key.Click
        Dim keyForm As New Key
        keyForm.ShowDialog()
        ' Reloads the serial information after the dialog closes.
        serialInfo.GetSN()
    End Sub

    ''' <summary>
    ''' Sends DEL to the board and updates the local copy of row 1 at once: column 14 moves to 15
    ''' and column 14 becomes "0". The change shows in txt2 the next time AddData renders.
    ''' </summary>
    Public Sub TimeClear()
        send(Chr(&H7F))
        Ansi_Buf(1, 15) = Ansi_Buf(1, 14)
        Ansi_Buf(1, 14) = "0"
    End Sub

    ''' <summary>
    ''' Sends "0" and DEL, sets row 1 columns 14 and 15 to "0" locally, then sends a second DEL.
    ''' Each send adds a 300 ms pause, so the call takes at least 0.9 s.
    ''' </summary>
    Public Sub TimeZero()
        send("0")
        send(Chr(&H7F))
        Ansi_Buf(1, 15) = "0"
        Ansi_Buf(1, 14) = "0"
        send(Chr(&H7F))
    End Sub

    Private Sub nbt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nbt.Click
        sendcmd(cb1.SelectedIndex)
    End Sub

    Private Sub cbt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbt.Click
        ' cb2 lists the commands from index 13 of sendcmd onward, so its index is shifted by 13;
        ' index 0 sends a carriage return.
        sendcmd(cb2.SelectedIndex + 13)
    End Sub

    ''' <summary>
    ''' While the board is undecided, the port is open and btn1 is disabled, each tick sends "M" and
    ''' counts the attempt. The timer is paused during the send and any message box, then restarted.
    ''' After ten attempts the port is closed with Flg 255, so the next connection skips its first
    ''' packet. After detection succeeds, or after that close, the next tick takes the Else branch
    ''' and stops the timer.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        'ZKIP未判断で実行
        If zkipFlg = -1 AndAlso Serial1.IsOpen AndAlso btn1.Enabled = False Then
            Timer2.Enabled = False      '一時的に停止

            send("M")

            conCnt = conCnt + 1

            If conCnt >= 10 Then
                conCnt = 0
                txt1.Text = ""
                txt2.Text = ""
                SerialClose()
                Flg = 255
                cn.Enabled = True
                MsgBox("TOP MENUを取得できませんでした。" & vbCrLf & "再度接続を行ってください。", MsgBoxStyle.Exclamation, "切断します。")
            End If
            Timer2.Enabled = True       '再度起動
            Timer2.Start()
        Else    '実行条件に当てはまらない＝終了条件を満たした
            conCnt = 0
            Timer2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Maps a combo index to the key code sent to the board. 0 to 9 send the digits, 10 to 12 send
    ''' M, F and S, and 13 sends a carriage return. 14 to 19 send the letters a to f for the OFF,
    ''' ON, UP, DOWN, DISP IN and SEL OUT keys, and 20 to 25 send R, X, Y, H, &gt; and &lt;. 26
    ''' sends DEL, and any other index sends nothing.
    ''' </summary>
    Private Sub sendcmd(ByVal sel As Integer)
        Select Case sel
            Case 0 '0
                send("0")
            Case 1 '1
                send("1")
            Case 2 '2
                send("2")
            Case 3 '3
                send("3")
            Case 4 '4
                send("4")
            Case 5 '5
                send("5")
            Case 6 '6
                send("6")
            Case 7 '7
                send("7")
            Case 8 '8
                send("8")
            Case 9 '9
                send("9")
            Case 10 'M
                send("M")
            Case 11 'F
                send("F")
            Case 12 'S
                send("S")
            Case 13 'ENTER
                send(vbCr)
            Case 14 'OFF
                send("a")
            Case 15 'ON
                send("b")
            Case 16 'UP
                send("c")
            Case 17 'DOWN
                send("d")
            Case 18 'DISP IN
                send("e")
            Case 19 'SEL OUT
                send("f")
            Case 20 'R
                send("R")
            Case 21 'X
                send("X")
            Case 22 'Y
                send("Y")
            Case 23 'H
                send("H")
            Case 24 'go on ">"
                send(">")
            Case 25 'go back "<"
                send("<")
            Case 26 'clear
                send(Chr(&H7F))
        End Select
    End Sub

    ''' <summary>
    ''' On each tick it sends "M" whenever either rendered line contains Wait or wait. It then
    ''' decides from the same text which board is attached and, for a UCMP board, which unit type,
    ''' enabling btn1 once a UCMP screen is seen.
    ''' </summary>
    Private Sub Monitor_Timer_Tick(sender As Object, e As EventArgs) Handles Monitor_Timer.Tick
        ' Both capitalisations are checked separately. The nested Ifs send a single "M" whenever
        ' at least one of the four checks matches.
        If realtime_monitor_1 Like "*Wait*" = False Then
            If realtime_monitor_1 Like "*wait*" = False Then
                If realtime_monitor_2 Like "*Wait*" = False Then
                    If realtime_monitor_2 Like "*wait*" = False Then
                    Else
                        send("M")
                    End If
                Else
                    send("M")
                End If
            Else
                send("M")
            End If
        Else
            send("M")
        End If


        ' When cUCMPRelay.ForTestFlg is set, a "1:UCMP" line triggers "1M" only on the first such
        ' tick for the life of the process, since UNIT_TYPE_ACTIVATED is Static and never reset
        ' here. "UCMP =8" maps to unit type 2 and "UCMP =D" to type 1.
        If cUCMPRelay.ForTestFlg Then
            If realtime_monitor_1 Like "*1:UCMP*" OrElse realtime_monitor_2 Like "*UCMP =*" Then
                Static UNIT_TYPE_ACTIVATED As Integer = 0
                btn1.Enabled = True
                ConnectedBoard = ConnectedBoard_UCMP
                If realtime_monitor_1 Like "*1:UCMP*" AndAlso UNIT_TYPE_ACTIVATED = 0 Then
                    send("1M")  'get rid of the unknown UMCP state
                    UNIT_TYPE_ACTIVATED = UNIT_TYPE_ACTIVATED + 1
                    wait(100)
                ElseIf realtime_monitor_2 Like "*UCMP =8*" Then
                    autojudged_unittype = 2
                ElseIf realtime_monitor_2 Like "*UCMP =D*" Then
                    autojudged_unittype = 1
                End If
            Else
                ConnectedBoard = ConnectedBoard_OCSS
            End If
        Else
            'automatically make Unit Type change if realtimemonitor2 detects UCMP
            If realtime_monitor_2 Like "*UCMP =8*" OrElse (realtime_monitor_1 Like "*MONITOR=1*" AndAlso realtime_monitor_1 Like "*TEST*") Then
                btn1.Enabled = True
                autojudged_unittype = 2
                ConnectedBoard = ConnectedBoard_UCMP
            ElseIf realtime_monitor_2 Like "*UCMP =D*" OrElse (realtime_monitor_1 Like "*MONITOR=1*" AndAlso realtime_monitor_1 Like "*LOG*") Then
                btn1.Enabled = True
                autojudged_unittype = 1
                ConnectedBoard = ConnectedBoard_UCMP
            Else
                ConnectedBoard = ConnectedBoard_OCSS
            End If
        End If

    End Sub
End Class
