''' <summary>
''' Runs a timer-polled test that measures the OFF times of the SR1 and SR2 contactors on the
''' UCMP-JR. It sends one-character commands through cMain.send and matches the board's text in
''' realtime_monitor_1 and realtime_monitor_2. Load must run first: it sets cTest.Step1 to 1 and
''' starts the timer. Tick then moves Step1 forward as the expected text arrives. Steps 3 and 5
''' wait, with the timer stopped, for the 次へ and 実行 buttons handled by Click.
''' </summary>
Public Class UCMPJR_SR_TIME

    ''' <summary>
    ''' These error step numbers sit outside the normal steps 1 to 7, so Tick's Select Case keeps
    ''' them apart from the test steps.
    ''' </summary>
    Const errStep1 As Integer = 99
    Const errSignal As Integer = 98

    Sub Load()

        cTest.Step1 = 1
        cMain.RFlg = 1

        cTest.L1("")
        cTest.Timer(True)
        ' The second monitor line picks the opening command: "8" if it already shows UCMPSS,
        ' otherwise "M".
        If realtime_monitor_2 Like "*UCMPSS*" Then
            cMain.send("8", 0)
        Else
            cMain.send("M", 0)
        End If

        cTest.initialize_all()

    End Sub

    Sub Tick()
        ' These Static counters keep their values between ticks and between runs. c1 counts ticks
        ' without the expected text, and c2 counts "M" resends. Only branches that set them to
        ' zero clear them, so the MONITOR=1 and TEST=2 paths carry their counts forward.
        Static c1 As Integer = 0
        Static c2 As Integer = 0

        Select Case cTest.Step1
            Case 1
                If realtime_monitor_1 Like "*UCMPSS*" Then
                    c1 = 0
                    c2 = 0
                    cMain.send("8", 0)
                    cTest.Step1 = 2
                ElseIf realtime_monitor_1 Like "*MONITOR=1*" Then
                    cTest.Step1 = 2
                Else
                    cTest.Wait_Text()
                    ' Steps 1, 2 and 4 share this retry rule. On the fifth miss in a row c1
                    ' exceeds 4, "M" is resent and c2 becomes 1. After five more misses c2 becomes
                    ' 2, so the tenth miss shows the message and sets an error step.
                    c1 += 1
                    If c1 > 4 Then
                        cMain.send("M", 0)
                        c2 += 1
                        c1 = 0
                    End If
                    If c2 > 1 Then
                        MsgBox("正しいレスポンスを受信できませんでした。")
                        cTest.Step1 = errSignal
                    End If
                End If
            Case 2
                If realtime_monitor_1 Like "*TEST=2*" Then
                    cTest.initialize_all()
                    cTest.L2("～内容説明～")
                    cTest.L1("機種UCMP-JRにおいてSR1,SR2コンタクタの動作時間の測定を行う機能です。" + vbNewLine + _
                      "エレベーターをインスペクションモードにするため、" + vbNewLine + _
                      "インスペクションスイッチをオンにして下さい。")
                    cTest.B1("次へ")
                    cMain.send("2", 0)
                    cTest.Step1 = 3
                    cTest.Timer(False)
                Else
                    cTest.Wait_Text()
                    c1 += 1
                    If c1 > 4 Then
                        cMain.send("M", 0)
                        c2 += 1
                        c1 = 0
                    End If
                    If c2 > 1 Then
                        MsgBox("正しいレスポンスを受信できませんでした。")
                        cTest.Step1 = errStep1
                    End If
                End If
            Case 4
                If realtime_monitor_1 Like "*RESPONSE TEST*" Then
                    cTest.initialize_all()
                    c1 = 0
                    c2 = 0
                    cTest.Change_lbl1_Range(9, 12, 286, 619)
                    cTest.lbl1.BringToFront()
                    cTest.L1("SR1,SR2コンタクタの動作時間（OFF時間）を測定します")
                    cTest.B1("実行")
                    cTest.Step1 = 5
                    cTest.Timer(False)
                ElseIf realtime_monitor_1 Like "*SET INSPECTION*" Then
                    c1 = 0
                    c2 = 0
                    cTest.initialize_all()
                    cTest.Change_lbl1_Range(9, 12, 286, 619)
                    cTest.L1("エレベータをインスペクションモードにするため、" + vbNewLine + "インスペクションスイッチをONにして下さい。")
                    ' The button is cleared and Step1 stays 4. Polling goes on, so the step moves on
                    ' once the board shows RESPONSE TEST.
                    cTest.B1("")
                    cTest.Timer(True)
                Else
                    cTest.Wait_Text()
                    c1 += 1
                    If c1 > 4 Then
                        cMain.send("M", 0)
                        c2 += 1
                        c1 = 0
                    End If
                    If c2 > 1 Then
                        MsgBox("正しいレスポンスを受信できませんでした。")
                        cTest.Step1 = errSignal
                    End If
                End If
            Case 6
                If realtime_monitor_1 Like "*MEASURING*" Then
                    ' The remaining seconds are the last three characters of the second line,
                    ' minus the final one. A line ending in "12s" gives Right "12s" and then Left
                    ' "12".
                    Dim nokori As Integer = Left(Right(realtime_monitor_2, 3), 2)
                    cTest.Change_txt1_FontSize(12, HorizontalAlignment.Center)
                    cTest.Change_txt2_FontSize(12, HorizontalAlignment.Center)
                    cTest.T1("テスト中")
                    cTest.T2("残り時間　" & nokori & " s")
                ElseIf realtime_monitor_1 Like "*1ON*" Then
                    ' The last four characters of each monitor line are taken as that contactor's
                    ' OFF time in ms.
                    Dim sr1 As String = Right(realtime_monitor_1, 4)
                    Dim sr2 As String = Right(realtime_monitor_2, 4)

                    cTest.T1("")
                    cTest.T2("")
                    cTest.Change_lbl1_FontSize(12, ContentAlignment.MiddleCenter)
                    cTest.L1("SR1　OFF時間　" & sr1 & " [ms]" & vbNewLine & _
                             "SR2　OFF時間　" & sr2 & " [ms]")
                    cTest.Step1 = 7
                Else
                    ' Step 6 has no retry count. Any text other than MEASURING or 1ON goes
                    ' straight to the error step.
                    cTest.Step1 = errStep1
                End If

            Case 7
                cTest.Timer(False)

            Case errStep1
                c1 = 0
                c2 = 0
                cTest.initialize_all()
                cTest.T1("エラーが発生しました。")
                cTest.Timer(False)

            Case errSignal
                c1 = 0
                c2 = 0
                cTest.initialize_all()
                cTest.T1("UCMPと通信していません。" + vbNewLine + _
                        "ケーブルがUCMPに接続されているか確認して下さい。")
                cTest.Timer(False)

        End Select

    End Sub

    Sub Click(ByVal txt As String)
        ' Each accepted branch below restarts the timer, so a click that matches no case leaves
        ' the sequence paused.
        cTest.Timer(False)

        Select Case txt
            Case "次へ"
                Select Case cTest.Step1
                    Case 3
                        ' Without SCN=3 or SRRESP=7 on the second line, the timer is still
                        ' restarted, so that Tick can reach the error step and show its message.
                        If realtime_monitor_2 Like "*SCN=3*" OrElse realtime_monitor_2 Like "*SRRESP=7*" Then
                            cMain.send("7", 0)
                            cTest.Timer(True)
                            cTest.Step1 = 4
                        Else
                            MsgBox("不正なデータを受信しました。")
                            cTest.Step1 = errStep1
                            cTest.Timer(True)
                        End If

                End Select

            Case "実行"
                Select Case cTest.Step1
                    Case 5
                        cTest.initialize_all()
                        ' A carriage return starts the measurement. Tick's step 6 then follows the
                        ' MEASURING countdown until the 1ON result line arrives.
                        cMain.send(vbCr, 0)
                        cTest.btn1.Text = ""
                        cTest.Step1 = 6
                        cTest.Timer(True)
                End Select

        End Select

    End Sub
End Class
