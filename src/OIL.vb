''' <summary>
''' Runs an operator-guided check of the VF hydraulic anti-idle-rotation (空転防止) function, driving a
''' step machine stored in cTest.Step1. A polling timer calls Tick, which reads the controller's two
''' display lines and advances the step when expected text appears; Click advances it on the
''' operator's 「次へ」/「はい」 buttons and sends keystrokes through cMain.send. cMain.zkipFlg selects one
''' of two independent step sequences, and both Tick and Click branch on it. Tick branches that
''' pause polling set cTest.TimerStop to 1, and every Click ends by setting it back to 0, so Tick
''' and Click must take turns.
''' </summary>
Public Class OIL
    ''' <summary>
    ''' Scratch text shared by GetParam and Tick step 4; each use overwrites it.
    ''' </summary>
    Dim Buf As String = ""
    ''' <summary>
    ''' MT1 and MT2 are refreshed from cMain's two text boxes (trimmed) at the start of each Tick;
    ''' the zkipFlg = 1 branch mostly matches against cTest.MT1/cTest.MT2 instead.
    ''' </summary>
    Dim MT1 As String = ""
    Dim MT2 As String = ""
    Dim Logtxt1(3) As String
    Dim Logtxt2(3) As String


    ''' <summary>
    ''' Reads a number from MT2 even though Tick matches the label on MT1. Str_R gets the count of
    ''' characters after the first colon, then Str_L gets the count before the first space of that
    ''' remainder. For "ABC:12 x" (length 8, colon at 4): Str_R(…, 4) gives "12 x", space at 3,
    ''' Str_L(…, 2) gives "12". The result becomes Integer through implicit conversion.
    ''' </summary>
    Private Function GetParam() As Integer
        Buf = cMain.Str_R(MT2, MT2.Length - InStr(MT2, ":"))
        GetParam = cMain.Str_L(Buf, InStr(Buf, " ") - 1)
    End Function

    ''' <summary>
    ''' Pauses polling and shows the first instruction with 「次へ」, so nothing happens until Click
    ''' receives that button.
    ''' </summary>
    Public Sub Load()

        cTest.TimerStop = 1
        cTest.L1("ストップバルブを閉めて、かごが走行しない状態でモータを回転させ、" & _
        "空転防止機能によりモータが停止することを確認します。" + vbCrLf + vbCrLf + "かごを最下階に移動させてから「次へ」を押してください。")
        cTest.B1("次へ")

    End Sub

    Public Sub Load2()

        cMain.send("M22", 0)    ' ポール110w Blk,118w Blkのログ
    End Sub

    ''' <summary>
    ''' Called by the polling timer while cTest.TimerStop is 0. Each call performs at most one
    ''' action for the current step; steps with empty cases only wait for Click to move them on.
    ''' </summary>
    Public Sub Tick()

        MT1 = Trim(cMain.txt1.Text)
        MT2 = Trim(cMain.txt2.Text)

        ' zkipFlg = 1 sequence: each step waits for a keyword from the controller and counts
        ' "please wait" ticks.
        If cMain.zkipFlg = 1 Then

            Select Case cTest.Step1

                Case 1
                    ' Step 1 is left only on "start"; on "Not available" it stays at 1 and shows
                    ' the unusable text.
                    If cTest.MT1 Like "*start*" Then
                        cTest.T1("")
                        cTest.T2("")
                        cTest.B1("次へ")
                        cTest.B8("終了")
                        cTest.L2("～内容説明～")
                        cTest.L1("ストップバルブを閉めて、かごが走行しない状態でモータを回転させ、空転防止機能によりモータが停止することを確認します。" + vbCrLf + vbCrLf + "かごを最下階に移動させてから「次へ」を押してください。")
                        cTest.Step1 = 2
                    ElseIf cTest.MT1 Like "*Not available*" Then
                        cTest.Unusable_Text()
                    End If

                ' Steps 2, 4, 5, 8 and 9 have no Tick work here; Click moves them on.
                Case 2

                Case 3
                    If cTest.MT1 Like "*close*" Then
                        cTest.B1("")
                        cTest.B2("はい")
                        cTest.B8("終了")
                        cTest.L2("")
                        cTest.T1("")
                        cTest.T2("")
                        cTest.L1("かごが最下階にあることを確認してから、ストップバルブを閉めてください。" + vbCrLf + vbCrLf + "ストップバルブを閉めましたか？")
                        cTest.Step1 = 4
                    ElseIf cTest.MT2 Like "*please wait*" Then
                        If cTest.wait_max_count >= 120 Then
                            cTest.B8("終了")
                        Else
                            cTest.wait_max_count += 1
                        End If
                    End If

                Case 4

                Case 5


                Case 6
                    If cTest.MT1 Like "*ready*" Then
                        ' A carriage return starts the rotation and moves to step 7; declining
                        ' sends "M" and ends the test at step 11.
                        If MsgBox("モータを回転させます。" + vbCrLf + "よろしいですか？", MsgBoxStyle.YesNo, "機能確認") = MsgBoxResult.Yes Then
                            cTest.wait_max_count = 0
                            cTest.B1("")    ' ログチェック
                            cTest.B2("")
                            cTest.B8("")    ' 終了
                            cTest.T1("")
                            cTest.T2("")
                            cTest.Step1 = 7
                            cTest.L1("空転防止機能確認中です!" + vbCrLf + vbCrLf + "空転防止機能により、かごが停止するのを待っています。")
                            cMain.send(vbCr, 0)
                            cMain.wait(200)
                        Else
                            cMain.send("M", 0)
                            cMain.wait(200)
                            cTest.B8("終了")
                            cTest.T1("")
                            cTest.T2("")
                            cTest.Step1 = 11
                        End If
                    ElseIf cTest.MT2 Like "*please wait*" Then
                        If cTest.wait_max_count >= 120 Then
                            cTest.B8("終了")
                        Else
                            cTest.wait_max_count += 1
                        End If
                    End If

                Case 7
                    ' On "finished", ">" is sent and step 8 waits for 「はい」 after the CNST switch
                    ' is set back.
                    If cTest.MT1 Like "*finished*" Then    ' チェック中
                        cTest.wait_max_count = 0
                        cTest.L2("")
                        cTest.B1("") ' ログチェック
                        cTest.B2("はい")
                        cTest.B8("")    ' 終了
                        cTest.L1("テストが終了しました。" + vbCrLf + vbCrLf + "コントローラーにある【CNST】スイッチを" + """" + "TEST" + """" + "側にしてください。" + vbCrLf + "スイッチを" + """" + "TEST" + """" + "にしたら「はい」を押してください。")
                        cMain.send(">", 0)
                        cMain.wait(200)
                        cTest.Step1 = 8
                    ElseIf cTest.MT2 Like "*please wait*" Then
                        If cTest.wait_max_count >= 120 Then
                            cTest.B8("終了")
                        Else
                            cTest.wait_max_count += 1
                        End If
                    End If

                Case 8

                Case 9


                Case 10
                    ' Unlike the other patterns, "finish*" and "failed*" must appear at the start
                    ' of cTest.MT1.
                    If cTest.MT1 Like "finish*" Then
                        MsgBox("空転防止機能は正常に動作しました。", MsgBoxStyle.OkOnly, "ログの確認が出来ました。")
                        cTest.B1("")
                        cTest.B2("")
                        cTest.B8("終了")
                        cTest.L2("")
                        cTest.T1("")
                        cTest.T2("")
                        cTest.Step1 = 11
                        cTest.L1("設定を元に戻しました。" + vbCrLf + "VF油圧空転機能確認を終了します。")
                    ElseIf cTest.MT1 Like "failed*" Then
                        MsgBox("空転防止機能は動作しませんでした。" + vbCrLf + "エレベータが正常に走行することを確認した後、再度試みてください。", MsgBoxStyle.OkOnly, "ログの確認は出来ませんでした。")
                        cTest.B1("")
                        cTest.B2("")
                        cTest.B8("終了")
                        cTest.L2("")
                        cTest.T1("")
                        cTest.T2("")
                        cTest.Step1 = 11
                        cTest.L1("設定を元に戻しました。" + vbCrLf + "VF油圧空転機能確認を終了します。")
                    ElseIf cTest.MT2 Like "*please wait*" Then
                        If cTest.wait_max_count >= 120 Then
                            cTest.B8("終了")
                        Else
                            cTest.wait_max_count += 1
                        End If
                    End If

                Case 11
                    ' Terminal step; it only keeps clearing the wait counter.
                    cTest.wait_max_count = 0

            End Select
        Else

            ' zkipFlg ≠ 1 sequence: Tick pages through controller screens with ">" and "<" until
            ' the expected text is on MT1.
            Select Case cTest.Step1

                Case 1
                    ' Step 1 is reached from Click's initial keystrokes and moves straight on to
                    ' reading the settings.
                    cTest.Step1 = 2

                Case 2
                    cTest.Wait_Text()
                    cTest.L1("設定の確認中です。")
                    ' Top floor, bottom floor and rotation time are read as the pages go by; any
                    ' other page just sends ">" to advance. Only "CAR NON ST" ends the scan, so
                    ' pages seen out of order can leave TopFlr or BtmFlr at earlier values.
                    If MT1 Like "*TOP FLOOR*" Then          ' 最上階？
                        cTest.TopFlr = GetParam()
                        cMain.send(">", 0)
                    ElseIf MT1 Like "*BOTTOM FLOOR*" Then       ' 最下階？
                        cTest.BtmFlr = GetParam()
                        cMain.send(">", 0)
                    ElseIf MT1 Like "*CAR NON ST*" Then         ' 空転防止時間
                        cMain.TimerCount = GetParam()
                        ' M111 is sent and step 4 reads the car position on the next tick.
                        cMain.send("M111", 0)
                        cTest.Step1 = 4
                    Else
                        cMain.send(">", 0)
                    End If

                Case 3

                Case 4
                    ' Slices characters 3–4 of MT1: for a 6-character line, Str_R(…, 4) then
                    ' Str_L(…, 2) gives the 3rd and 4th characters.
                    Buf = cMain.Str_R(MT1, MT1.Length - 2) ' かごの位置を確認
                    Buf = cMain.Str_L(Buf, 2)
                    cTest.T1("現在のかご位置(階床):" + Buf)
                    cTest.T2("")
                    cTest.L2("")

                    If IsNumeric(Buf) Then
                        ' Buf goes through CInt, so a field "05" equals a TopFlr of 5.
                        If cTest.TopFlr = CInt(Buf) Then           ' 最上階にあるか？
                            ' Polling stops while the operator decides. On yes, BtmFlr and a
                            ' carriage return send the car down, then a 5-second wait precedes
                            ' restarting the timer, so step 4 rereads the position.
                            cTest.TimerStop = 1
                            If MsgBox("かごを移動する必要があります。最下階へ移動させますか？", MsgBoxStyle.YesNo, "現在、最上階です。") = MsgBoxResult.Yes Then
                                cMain.send(cTest.BtmFlr, 0)
                                cMain.wait(200)
                                cMain.send(vbCr, 0)
                                cTest.B1("")
                                cMain.wait(5000)
                                cTest.TimerStop = 0
                            Else
                                cTest.B8("終了")
                            End If

                        Else

                            ' BtmFlr is shown with two digits, e.g. 3 becomes "03".
                            cTest.L1("※ 最下階の階床は " & Format$(cTest.BtmFlr, "00") & " です。" + vbCrLf + vbCrLf + _
                                    "かごが最下階にあることを確認してから、ストップバルブを閉めてください。" + vbCrLf + "ストップバルブを閉めましたか？")
                            ' 位置調整
                            cTest.lbl3.Location = New System.Drawing.Point(10, 250)
                            cTest.lbl3.Font = New System.Drawing.Font(cMain.fName, 15)
                            cTest.L3("※警告※" & vbCrLf & _
                                     "　試験中に接続を切断した場合、通常運転に復帰できません。")

                            cTest.B1("いいえ")
                            cTest.B2("はい")

                        End If
                    Else
                        ' エラーメッセージ
                        cTest.TimerStop = 1
                        cTest.lbl1.Text += vbCrLf + vbCrLf + "かご位置を取得できませんでした。"
                        cTest.B8("終了")
                    End If

                Case 5
                    cTest.Wait_Text()
                    ' On the test screen, while the second line is not showing "Runn", the setting
                    ' is checked for old:001. If another value is shown, "1" and a carriage return
                    ' are sent and the next tick checks again; once old:001 is seen, polling stops
                    ' at step 6.
                    If MT1 Like "*VFH CNS test*" Then
                        If Not cTest.MT2 Like "*Runn*" Then
                            If MT2 Like "*old:001*" Then
                                cTest.TimerStop = 1
                                cTest.Step1 = 6
                                cTest.L1("コントローラーにある【CNST】スイッチを" + """" + "TEST" + """" + "側にしてください。" + vbCrLf + "スイッチを" + """" + "TEST" + """" + "にしたら「はい」を押してください。")
                                cTest.B1("")
                                cTest.B2("はい")
                                cTest.T1("")
                                cTest.T2("")
                            Else
                                cMain.send("1", 0)      ' 210w old:000
                                cMain.send(vbCr, 0)
                                cMain.wait(200)
                            End If
                        End If
                    Else
                        ' Any other screen sends "<" to step back toward the test screen.
                        cMain.send("<", 0)
                    End If

                Case 6

                Case 7
                    cTest.Wait_Text()

                    ' ログ読み込み
                    If MT2 Like "2804*" Then
                        cTest.TimerStop = 1
                        cTest.B1("次へ")
                        cTest.B2("")
                        MsgBox("空転防止機能は正常に動作しました。", MsgBoxStyle.OkOnly, "ログ確認終了")
                        cTest.L1("「次へ」を押してください。")
                        cTest.T1("")
                        cTest.T2("")
                    ElseIf cTest.LoopLogChk Then
                        cMain.send(">", 0)
                    Else
                        cTest.TimerStop = 1
                        cTest.B1("次へ")
                        cTest.B2("")
                        MsgBox("空転防止機能は動作しませんでした。" + vbCrLf + "エレベータが正常に走行することを確認した後、再度試みてください。", MsgBoxStyle.OkOnly, "ログ確認失敗")
                        cTest.L1("「次へ」を押してください。")
                        cTest.T1("")
                        cTest.T2("")
                    End If

                Case 8
                    cTest.Wait_Text()

                    ' Reverses step 5: old:001 is set back with "0" and a carriage return, and
                    ' once another value shows the test is reported as restored and only 終了
                    ' remains.
                    If MT1 Like "*VFH CNS test*" Then
                        If Not cTest.MT2 Like "*Runn*" Then

                            If MT2 Like "*old:001*" Then
                                cMain.send("0", 0)
                                cMain.send(vbCr, 0)
                                cMain.wait(200)
                            Else
                                cTest.TimerStop = 1
                                cTest.B1("")
                                cTest.B2("")
                                cTest.B8("終了")
                                cTest.L1("設定を元に戻しました。" + vbCrLf + "VF油圧空転機能確認を終了します。")
                                cTest.T1("")
                                cTest.T2("")
                            End If
                        End If
                    Else
                        cMain.send("<", 0)
                        cTest.B1("")
                    End If

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Receives the caption of the pressed button. Steps with no matching branch change nothing
    ''' except restarting the timer.
    ''' </summary>
    Public Sub Click(ByVal SendTxt As String)

        Select Case SendTxt
            Case "次へ"
                ' In the zkipFlg = 1 sequence 「次へ」 always moves to step 3 and sends a carriage
                ' return; Tick then waits for "close".
                If cMain.zkipFlg = 1 Then
                    cTest.wait_max_count = 0
                    cTest.Step1 = 3
                    cTest.Wait_Text()
                    cTest.B1("")
                    cTest.B2("")
                    cTest.B8("")
                    cTest.L1("")
                    cTest.L2("")
                    cMain.send(vbCr, 0)
                    cMain.wait(200)
                Else
                    ' From step 0 the menu keystrokes are sent with 200 ms gaps, then Tick step 1
                    ' starts the settings scan.
                    If cTest.Step1 = 0 Then         ' 最初の状態
                        cMain.send("M222", 0)  ' 画面右下に文字 ページ
                        cMain.wait(200)
                        cMain.send("f", 0)
                        cMain.wait(200)
                        cMain.send("M231", 0)
                        cTest.Step1 = 1
                        cTest.B1("")

                    ElseIf cTest.Step1 = 6 Then

                        ' Step 6 opens the log with LogPage cleared; step 7 reopens the settings
                        ' so Tick step 8 can restore them.
                        cMain.send("M222", 0)
                        cTest.LogPage = 0
                        cTest.Step1 = 7
                        cTest.L1("MCSSのログデータを確認しています。")
                    ElseIf cTest.Step1 = 7 Then
                        cMain.send("M231", 0)
                        cTest.L1("設定を元の値に戻しています。")
                        cTest.Step1 = 8
                    End If
                End If

            Case "はい"
                ' Each 「はい」 here advances one step (4→5, 5→6, 8→9, 9→10), clears the wait counter
                ' and sends ">".
                If cMain.zkipFlg = 1 Then
                    If cTest.Step1 = 4 Then         ' 最下階にあるか？
                        cTest.wait_max_count = 0
                        cTest.B1("")
                        cTest.B8("終了")
                        cTest.Step1 = 5
                        cTest.L1("コントローラーにある【CNST】スイッチを" + """" + "TEST" + """" + "側にしてください。" + vbCrLf + vbCrLf + "スイッチを" + """" + "TEST" + """" + "にしたら「はい」を押してください。")
                        cMain.send(">", 0)
                        cMain.wait(200)

                    ElseIf cTest.Step1 = 5 Then
                        cTest.wait_max_count = 0
                        cTest.Wait_Text()
                        cTest.B1("")
                        cTest.B2("")
                        cTest.B8("")
                        cTest.L1("")
                        cTest.Step1 = 6
                        cMain.send(">", 0)
                        cMain.wait(200)

                    ElseIf cTest.Step1 = 8 Then
                        cTest.B1("")    ' ログチェック
                        cTest.B8("")    ' 終了
                        cTest.Step1 = 9
                        cTest.wait_max_count = 0
                        cTest.L2("")
                        cTest.L1("テストが終了しました。" + vbCrLf + vbCrLf + "ストップバルブを開いてください。" + vbCrLf + vbCrLf + "開いたら「はい」を押してください。")
                        cMain.send(">", 0)
                        cMain.wait(200)
                        ' ストップバルブを開いてください
                    ElseIf cTest.Step1 = 9 Then
                        cTest.B1("")
                        cTest.B2("")
                        cTest.B8("")
                        cTest.Step1 = 10
                        cTest.wait_max_count = 0
                        cMain.send(">", 0)
                        cMain.wait(200)


                    End If
                Else
                    ' In the zkipFlg ≠ 1 sequence, 「はい」 at step 4 sends M231 so Tick step 5 can
                    ' change the setting.
                    If cTest.Step1 = 3 Then
                        cTest.L3("")
                        cTest.Step1 = 4
                        cTest.B1("")
                        cTest.B2("")
                        cMain.send("M111", 0)           ' 回転時間取得

                    ElseIf cTest.Step1 = 4 Then         ' M111
                        cMain.send("M231", 0)
                        cTest.Step1 = 5
                        cTest.B1("")
                        cTest.B2("")
                        cTest.B8("")
                        cMain.wait(200)
                        cTest.L1("設定を変更しています。")
                        cTest.L3("")

                    ElseIf cTest.Step1 = 6 Then         ' CNST TEST にする
                        cTest.B1("")
                        cTest.B2("")
                        cMain.send("M212b", 0)

                        ' On confirmation the car is sent to TopFlr to start the rotation;
                        ' declining leaves Step1 at 6.
                        If MsgBox("モータを回転させます。" + vbCrLf + "よろしいですか？", MsgBoxStyle.YesNo, "機能確認") = MsgBoxResult.Yes Then

                            cMain.send(cTest.TopFlr, 0)
                            cMain.wait(200)
                            cMain.send(vbCr, 0)

                            ' The count window closes itself at the end of its count, so a new one is
                            ' made when the last one was closed. Resetting it makes each run start
                            ' from zero.
                            If cCountTimer Is Nothing OrElse cCountTimer.IsDisposed Then cCountTimer = New CountTimer
                            cCountTimer.TimerReset()
                            cCountTimer.Show()

                        End If

                    End If
                End If

        End Select

        ' Runs after every branch, including ones that did nothing, so polling always resumes
        ' after a button press.
        cTest.TimerStop = 0 ' タイマー起動

    End Sub


End Class
