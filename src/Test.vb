''' <summary>
''' 各機能を実行する画面。selectedTestname の機能クラスを作成し、Load を呼んだ後は Timer1 の
''' 周期ごとに Tick を、ボタンのクリックで Click を呼びます。
''' </summary>
Public Class Test

    ''' <summary>
    ''' The job's step number; jobs read and write it directly, and it is reset to 0 each time the
    ''' form is shown.
    ''' </summary>
    Public Step1 As Integer = 0
    ''' <summary>
    ''' 1 の間は Tick を呼びません。
    ''' </summary>
    Public TimerStop As Integer = 0
    Public wait_max_count As Integer = 0
    ''' <summary>
    ''' Advanced by LoopLogChk; initialize_all does not reset it.
    ''' </summary>
    Public LogPage As Integer = 0
    ''' <summary>
    ''' Scratch text for GetParam, overwritten on each call.
    ''' </summary>
    Public Buf As String = ""
    Public SetUpTxt(1) As String
    Public TopFlr As Integer = 0
    Public BtmFlr As Integer = 0

    '実行中の機能クラス
    Private Job As Object = Nothing
    'Tick 実行中のフラグ (MsgBox 表示中に次の Tick が入らないように)
    Private InTick As Boolean = False

    ''' <summary>
    ''' 基板表示の1行目
    ''' </summary>
    Public ReadOnly Property MT1() As String
        Get
            Return Trim(cMain.txt1.Text)
        End Get
    End Property

    ''' <summary>
    ''' 基板表示の2行目
    ''' </summary>
    Public ReadOnly Property MT2() As String
        Get
            Return Trim(cMain.txt2.Text)
        End Get
    End Property

    Private Sub Test_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Hiding also raises this event; leaving here means only a show restarts a job.
        If Me.Visible = False Then
            Exit Sub
        End If
        initialize_all()
        Step1 = 0
        TimerStop = 0
        Me.Text = selectedTestname
        ' A name that matches no Case leaves Job as it was from the previous run.
        Select Case selectedTestname
            Case "ECO空転防止機能確認"
                Job = New ECO
            ' This caption holds a line break, so the selected text must contain vbCrLf too.
            Case "油圧・ECO" & vbCrLf & "リリーフバルブ動作確認"
                Job = New RELIEF
            Case "VF油圧空転防止機能確認"
                Job = New OIL
            Case "運行データ表示"
                Job = New RUN
            Case "時計確認/設定"
                Job = New TIME
            Case "ロープ伸び検出解除"
                Job = New E_CLR
            Case "待機ブレーキ動作テスト"
                Job = New UCMP
            Case "SR1,SR2コンタクタ動作時間"
                Job = New UCMPJR_SR_TIME
            Case "UCMリレーoff時間"
                ' A shared instance, not a new one, so its fields persist across runs; its own
                ' Load clears retry_count and its Click clears executed_enter_flag.
                Job = cUCMPRelay
            Case "リミットスイッチ機能確認"
                Job = New NTSD
            Case "信号動作時間確認"
                Job = New SignalTime
            Case "DBP・セーフティリレーoff時間"
                Job = New DBPandSrelay
        End Select

        ' Job is Object, so these calls are late-bound and resolved by name at run time; E_CLR is
        ' driven through Load_S and Tick_S instead.
        If TypeOf Job Is E_CLR Then
            Job.Load_S()
        Else
            Job.Load()
        End If
        ' Checked after Load, so a zkipFlg value set inside Load already counts here.
        If cMain.zkipFlg = 1 AndAlso (TypeOf Job Is ECO OrElse TypeOf Job Is OIL OrElse TypeOf Job Is RELIEF) Then
            Job.Load2()
            Step1 = 1
            TimerStop = 0
        End If
        ' The timer starts only after the job is loaded, so the first Tick sees a prepared job.
        Timer(True)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' TimerStop pauses the job while Timer1 keeps running.
        If TimerStop <> 0 OrElse InTick Then
            Exit Sub
        End If
        InTick = True
        Try
            If TypeOf Job Is E_CLR Then
                Job.Tick_S()
            Else
                Job.Tick()
            End If
        Finally
            ' Cleared in Finally so an exception in Tick does not block every later tick.
            InTick = False
        End Try
    End Sub

    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1.Click, btn2.Click, btn3.Click, btn4.Click, btn5.Click, btn6.Click, btn7.Click
        ' The job dispatches on the caption; btn8 is not routed here and only closes the form.
        Job.Click(CType(sender, Button).Text)
    End Sub

    '終了 / 戻る
    Private Sub btn8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn8.Click
        Me.Close()
    End Sub

    Private Sub Test_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            ' The timer stops before hiding, so no Tick runs while another form is shown.
            Timer(False)
            KeyHide()
            Me.Hide()
            cSelectTest.Show()
        End If
    End Sub

    Public Sub Timer(ByVal onoff As Boolean)
        Timer1.Enabled = onoff
    End Sub

    Public Sub L1(ByVal txt As String)
        lbl1.Text = txt
    End Sub

    Public Sub L2(ByVal txt As String)
        lbl2.Text = txt
    End Sub

    Public Sub L3(ByVal txt As String)
        lbl3.Text = txt
    End Sub

    Public Sub T1(ByVal txt As String)
        txt1.Text = txt
    End Sub

    Public Sub T2(ByVal txt As String)
        txt2.Text = txt
    End Sub

    ''' <summary>
    ''' テキストが空のボタンは表示しません。
    ''' </summary>
    Private Sub btn_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1.TextChanged, btn2.TextChanged, btn3.TextChanged, btn4.TextChanged, btn5.TextChanged, btn6.TextChanged, btn7.TextChanged, btn8.TextChanged
        CType(sender, Button).Visible = (CType(sender, Button).Text <> "")
    End Sub

    Public Sub B1(ByVal txt As String)
        btn1.Text = txt
    End Sub

    Public Sub B2(ByVal txt As String)
        btn2.Text = txt
    End Sub

    Public Sub B3(ByVal txt As String)
        btn3.Text = txt
    End Sub

    Public Sub B4(ByVal txt As String)
        btn4.Text = txt
    End Sub

    Public Sub B5(ByVal txt As String)
        btn5.Text = txt
    End Sub

    Public Sub B6(ByVal txt As String)
        btn6.Text = txt
    End Sub

    Public Sub B7(ByVal txt As String)
        btn7.Text = txt
    End Sub

    Public Sub B8(ByVal txt As String)
        btn8.Text = txt
    End Sub

    Public Function GetB1() As String
        Return btn1.Text
    End Function

    Public Sub Wait_Text()
        T1("")
        T2("しばらくお待ちください。")
    End Sub

    Public Sub Unusable_Text()
        ' Set first so no further Tick overwrites this message.
        TimerStop = 1
        T1("")
        T2("")
        L2("")
        B1("")
        B8("終了")
        L1("接続されているコントローラは、この機能に対応していません。")
    End Sub

    Public Sub KeyShow()
        cKeyPad.Show()
    End Sub

    Public Sub KeyHide()
        cKeyPad.Hide()
    End Sub

    ''' <summary>
    ''' 文字とボタンを消去し、lbl1, txt1, txt2 をデザイナーの状態に戻します。
    ''' </summary>
    Public Sub initialize_all()
        L1("")
        L2("")
        L3("")
        T1("")
        T2("")
        B1("")
        B2("")
        B3("")
        B4("")
        B5("")
        B6("")
        B7("")
        B8("終了")
        Change_lbl1_Range(9, 36, 286, 220)
        Change_lbl1_FontSize(9, ContentAlignment.TopLeft)
        Change_txt1_FontSize(12, HorizontalAlignment.Left)
        Change_txt2_FontSize(12, HorizontalAlignment.Left)
    End Sub

    Public Sub Change_lbl1_Range(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        lbl1.Location = New Point(x, y)
        lbl1.Size = New Size(w, h)
    End Sub

    Public Sub Change_lbl1_FontSize(ByVal size As Single, ByVal align As ContentAlignment)
        ' Every font here uses cMain.fName, so size changes keep the same face.
        lbl1.Font = New Font(cMain.fName, size)
        lbl1.TextAlign = align
    End Sub

    Public Sub Change_txt1_FontSize(ByVal size As Single, ByVal align As HorizontalAlignment)
        txt1.Font = New Font(cMain.fName, size)
        txt1.TextAlign = align
    End Sub

    Public Sub Change_txt2_FontSize(ByVal size As Single, ByVal align As HorizontalAlignment)
        txt2.Font = New Font(cMain.fName, size)
        txt2.TextAlign = align
    End Sub

    ''' <summary>
    ''' MT2 の最初の ":" の後から次の空白までの値
    ''' </summary>
    Public Function GetParam() As Integer
        ' InStr is 1-based, so length minus the colon position counts the characters after the
        ' colon: with "T:25 ms", 7 minus 2 keeps "25 ms", and the space at 3 leaves 2 characters,
        ' "25".
        Buf = cMain.Str_R(MT2, MT2.Length - InStr(MT2, ":"))
        GetParam = cMain.Str_L(Buf, InStr(Buf, " ") - 1)
    End Function

    ''' <summary>
    ''' エラーログを1ページずつ確認します。確認するページが残っている間 True を返します。
    ''' </summary>
    Public Function LoopLogChk() As Boolean
        ' Incremented before the compare: from 0, calls return True while LogPage is 1 to 9, and
        ' the tenth returns False.
        LogPage = LogPage + 1
        Return LogPage < LOG_PAGE_MAX
    End Function
    Private Const LOG_PAGE_MAX As Integer = 10

    ''' <summary>
    ''' 16文字を8文字ずつ val1, val2 に分けます。
    ''' </summary>
    Public Function RetVal(ByVal txt As String) As _Val
        Dim v As _Val
        ' Mid is 1-based; text shorter than 16 gives short or empty parts, and characters past 16
        ' are ignored.
        v.val1 = Trim(Mid(txt, 1, 8))
        v.val2 = Trim(Mid(txt, 9, 8))
        Return v
    End Function

End Class
