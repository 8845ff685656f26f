''' <summary>
''' Runs a relief test as a step-by-step wizard. Load shows the intro text and a 開始 button. Tick is
''' called repeatedly and moves cTest.Step1 forward by matching the text in cTest.MT1 and cTest.MT2.
''' Click reacts to button captions and also changes cTest.Step1, so the two methods share one step
''' counter. When cMain.zkipFlg is 1, a shorter path only watches screen text. Otherwise, steps 2 to
''' 8 send keystrokes through cMain.send to change a setting and later write back the value saved in
''' A_INS.
''' </summary>
Public Class RELIEF

    ''' <summary>
    ''' Holds the value written back in step 8. Load clears it, step 5 fills it from cTest.GetParam,
    ''' and step 5 sets it to "0010" if it is still empty when the change is confirmed.
    ''' </summary>
    Dim A_INS As String = "0010"

    Public Sub Load()
        Call cTest.L1("ECO / VF油圧 のリリーフバルブの動作圧力確認(リリーフテスト)を行います。" & vbCrLf & "「開始」を押してください。")
        Call cTest.B1("開始")
        ' Clearing it here lets step 5 tell whether GetParam ran before the target value appeared.
        A_INS = ""
    End Sub

    Public Sub Load2()
        Call cMain.send("M23", 0)
    End Sub

    ''' <summary>
    ''' Each call does the work of the current step only. Steps that send keys therefore run again
    ''' on the next tick until the expected text appears.
    ''' </summary>
    Public Sub Tick()

        ' A zkipFlg of 1 selects the path that only watches screen text and leaves the ">"
        ' keystrokes to Click. Any other value runs the keystroke-driven path below.
        If (cMain.zkipFlg = 1) Then
            Select Case cTest.Step1
                Case 1
                    ' Each pattern has * at both ends, so it matches the phrase anywhere in the
                    ' text.
                    If (cTest.MT1 Like "*Close valve*") Then
                        Call cTest.T1("") : Call cTest.T2("")
                        Call cTest.B1("次へ") : Call cTest.B8("終了")
                        Call cTest.L2("～内容説明～")
                        Call cTest.L1("ECO / VF油圧 のリリーフバルブの動作圧力確認(リリーフテスト)を行います。" & vbCrLf & vbCrLf & _
                                      "ピットに入りストップバルブを閉めてください。" & vbCrLf & _
                                      "ピット作業終了後に「次へ」を押してください。")
                        cTest.Step1 = 2
                    ElseIf (cTest.MT1 Like "*Not available*") Then
                        Call cTest.Unusable_Text()
                    End If
                ' Nothing is polled here; the 次へ click moves this path from step 2 to step 3.
                Case 2

                Case 3
                    ' Click keeps sending ">" until MT1 shows this prompt.
                    If (cTest.MT1 Like "*press MU*") Then
                        cTest.Step1 = 4
                        Call cTest.B1("")
                    End If
                Case 4
                    ' This is the same check as step 3, so the instructions change on the tick
                    ' after step 3 advanced, provided the prompt is still shown.
                    If (cTest.MT1 Like "*press MU*") Then
                        Call cTest.T1("") : Call cTest.T2("")
                        Call cTest.B1("") : Call cTest.B8("終了")
                        Call cTest.L2("")
                        Call cTest.L1("INSモードの確認ができました。" & vbCrLf & "2秒以上INSでUP運転をしてください。")
                        cTest.Step1 = 5
                    End If
                Case 5
                    ' Step 5 is the last step on this path, and it rewrites the end text on every
                    ' tick while MT1 contains "check".
                    If (cTest.MT1 Like "*check*") Then
                        Call cTest.B1("")
                        Call cTest.T1("    リリーフテスト")
                        Call cTest.T2("　　   　終了")
                        Call cTest.L1("INS運転を終了し、圧力の値を確認してください。" & vbCrLf & vbCrLf & _
                                      "規定の圧力でなかった場合には、リリーフ圧力を調整して再度、" & vbCrLf & _
                                      "測定してください。")
                    End If
            End Select
        Else

            ' Step 1 advances without any check, so the first tick goes straight to step 2.
            If (cTest.Step1 = 1) Then
                cTest.Step1 = 2
            ElseIf (cTest.Step1 = 2) Then
                ' Step 2 runs once: it sends "M111", moves to step 3, then moves and enlarges
                ' label 3 before showing the warning.
                Call cMain.send("M111", 0)
                cTest.Step1 = 3
                Call cTest.L1("リリーフテストを開始します。" & vbCrLf & "INSモードに切り替えてください。")
                cTest.lbl3.Location = New System.Drawing.Point(10, 220) : cTest.lbl3.Font = New System.Drawing.Font(cMain.fName, 15)
                Call cTest.L3("※警告※" & vbCrLf & "　試験中に接続を切断した場合、" & vbCrLf & "　通常運転に復帰できません。")
                Call cMain.wait(500)
            ElseIf (cTest.Step1 = 3) Then
                ' The button appears only once MT2 shows INS. The click then sends "M231" and
                ' raises Step1 to 4.
                If (cTest.MT2 Like "*INS*") Then
                    Call cTest.L1("INSモードの確認が出来ました。" & vbCrLf & "「次へ」を押してください。")
                    Call cTest.B1("次へ")
                End If
            ElseIf (cTest.Step1 = 4) Then
                ' Step 4 changes the setting. Off the expected screen it sends "<" each tick. On
                ' that screen it waits while MT2 shows Runn and types "1" plus Enter until MT2
                ' contains old:001, then sends "S2" and goes to step 5.
                Call cTest.B8("")
                Call cTest.L3("")
                Call cTest.L1("設定の確認・変更中です。" & vbCrLf & "接続は切断しないでください。")
                If (cTest.MT1 Like "*VFH CNS test*") Then
                    If (cTest.MT2 Like "*Runn*") Then

                    ElseIf (cTest.MT2 Like "*old:001*") Then
                        cTest.Step1 = 5
                        Call cMain.send("S2", 0)
                    Else
                        Call cMain.send("1", 0)
                        Call cMain.send(vbCr, 0)
                        Call cMain.wait(200)
                    End If
                Else
                    Call cMain.send("<", 0)
                    Call cTest.Wait_Text()
                End If
            ElseIf (cTest.Step1 = 5) Then
                ' Step 5 mirrors step 4 on the screen reached with ">". It saves the current value
                ' with GetParam, types "10" plus Enter, and goes to step 6 once MT2 contains
                ' o:00010.
                If (cTest.MT1 Like "*ACCELERA INSPECT*") Then
                    If (cTest.MT2 Like "*Runn*") Then

                    ElseIf (cTest.MT2 Like "*o:00010*") Then
                        cTest.Step1 = 6
                        Call cTest.T1("") : Call cTest.T2("")
                        ' If the target value was already showing before any read, A_INS is still
                        ' empty here, so the default becomes the value written back later.
                        If (A_INS = "") Then
                            A_INS = "0010"
                        End If
                    Else
                        ' The value is read again on each tick of this branch, before the new
                        ' value is typed.
                        A_INS = cTest.GetParam()

                        Call cMain.send("10", 0)
                        Call cMain.send(vbCr, 0)
                        Call cMain.wait(200)

                    End If
                Else
                    Call cMain.send(">", 0)
                    Call cTest.Wait_Text()
                End If
            ElseIf (cTest.Step1 = 6) Then
                ' Step 6 only shows the running screen; the テスト終了 click moves to step 7.
                Call cTest.B1("テスト終了")
                Call cTest.T1("   リリーフテスト")
                Call cTest.T2("　　   実行中")
                Call cTest.L1("リリーフバルブが動作するまで、INSのUP運転で走行させてください。" & vbCrLf & _
                              "リリーフバルブが動作した圧力が規定の値であることを確認してください。" & vbCrLf & vbCrLf & _
                              "規定の圧力でなかった場合には、リリーフ圧力を調整して再度、測定してください。")
            ElseIf (cTest.Step1 = 7) Then
                ' Step 7 undoes step 4. While MT2 still contains old:001 it types "0" plus Enter,
                ' and once it no longer does, it sends "S2" and goes to step 8.
                Call cTest.L1("設定を元の値に戻しています。" & vbCrLf & "接続は切断しないでください。")
                If (cTest.MT1 Like "*VFH CNS test*") Then
                    If (cTest.MT2 Like "*Runn*") Then

                    ElseIf (cTest.MT2 Like "*old:001*") Then
                        Call cMain.send("0", 0)
                        Call cMain.send(vbCr, 0)
                        Call cMain.wait(200)

                    Else
                        cTest.Step1 = 8
                        Call cMain.send("S2", 0)
                    End If
                Else
                    Call cMain.send("<", 0)
                    Call cTest.Wait_Text()
                End If
            ElseIf (cTest.Step1 = 8) Then
                If (cTest.MT1 Like "*ACCELERA INSPECT*") Then
                    If (cTest.MT2 Like "*Runn*") Then

                    Else
                        ' Pads the saved value to five digits to match the screen. For example,
                        ' A_INS "10" becomes "00010" and is matched as o:00010. CInt needs A_INS
                        ' to hold a number.
                        cTest.Buf = Format(CInt(A_INS), "00000")
                        If (cTest.MT2 Like "*o:" & cTest.Buf & "*") Then
                            Call cTest.L1("設定の変更を終了しました。" & vbCrLf & "リリーフバルブの動作圧力確認を終了します。")
                            Call cTest.B8("終了")
                            Call cTest.T1("")
                            Call cTest.T2("")

                        Else
                            ' Types A_INS plus Enter again on each tick until the value shows.
                            ' Step 8 has no next step, so the end message repeats while the value
                            ' matches.
                            Call cMain.send(A_INS, 0)
                            Call cMain.wait(300)
                            Call cMain.send(vbCr, 0)
                            Call cMain.wait(200)

                        End If
                    End If
                Else
                    Call cMain.send(">", 0)
                    Call cTest.Wait_Text()
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Buttons are identified by caption, so captions set through B1 and B8 must match these cases
    ''' exactly.
    ''' </summary>
    Public Sub Click(ByVal SendTxt As String)


        Select Case SendTxt
            Case "開始"
                Call cTest.B1("次へ")
                Call cTest.L2("")
                Call cTest.L1("ピットに入りストップバルブを閉めてください。" & vbCrLf & _
                              "ピット作業終了後に「次へ」を押してください。")

            Case "次へ"
                ' On the zkipFlg path, 次へ drives steps 2 and 3 itself. Otherwise it sends "M231",
                ' hides the button and adds one to the step.
                If (cMain.zkipFlg = 1) Then

                    If (cTest.Step1 = 2) Then
                        cTest.Step1 = 3
                        Call cTest.L2("")
                        Call cTest.L1("リリーフテストを開始します。" & vbCrLf & vbCrLf & _
                              "INSモードに切り替えてから「次へ」を押してください。")
                        Call cMain.send(">", 0)
                        Call cMain.wait(200)
                    ElseIf (cTest.Step1 = 3) Then
                        Call cMain.send(">", 0)
                        Call cMain.wait(200)
                    End If

                Else
                    Call cMain.send("M231", 0)
                    Call cTest.B1("")
                    cTest.Step1 += 1
                End If

            ' Sends "S1" and jumps to step 7 so that Tick writes the saved setting back.
            Case "テスト終了"
                Call cMain.send("S1", 0)
                cTest.Step1 = 7
                Call cTest.B1("")

        End Select

    End Sub


End Class
