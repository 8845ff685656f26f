''' <summary>
''' Walks an operator through a check of the limit (forced-stop) switch function over a text
''' terminal, as a state machine keyed on cTest.Step1. Load picks one of two flows by cMain.zkipFlg,
''' sends the opening command and turns on cTest's timer. On each call, Tick reads the latest screen
''' lines cTest.MT1 and MT2, matches them with Like, and either sends keys or moves Step1. Click
''' handles buttons by their caption and also moves Step1. With zkipFlg = 1 the run cycles through
''' steps 1 to 3 for one chosen end; otherwise it goes from step 0 to 18, with the upward pass in
''' steps 7 to 11, the downward pass in 12 to 16 and the restore of the saved setting in 17, while
''' cTest fields carry values between ticks and clicks.
''' </summary>
Public Class NTSD

    Public Sub Load()

        ' Tick and Click branch on this same flag, so both follow whichever flow is chosen here.
        If cMain.zkipFlg = 1 Then
            ' Step 1 is idle in the flag-1 flow: Tick does nothing there, and the run waits for a
            ' 下部/上部リミット確認 click, which sets step 2.
            cTest.Step1 = 1
            cTest.B1("次へ")
            cTest.L1("リミット(強制停止)スイッチが正常動作することを確認するための機能です。" & vbCrLf & _
                     "テストモードで端末階に向かって通常減速させずに走行させ、" & vbCrLf & _
                     "リミット(強制停止)スイッチが動作することを確認します。")
            cMain.send("M26")
        Else
            cTest.L1("設定を確認中です。")
            cTest.Wait_Text()
            ' Step1 is left as it is; the step-0 branch of Tick reads the reply to this command.
            cMain.send("M231")
        End If

        cMain.RFlg = 1
        cTest.Timer(True)
    End Sub

    Public Sub Tick()
        Dim LineTxt As String = ""
        Dim CarP As String
        Dim CarP_V As _Val
        Dim CarP_S, SpeedP_S As String

        ' The flag-1 flow is handled wholly inside this block and leaves by Exit Sub, so the
        ' numbered steps below never run in that mode.
        If cMain.zkipFlg = 1 Then
            Select Case cTest.Step1
                Case 1

                Case 2
                    ' Both lines must match in the same tick; the 1LS and 2LS branches differ only
                    ' in the label given to val2.
                    If cTest.MT1 Like "*car pos*" And cTest.MT2 Like "*1LS pos*" Then
                        ' Str_R with 8 is applied to each line, and the two results are joined
                        ' into one string for RetVal, which yields the val1 and val2 shown.
                        CarP = cMain.Str_R(cTest.MT1, 8)
                        CarP_V = cTest.RetVal(CarP & cMain.Str_R(cTest.MT2, 8))
                        cTest.T1("現在のかご位置=" & CarP_V.val1)
                        cTest.T2("1LS学習値     =" & CarP_V.val2)
                        cTest.B1("走行開始")
                        cTest.B8("終了")
                        cTest.L1("「走行開始」を押してください。通常の減速はせず、リミット(強制停止)スイッチ機能により減速します。リミット(強制停止)スイッチが機能しなければバッファーに衝突します。" & vbCrLf & "停止位置が終端階を行き過ぎた場合、リミットスイッチの是正が必要です。" & vbCrLf & "※リミット(強制停止)スイッチ機能により停止した後、自動で最寄階まで走行します。")
                    ElseIf cTest.MT1 Like "*car pos*" And cTest.MT2 Like "*2LS pos*" Then
                        CarP = cMain.Str_R(cTest.MT1, 8)
                        CarP_V = cTest.RetVal(CarP & cMain.Str_R(cTest.MT2, 8))
                        cTest.T1("現在のかご位置=" & CarP_V.val1)
                        cTest.T2("2LS学習値     =" & CarP_V.val2)
                        cTest.B1("走行開始")
                        cTest.B8("終了")
                        cTest.L1("「走行開始」を押してください。通常の減速はせず、リミット(強制停止)スイッチ機能により減速します。リミット(強制停止)スイッチが機能しなければバッファーに衝突します。" & vbCrLf & "停止位置が終端階を行き過ぎた場合、リミットスイッチの是正が必要です。" & vbCrLf & "※リミット(強制停止)スイッチ機能により停止した後、自動で最寄階まで走行します。")
                    ElseIf cTest.MT2 Like "*please wait*" Then
                        ' wait_max_count counts ticks that show please wait; once it reaches 120
                        ' the 終了 button is offered and the counter stops growing.
                        If cTest.wait_max_count >= 120 Then
                            cTest.B8("終了")
                        Else
                            cTest.wait_max_count += 1
                        End If
                    End If

                Case 3
                    ' Clearing here lets a later return to step 2 count its waits from zero.
                    cTest.wait_max_count = 0
                    If cTest.MT1 Like "*NTSD operated*" Then
                        MsgBox("走行を終了しました。" & vbCrLf & "リミット(強制停止)スイッチ機能は正常に動作しています。")
                        ' Back to idle step 1 with the same command Load sent, so the other end
                        ' can be tested without reloading.
                        cTest.Step1 = 1
                        cMain.send("M26")
                        cTest.T1("")
                        cTest.T2("")
                        cTest.B1("下部リミット確認")
                        cTest.B2("上部リミット確認")
                        cTest.B8("終了")
                        cMain.wait(300)
                        cTest.L1("下部リミットの確認をする場合" & vbCrLf & _
                                 "かごを最下階より２階床以上上の階（2停止の場合は最上階）に" & vbCrLf & _
                                 "移動してから「下部リミット確認」を押してください。" & vbCrLf & _
                                 " " & vbCrLf & _
                                 "上部部リミットの確認をする場合" & vbCrLf & _
                                 "かごを最上階より２階床以上下の階（2停止の場合は最下階）に" & vbCrLf & _
                                 "移動してから「上部リミット確認」を押してください。")
                    ElseIf cTest.MT1 Like "*aborted*" Then
                        ' An aborted run gets the same reset as a successful one, only with a
                        ' failure message.
                        MsgBox("動作は正常ではありません。" & vbCrLf & _
                               "設定の確認をしてください。", , "ログの確認はできませんでした。")
                        cTest.Step1 = 1
                        cMain.send("M26")
                        cTest.T1("")
                        cTest.T2("")
                        cTest.B1("下部リミット確認")
                        cTest.B2("上部リミット確認")
                        cTest.B8("終了")
                        cMain.wait(300)
                        cTest.L1("下部リミットの確認をする場合" & vbCrLf & _
                                 "かごを最下階より２階床以上上の階（2停止の場合は最上階）に" & vbCrLf & _
                                 "移動してから「下部リミット確認」を押してください。" & vbCrLf & _
                                 " " & vbCrLf & _
                                 "上部部リミットの確認をする場合" & vbCrLf & _
                                 "かごを最上階より２階床以上下の階（2停止の場合は最下階）に" & vbCrLf & _
                                 "移動してから「上部リミット確認」を押してください。")
                    Else
                        ' Any other screen during the run is shown as live position and speed from
                        ' the last eight characters of each line; all buttons are hidden so no
                        ' click can change the step while the car moves.
                        CarP_S = cMain.Str_R(cTest.MT1, 8)
                        SpeedP_S = cMain.Str_R(cTest.MT2, 8)
                        cTest.T1("テスト中" & "  位置=" & CarP_S.Trim)
                        cTest.T2("　　      速度=" & SpeedP_S.Trim)
                        cTest.L1("")
                        cTest.B1("")
                        cTest.B2("")
                        cTest.B8("")
                    End If

                Case Else
            End Select

            Exit Sub
        End If


        ' Tick moves steps 1, 2, 4, 5, 7, 10, 12, 15 and 17 by itself, and step 3 once the car is
        ' at the bottom floor; 0, 6, 11 and 16 wait for 次へ, 8 and 13 for 走行開始, and 9 and 14 either
        ' jump by two or wait for ログ確認.
        Select Case cTest.Step1
            Case 0
                cTest.Wait_Text()

                ' Each tick whose MT1 holds neither floor header sends > to page on; the BOTTOM
                ' FLOOR branch sends nothing, so the scan stops there and waits for 次へ.
                If cTest.MT1 Like "*TOP FLOOR*" Then
                    '上方向の最上階を取得します。
                    cTest.TopFlr = cTest.GetParam
                    cMain.send(">")
                ElseIf cTest.MT1 Like "*BOTTOM FLOOR*" Then
                    '下方向の最上階を取得します。
                    cTest.BtmFlr = cTest.GetParam
                    cTest.B1("次へ")
                    cTest.T1("")
                    cTest.T2("")
                    cTest.L1("リミット(強制停止)スイッチが正常動作することを確認するための機能です。" & vbCrLf & _
                             "テストモードで端末階に向かって通常減速させずに走行させ、リミット(強制停止)スイッチが動作することを確認します。" & vbCrLf & _
                             "「次へ」を押してください。")
                Else
                    cMain.send(">")
                End If

            Case 1
                ' Step 1 only lasts one tick after the commands sent by the 次へ click at step 0.
                cTest.Step1 += 1

            Case 2
                cMain.send("M111")
                cTest.Step1 += 1

            Case 3
                ' BtmFlr is formatted to two digits, so a bottom floor of 1 is looked for as 01
                ' anywhere in MT1; without a match, 次へ sends the car there (Click at step 3) and
                ' this check repeats each tick.
                If cTest.MT1 Like "*" & Format(cTest.BtmFlr, "00") & "*" Then
                    '最下階にいる
                    cMain.send("M232")
                    cTest.Step1 += 1
                    cTest.B1("")
                    cTest.L1("設定の変更中です。")
                Else
                    '上方向にいるのなら最下階までいかせてみる
                    cTest.L1("かごを最下階に走行させます。" & vbCrLf & _
                             "「次へ」を押してください。")
                    cTest.B1("次へ")
                End If

            Case 4
                cTest.Wait_Text()
                ' < is sent on every tick of this step, match or not, so the screen keeps moving
                ' until VELOCITY NORMAL appears and its value is kept in SetUpTxt(0).
                If cTest.MT1 Like "*VELOCITY NORMAL*" Then

                    cTest.SetUpTxt(0) = cTest.GetParam
                    '上方向最上階に行かせます
                    cTest.Step1 += 1
                End If
                cMain.send("<")

            Case 5

                cTest.Wait_Text()
                If cTest.MT1 Like "*VELOC SFTY TEST*" Then

                    ' SetUpTxt(1) is filled only while empty, so repeated ticks on this screen
                    ' keep the first value read; step 17 writes it back.
                    If cTest.SetUpTxt(1) = "" Then
                        cTest.SetUpTxt(1) = cTest.GetParam
                    End If
                    If cTest.MT2 Like "*Runn*" Then
                        '走行中ならば走行が止まるまでしばらく待ちます。 
                    Else
                        ' The target is SetUpTxt(0) in five digits after o:, e.g. 120 is looked
                        ' for as o:00120, and CInt needs it to be numeric; until it shows, the
                        ' value and a carriage return are typed again each tick, and on a match
                        ' the next command is sent and the step moves on.
                        If Not cTest.MT2 Like "*o:" & Format(CInt(cTest.SetUpTxt(0)), "00000") & "*" Then
                            '指定の階に停止していないのなら最上階に行くまで「<」送る
                            cMain.send(cTest.SetUpTxt(0))
                            cMain.wait(200)
                            cMain.send(vbCr)
                            cMain.wait(200)
                        Else
                            cMain.send("M216b")
                            cTest.Step1 += 1
                        End If
                    End If


                Else
                    cMain.send("<")

                End If

            Case 6
                ' Runs on every tick whose MT2 contains 1LS=, so M225 and the buttons are issued
                ' again until 次へ moves the step.
                If cTest.MT2 Like "*1LS=*" Then
                    '上方向の機能確認で学習値を取得します。
                    cTest.Buf = cMain.Str_L(cTest.MT2, InStr(cTest.MT2, " ") - 1) & "mm"
                    cTest.T1(cTest.Buf.Replace("1LS=", "1LS学習値 = "))
                    ' MT2 is split at its first space: the text before it is the 1LS part, and the
                    ' rest, of length MT2.Length minus the space position, is the 2LS part; mm is
                    ' appended to both.
                    cTest.Buf = cMain.Str_R(cTest.MT2, cTest.MT2.Length - InStr(cTest.MT2, " ")) & "mm"
                    cTest.T2(cTest.Buf.Replace("2=", "2LS学習値 = "))
                    cTest.L1("1LSと2LSの学習値が設計値±400mmの範囲であることを確認した上で「次へ」を押してください。" & vbCrLf & _
                             "「設計値 参照」を押すと、定格速度毎の1LS/2LS設計値を表示します。")
                    cMain.send("M225")
                    cTest.B1("次へ")
                    cTest.B2("設計値 参照")

                End If


            ' Shared by the up pass (7) and the down pass (12): while MT2 contains enab a carriage
            ' return is sent and the screen is read again; otherwise Y is sent and the step
            ' advances.
            Case 7, 12 'Stop Cont.P
                If cTest.MT2 Like "*Stop Cont.P*" Then
                    If cTest.MT2 Like "*enab*" Then
                        cMain.send(vbCr)
                        cMain.wait(200)

                    Else
                        cMain.send("Y")
                        cTest.Step1 += 1

                    End If

                ElseIf cTest.MT1 Like "*first*" Then
                    '機能にないエレべ
                    cTest.L1("このエレベータは" & vbCrLf & _
                             "リミット(強制停止)スイッチ機能確認には対応していません")
                    cTest.B8("終了")
                Else
                    cMain.send(">")
                End If

            Case 8, 13

                ' The last two characters of MT2 are taken as the current floor; if they are not
                ' numeric the car position is unknown and the run jumps to step 16 to restore the
                ' setting.
                If IsNumeric(cMain.Str_R(cTest.MT2, 2)) Then
                    '強制停止確認からの再開時なのか、1ＬＳ手前時なのかわかれ目 
                    cTest.B1("走行開始")

                    cTest.L1("「走行開始」を押してください。通常の減速はせず、リミット(強制停止)スイッチ機能により減速します。リミット(強制停止)スイッチが機能しなければバッファーに衝突します。" & vbCrLf & "停止位置が終端階を行き過ぎた場合、リミットスイッチの是正が必要です。" & vbCrLf & "※リミット(強制停止)スイッチ機能により停止した後、自動で最寄階まで走行します。")
                Else
                    MsgBox("かご位置が不定のためテストを継続できません。", , "かご位置取得失敗")

                    cTest.B1("次へ")
                    cTest.B2("")
                    cTest.Step1 = 16
                    cTest.L1("終了後、エレベーターが正常状態に復帰してから再度試みてください。" & vbCrLf & _
                             "「次へ」を押してください。")

                End If


            Case 9, 14

                ' Adding two skips the log step: 9 goes to 11 for the down pass, and 14 goes to 16
                ' for the restore.
                If cTest.MT1 Like "*NTSD operated !*" Then
                    cMain.send("S5")
                    cTest.Step1 += 2
                    cTest.L1("")
                    MsgBox("走行を終了しました。" & vbCrLf & "リミット(強制停止)スイッチ機能は正常に動作しています。")
                    cTest.T1("")
                    cTest.T2("")
                    cTest.B1("")
                    cMain.wait(300)
                ElseIf cTest.MT2 Like "*Stop Cont.P*" Then
                    '常にモニタリング
                    cTest.T1("")
                    cTest.T2("")
                    cTest.B1("ログ確認")
                    cTest.L1("走行を終了しました。" & vbCrLf & "リミット(強制停止)スイッチ機能により減速したことを確認するため、「ログ確認」を押してください。")
                Else
                    ' Direction comes from a u or d anywhere in MT2, tested in that order; if
                    ' neither appears, the label stays empty.
                    cTest.T1("テスト走行中")
                    If cTest.MT2 Like "*u*" Then
                        LineTxt = "UP  "
                    ElseIf cTest.MT2 Like "*d*" Then
                        LineTxt = "DOWN"
                    End If
                    cTest.T2(LineTxt & " 現在階：" & cMain.Str_R(cTest.MT2, 2))

                End If

            Case 10, 15
                ' A match on 2803 in MT2 counts as success.
                If cTest.MT2 Like "*2803*" Then
                    MsgBox("リミット(強制停止)スイッチ機能は正常に動作しています。", , "ログの確認ができました。")
                    ' Only after the up pass (10) are a carriage return and M225 sent before step
                    ' 11; after the down pass (15) the step simply becomes 16.
                    If cTest.Step1 = 10 Then
                        cMain.send(vbCr)
                        cMain.wait(200)
                        cMain.send("M225")

                    End If
                    cTest.Step1 += 1

                Else
                    ' LoopLogChk decides whether another log page is requested with >; once it
                    ' returns false without a match, the test fails and goes to step 16.
                    If cTest.LoopLogChk Then
                        cMain.send(">")
                    Else
                        cTest.B1("")
                        cTest.B2("")
                        cHelp.Hide()
                        MsgBox("動作は正常ではありません。" & vbCrLf & _
                               "設定の確認をしてください。", MsgBoxStyle.Critical, "ログの確認は出来ませんでした。")
                        cTest.Step1 = 16
                    End If
                End If


            Case 11
                ' Step 11 waits here; 次へ moves it to 12, the down-pass copy of step 7.
                If cTest.MT1 Like "*Press ENTER to*" Then
                    cTest.B1("次へ")
                    cTest.L1("上方向の機能確認は終わりました。" & vbCrLf & _
                             "次に下方向の機能確認を行います。" & vbCrLf & _
                             vbCrLf & _
                             "※かごが最下階にある場合は最下階以外に移動させてから" & vbCrLf & _
                             "「次へ」を押してください。")
                ElseIf cTest.MT1 Like "*Car must be IDLE*" Then

                    cTest.L1("しばらくお待ち下さい。　エレベータが走行中です。")
                End If

            ' Reached after the down pass, after a failed log check or after an unknown car
            ' position; its 次へ click sends M232 and moves to 17.
            Case 16  '異常停止からの戻り 
                cTest.B1("次へ")
                cTest.B2("")

                cHelp.Hide()
                cTest.L1("設定を元の値に戻します。" & vbCrLf & _
                         "「次へ」を押してください。")


            Case 17  '設定をもとの値に戻す
                If cTest.MT1 Like "*VELOC SFTY TEST*" Then

                    If cTest.MT2 Like "*Runn*" Then '走行中ならば走行が止まるまでしばらく待ちます。 
                    Else
                        ' Same retyping loop as step 5, but the target is the value saved in
                        ' SetUpTxt(1); on a match the step moves to 18.
                        If Not cTest.MT2 Like "*o:" & Format(CInt(cTest.SetUpTxt(1)), "00000") & "*" Then

                            cMain.send(cTest.SetUpTxt(1))
                            cMain.wait(200)
                            cMain.send(vbCr)
                            cMain.wait(200)
                        Else
                            cTest.Step1 += 1
                        End If
                    End If
                Else
                    ' Off this screen, < is sent to move back to it.
                    cMain.send("<")
                    cTest.Wait_Text()
                End If

            Case 18 'おしまい
                cTest.T1("")
                cTest.T2("")
                cTest.L1("リミット(強制停止)スイッチ機能確認を終了します。" & vbCrLf & _
                         "お疲れ様でした。")

                cTest.B8("終了")

            Case Else

        End Select


    End Sub

    Public Sub Click(ByVal SendTxt As String)

        Select Case SendTxt

            Case "走行開始"
                ' In flag-1 mode the run goes straight to step 3 with all buttons hidden until
                ' Tick sees the end result.
                If cMain.zkipFlg = 1 Then
                    cTest.Step1 = 3
                    cTest.B1("")
                    cTest.B2("")
                    cTest.B8("")
                    cMain.send(">")
                    cMain.send(vbCr)

                Else
                    cTest.B1("")
                    ' In the main flow this button is only offered at steps 8 and 13; step 8 is
                    ' the up pass and types the top floor, the other types the bottom floor, and
                    ' Step1 then becomes 9 or 14.
                    If cTest.Step1 = 8 Then
                        cMain.send(cTest.TopFlr)
                        cMain.wait(200)
                        cTest.L1("上方向の機能確認を行っています。" & vbCrLf & _
                                 "しばらくお待ちください。")
                    Else
                        cMain.send(cTest.BtmFlr)
                        cMain.wait(200)
                        cTest.L1("下方向の機能確認を行っています。" & vbCrLf & _
                                 "しばらくお待ちください。")
                    End If

                    cMain.send(vbCr)
                    cTest.Step1 += 1
                    cMain.wait(200)

                End If

            Case "ログ確認"
                ' Moves 9 to 10 or 14 to 15. LogPage is reset before the log is paged in that step.
                cTest.Step1 += 1
                cTest.LogPage = 0
                cMain.send("M222")
                cTest.L1("エラーログを確認しています。")

            Case "次へ"
                ' In flag-1 mode 次へ only shows the two limit buttons, whatever Step1 holds.
                If cMain.zkipFlg = 1 Then
                    cTest.B1("下部リミット確認")
                    cTest.B2("上部リミット確認")
                    cTest.L1("下部リミットの確認をする場合" & vbCrLf & _
                             "かごを最下階より２階床以上上の階（2停止の場合は最上階）に" & vbCrLf & _
                             "移動してから「下部リミット確認」を押してください。" & vbCrLf & _
                             " " & vbCrLf & _
                             "上部部リミットの確認をする場合" & vbCrLf & _
                             "かごを最上階より２階床以上下の階（2停止の場合は最下階）に" & vbCrLf & _
                             "移動してから「上部リミット確認」を押してください。")
                ElseIf cTest.Step1 = 0 Then
                    ' From step 0 the click sends a fixed series of commands with 200 ms pauses
                    ' and sets step 1, which Tick passes on to step 2.
                    cMain.send("M222") 'エラーログを読み込みます
                    cMain.wait(200)
                    cMain.send("f")
                    cMain.wait(200)
                    cTest.Step1 += 1
                    cTest.B1("")
                    cTest.B8("")
                    cMain.send("F31")
                    cMain.wait(200)
                    cTest.L2("")

                ElseIf cTest.Step1 = 3 Then
                    ' Step1 is unchanged, so Tick keeps checking the floor after the car is sent
                    ' to the bottom.
                    cMain.send(cTest.BtmFlr)
                    cMain.wait(200)
                    cMain.send(vbCr)
                    cMain.wait(200)

                ElseIf cTest.Step1 = 6 Or cTest.Step1 = 11 Then
                    cTest.Step1 += 1
                    cMain.send(vbCr)
                    cMain.wait(200)
                    cTest.B2("")
                ElseIf cTest.Step1 = 16 Then
                    cTest.Step1 += 1
                    cMain.send("M232")
                    cTest.L1("設定を元の値に戻しています。")
                    cTest.B1("")
                End If
            Case "設計値 参照"
                ' Only opens the reference window; Step1 is not touched.
                cHelp.Text = "1LS/2LS 位置設計値"
                cHelp.Height = 270
                cHelp.Width = 300
                cHelp.fSize = 12
                cHelp.lbl1.Font = New  _
            System.Drawing.Font(cMain.fName, cHelp.fSize)

                cHelp.lbl1.Text = "  定格速度    1/2LS設計距離" & vbCrLf & "   30m/m            350mm" & vbCrLf & "   45m/m            570mm" & vbCrLf & _
                                 "   45m/m(油圧)      690mm" & vbCrLf & "   60m/m            840mm" & vbCrLf & "   60m/m(油圧)      730mm" & vbCrLf & "   90m/m           1610mm" & vbCrLf & "  105m/m           2190mm" & vbCrLf & _
                                 "  120m/m           2000mm" & vbCrLf & "  150m/m           3130mm"

                cHelp.Show()
                cHelp.Activate()
            Case "下部リミット確認"
                ' The two limit buttons differ only in the key sent, 2 for lower and 1 for upper;
                ' both go to step 2 with a fresh wait counter.
                cMain.send("2")
                cTest.Step1 = 2
                cTest.Wait_Text()
                cTest.L1("")
                cTest.L2("")
                cTest.B1("")
                cTest.B2("")
                cTest.B8("")
                cTest.wait_max_count = 0
            Case "上部リミット確認"
                cMain.send("1")
                cTest.Step1 = 2
                cTest.Wait_Text()
                cTest.L1("")
                cTest.L2("")
                cTest.B1("")
                cTest.B2("")
                cTest.B8("")
                cTest.wait_max_count = 0

        End Select


    End Sub

End Class
