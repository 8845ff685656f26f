''' <summary>
''' Runs an elevator check in which the car travels up at very low speed and a stop by the anti-slip
''' function is expected. cTest.Step1 is the step counter shared by all methods: Load shows the
''' first instruction, Tick is polled and reacts to the controller text in cTest.MT1 and cTest.MT2,
''' and Click moves Step1 on when 次へ or 実行 is pressed. cMain.zkipFlg picks one of two flows. With 1,
''' the controller reports progress by keywords such as start, ready to check, finish and faild.
''' Otherwise the code reads floor and parameter values itself, changes a speed setting, checks the
''' error log and puts the setting back. Tick leaves some steps idle until Click advances them, and
''' Click always ends by clearing cTest.TimerStop.
''' </summary>
Public Class ECO
    ''' <summary>
    ''' Holds two characters cut from MT1 when 実行 is pressed in the second flow; nothing in this
    ''' class reads it.
    ''' </summary>
    Private StartFlr As String = ""
    ''' <summary>
    ''' Shows the opening instruction and the 次へ button before any polling runs.
    ''' </summary>
    Public Sub Load()
        cTest.L1("かごをアップ方向に極低速で走行させ、空転防止機能によりかごが停止することを確認します。" & vbNewLine _
               & "かごを最下階に移動させてから「次へ」を押してください。")
        cTest.B1("次へ")
    End Sub
    Public Sub Load2()
        '********************************************
        'データロガー設定
        '********************************************
        cMain.send("M21")
    End Sub
    ''' <summary>
    ''' Each call handles only the current Step1. Steps that wait for a button press have empty
    ''' cases, so nothing is sent while they are active.
    ''' </summary>
    Public Sub Tick()
        If cMain.zkipFlg = 1 Then
            '========================================
            ' LC202+ 制御盤機能確認用コード
            '========================================
            Select Case cTest.Step1
                Case 1
                    ' The wildcards let the keyword match anywhere in MT1.
                    If cTest.MT1 Like "*start*" Then
                        cTest.T1("")
                        cTest.T2("")
                        cTest.B1("次へ")
                        cTest.B8("終了")
                        cTest.L2("～内容説明～")
                        cTest.L1("かごをアップ方向に極低速で走行させ、空転防止機能によりかごが停止" & vbNewLine & _
                                 "することを確認します。" & vbNewLine & _
                                 "かごを最下階に移動させてから「次へ」を押してください。")
                        ' Tick does nothing at step 2; only 次へ in Click moves it to 3.
                        cTest.Step1 = 2
                    ElseIf cTest.MT1 Like "*Not available*" Then
                        ' Step1 stays at 1, so Unusable_Text is called again on each tick while
                        ' this text remains.
                        cTest.Unusable_Text()
                    End If
                Case 2
                Case 3
                    If cTest.MT1 Like "*ready to check*" Then
                        cTest.B1("実行")
                        cTest.B8("終了")
                        cTest.L2("")
                        cTest.T1("")
                        cTest.T2("")
                        cTest.L1("設定の変更が終わりました。" & vbNewLine & _
                                 "「実行」を押してください。")

                        cTest.Step1 = 4
                        '========================================
                        ' 主電源がOFFのままの場合
                        '========================================
                    ElseIf cTest.MT2 Like "*please wait*" Then
                        ' wait_max_count counts ticks that show please wait. At 120 it stops
                        ' rising and 終了 is offered on every later tick. Only 次へ at step 2 resets
                        ' it to 0.
                        If cTest.wait_max_count >= 120 Then
                            cTest.B8("終了")
                        Else
                            cTest.wait_max_count += 1
                        End If
                    End If
                Case 4
                Case 5
                    If cTest.MT1 Like "*finish*" Then
                        MsgBox("空転防止機能は正常に動作しました。", MsgBoxStyle.OkOnly, "ログの確認が出来ました。")
                        cTest.Step1 = 6
                    ElseIf cTest.MT1 Like "*faild*" Then
                        MsgBox("空転防止機能は動作しませんでした。" & vbNewLine & _
                               "エレベータが正常に走行することを確認した後、再度試みてください。", MsgBoxStyle.OkOnly, "ログの確認は出来ませんでした。")
                        cTest.Step1 = 6
                        '========================================
                        ' 主電源がOFFのままの場合
                        '========================================
                    ElseIf cTest.MT2 Like "*please wait*" Then
                        ' This is the same counter used in step 3 and it is not reset in between,
                        ' so waiting ticks from step 3 count toward this limit too.
                        If cTest.wait_max_count >= 120 Then
                            cTest.B8("終了")
                        Else
                            cTest.wait_max_count += 1
                        End If
                    End If
                ' No transition leaves step 6, so the same closing screen is set again on any
                ' later tick.
                Case 6
                    cTest.B1("")
                    cTest.B8("終了")
                    cTest.TimerStop = 1
                    cTest.T1("")
                    cTest.T2("")
                    cTest.L1("設定を元に戻しました。" & vbNewLine & _
                             "ECO空転防止機能確認を終了します。")

            End Select
        Else
            '========================================
            ' GC4000制御盤機能確認用コード
            '========================================
            If cTest.Step1 = 1 Then
                ' Step 1 only moves to 2; its commands were sent by Click at step 0.
                cTest.Step1 = 2
            ElseIf cTest.Step1 = 2 Then
                cTest.L1("設定の確認中です。")
                ' Step 2 pages through parameters with ">" until CAR NON ST appears and stores the
                ' top and bottom floors on the way. If either one is never seen first, it keeps
                ' its earlier value.
                If cTest.MT1 Like "*TOP FLOOR*" Then
                    cTest.TopFlr = cTest.GetParam()
                    cMain.send(">")
                ElseIf cTest.MT1 Like "*BOTTOM FLOOR*" Then
                    cTest.BtmFlr = cTest.GetParam()
                    cMain.send(">")
                ElseIf cTest.MT1 Like "*CAR NON ST*" Then
                    ' The CAR NON ST value becomes the countdown shown to the technician. GetParam
                    ' throws if the parameter is not numeric.
                    cMain.TimerCount = cTest.GetParam()
                    cMain.send("M111")
                    cTest.Step1 = 3
                Else
                    cMain.send(">")
                    cTest.Wait_Text()
                End If
            ElseIf cTest.Step1 = 3 Then
                cTest.L1("※ 最下階の階床は " & Format(cTest.BtmFlr, "00") & " です。" & vbNewLine & vbNewLine & _
                        "かごが最上階に停止している場合、別の階床に走行させる必要があります。")
                ' The cut position text is shown in T1 before it is checked, so it appears even
                ' when it is not numeric.
                cTest.Buf = cMain.Str_R(cMain.Str_L(cTest.MT1, 4), 2)
                cTest.L2("")
                cTest.T1("現在のかご位置(階床):" & cTest.Buf)
                cTest.T2("")

                ' Buf is the floor number cut from the start of MT1. If it is not numeric, polling
                ' stops here.
                If IsNumeric(cTest.Buf) Then
                    ' The test runs up to the top floor, so a car already there must be moved
                    ' first. If MT1 contains d, nothing happens on this tick.
                    If cTest.TopFlr = CInt(cTest.Buf) Then
                        If Not cTest.MT1 Like "*d*" Then
                            ' Polling is held while the dialog is open. After Yes, it is released
                            ' after a 3-second wait, and Step1 stays 3 so the position is read
                            ' again. After No, TimerStop stays 1 until a button press clears it.
                            cTest.TimerStop = 1
                            If MsgBox("かごを走行させる必要があります。" & vbNewLine & _
                                      "最下階へ走行させますが、よろしいですか？", MsgBoxStyle.YesNo, "現在、最上階です") = MsgBoxResult.Yes Then
                                ' The floor number and the carriage return are sent separately,
                                ' 200 ms apart.
                                cMain.send(cTest.BtmFlr)
                                cMain.wait(200)
                                cMain.send(vbCr)
                                cTest.B1("")
                                cTest.B8("")
                                cTest.L1("かごを走行させています。")
                                cMain.wait(3000)
                                cTest.TimerStop = 0
                            Else
                                cTest.L1("かごを最上階以外に走行させてください。")
                                cTest.B8("終了")
                            End If
                            cTest.T2("")
                        End If
                    Else
                        cTest.B1("次へ")
                        cTest.lbl1.Text += vbNewLine & "「次へ」を押すと、速度設定の変更を開始します。"
                    End If
                Else
                    cTest.TimerStop = 1
                    cTest.lbl1.Text += vbNewLine & vbNewLine & "かご位置を取得できませんでした。"
                End If
            ElseIf cTest.Step1 = 4 Then
                ' At step 4, "<" is sent until the VELOC MC MODE screen appears. While MT2 shows
                ' Runn, nothing is done.
                If cTest.MT1 Like "*VELOC MC MODE*" Then
                    If Not cTest.MT2 Like "*Runn*" Then
                        ' Until MT2 shows n:00100, the current value is saved and "100" is sent.
                        ' Once it shows, the entry is confirmed with a carriage return and two
                        ' more commands, and 実行 is offered.
                        If cTest.MT2 Like "*n:00100*" Then
                            cMain.send(vbCr)
                            cMain.wait(300)
                            cTest.T1("")
                            cTest.T2("")
                            cMain.send("F12")
                            cMain.wait(150)
                            cMain.send("b")
                            cMain.wait(300)
                            cTest.TimerStop = 1
                            cTest.B1("実行")
                            cTest.L1("設定の変更が終わりました。" & vbNewLine & _
                                        "「実行」を押してください。")
                        Else
                            ' SetUpTxt(0) keeps the value read before the change, and step 7
                            ' restores it. Click clears it when step 4 starts.
                            cTest.SetUpTxt(0) = cTest.GetParam
                            cMain.send("100")
                            cMain.wait(200)
                        End If
                    End If
                Else
                    cMain.send("<")
                    cTest.B1("")
                    cTest.Wait_Text()
                End If
            ElseIf cTest.Step1 = 5 Then
            ElseIf cTest.Step1 = 6 Then
                ' 2804 in MT2 counts as a pass. Otherwise LoopLogChk decides whether to page on
                ' with ">", and False ends the check as a failure. Step1 is not changed here; 次へ
                ' at step 6 moves it to 7.
                If cTest.MT2 Like "*2804*" Then
                    cTest.TimerStop = 1
                    cTest.B1("次へ")
                    MsgBox("空転防止機能は正常に動作しました。", MsgBoxStyle.OkOnly, "ログの確認が出来ました。")
                    cTest.L1("速度設定を元に戻します。" & vbNewLine & _
                                "「次へ」を押してください。")
                ElseIf cTest.LoopLogChk() Then
                    cMain.send(">")
                Else
                    cTest.B1("次へ")
                    cTest.TimerStop = 1
                    MsgBox("空転防止機能は動作しませんでした。" & vbNewLine & _
                           "エレベータが正常に走行することを確認した後、再度試みてください。", MsgBoxStyle.OkOnly, "ログの確認は出来ませんでした。")
                    cTest.L1("速度設定を元に戻します。" & vbNewLine & _
                                "「次へ」を押してください。")
                End If
            ElseIf cTest.Step1 = 7 Then
                If cTest.MT1 Like "*VELOC MC MODE*" Then
                    If Not cTest.MT2 Like "*Runn*" Then
                        ' For example, if SetUpTxt(0) is "35", the pattern is "*o:00035*". Until
                        ' MT2 shows it, the value and a carriage return are sent again on each
                        ' tick.
                        If Not cTest.MT2 Like "*o:" & Format(CInt(cTest.SetUpTxt(0)), "00000") & "*" Then
                            cMain.send(cTest.SetUpTxt(0))
                            cMain.wait(200)
                            cMain.send(vbCr)
                            cMain.wait(200)
                        Else
                            cTest.B1("")
                            cTest.B8("終了")
                            cTest.TimerStop = 1
                            cTest.T1("")
                            cTest.T2("")
                            cTest.L1("設定を元に戻しました。" & vbNewLine & _
                                     "ECO空転防止機能確認を終了します。")
                        End If
                    End If
                Else
                    cMain.send("<")
                    cTest.B1("")
                    cTest.Wait_Text()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' SendTxt is the pressed button's caption. Each branch acts only on the Step1 values it tests,
    ''' and any other value falls through to clearing TimerStop.
    ''' </summary>
    Public Sub Click(ByVal SendTxt As String)
        Select SendTxt
            Case "次へ"
                If cMain.zkipFlg = 1 Then
                    If cTest.Step1 = 2 Then
                        ' The carriage return moves on at the controller, and the 120-tick wait
                        ' count starts fresh for steps 3 and 5.
                        cMain.send(vbCr)
                        cMain.wait(200)
                        cTest.wait_max_count = 0
                        cTest.L2("")
                        cTest.Step1 = 3
                        cTest.Wait_Text()
                        cTest.B1("")
                        cTest.B8("")
                        cTest.L1("速度設定を変更しています。")
                    End If
                Else
                    If cTest.Step1 = 0 Then
                        ' The second flow starts by sending three commands 200 ms apart and then
                        ' goes to step 1.
                        cMain.send("M222")
                        cMain.wait(200)
                        cMain.send("f")
                        cMain.wait(200)
                        cMain.send("F31")

                        cTest.Step1 = 1
                        cTest.B1("")
                    ElseIf cTest.Step1 = 3 Then
                        cTest.Step1 = 4
                        cTest.SetUpTxt(0) = ""
                        cMain.send("M232")
                        cTest.L1("速度設定を変更しています。")
                        cTest.B8("")
                    ElseIf cTest.Step1 = 4 Or cTest.Step1 = 6 Then
                        cMain.send("M232")
                        cTest.L1("速度設定を元の値に戻しています。")
                        cTest.Step1 = 7
                    ElseIf cTest.Step1 = 5 Then
                        ' LogPage is set to 0 before step 6 starts reading the error log.
                        cMain.send("M222")
                        cMain.wait(200)
                        cTest.LogPage = 0
                        cTest.B1("")
                        cTest.Step1 = 6
                        cTest.L1("MCSSエラーログのデータを確認しています。")
                    End If
                End If
            Case "実行"
                If cMain.zkipFlg = 1 Then
                    ' In this flow, confirming sends only a carriage return. Declining changes
                    ' nothing except the TimerStop clear at the end.
                    If MsgBox("テストを開始します。" & vbNewLine & _
                              "極低速で最上階に走行開始します。" & vbNewLine & _
                              "よろしいですか？", MsgBoxStyle.YesNo, "機能確認") = MsgBoxResult.Yes Then

                        cMain.send(vbCr)
                        cMain.wait(200)
                        cTest.B1("")
                        cTest.B8("")
                        cTest.Step1 = 5
                        cTest.L1("空転防止機能確認中です!" & vbNewLine & vbNewLine & _
                                "空転防止機能により、かごが停止するのを待っています。")
                    End If
                Else
                    ' StartFlr is read before the dialog, so it reflects MT1 at the moment 実行 is
                    ' pressed.
                    StartFlr = cMain.Str_R(cMain.Str_L(cTest.MT1, 3), 2)
                    If MsgBox("テストを開始します。" & vbNewLine & _
                              "極低速で最上階に走行開始します。" & vbNewLine & _
                              "よろしいですか？", MsgBoxStyle.YesNo, "機能確認") = MsgBoxResult.Yes Then

                        ' The destination is the top floor stored during step 2.
                        cMain.send(cTest.TopFlr)
                        cMain.wait(200)
                        cMain.send(vbCr)

                        ' A CountTimer closes itself at the end of its count, so a new one is made
                        ' when the last one was closed. It is reset for each run.
                        If cCountTimer Is Nothing OrElse cCountTimer.IsDisposed Then
                            cCountTimer = New CountTimer
                        End If

                        cCountTimer.TimerReset()
                        cCountTimer.Show()
                        cTest.B1("")
                        cTest.Step1 = 5
                        ' The seconds shown come from cMain.TimerCount, which was set from CAR NON
                        ' ST in step 2.
                        cTest.L1("空転時間を計測中です。" & vbNewLine & _
                                 cMain.TimerCount & "秒後に空転防止機能により、かごが停止します。")
                    End If
                End If
        End Select
        ' Runs after every button press, whichever branch ran and including declined dialogs.
        cTest.TimerStop = 0
    End Sub

End Class
