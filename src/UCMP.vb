''' <summary>
''' Walks a standby-brake test on the UCMPB board as a step machine in cTest.Step1, driven by Tick
''' and the "次へ" and "テスト実施" buttons. Screens are recognised by words in MT1: UCMPSS, then
''' RopeBrTst, then Ent.to, then OK. Click sends a command, clears the screen and resets
''' ucmp_counter. Tick then waits a few ticks before checking the reply, and it parks in steps 3, 6
''' and 9 until the next button. All waits share ucmp_counter, so each must start it from 0.
''' </summary>
Public Class UCMP
    ''' <summary>
    ''' Counts ticks in the current wait; Load and each Click that starts a new wait reset it.
    ''' </summary>
    Private ucmp_counter As Integer = 0

    Public Sub Load()

        cMain.send("M", 0)
        ucmp_counter = 0

        cTest.Step1 = 1
        cMain.RFlg = 1

        cTest.Timer(True)
        cTest.Wait_Text()
    End Sub

    Public Sub Tick()
        Select Case cTest.Step1
            Case 1
                '最初の送りはテキストが返ってくる前に送られるため、アンサーバックが返ってこない
                'わざと最初は連続送信してアンサーバックをゲットしにいく
                cTest.Wait_Text()
                ' The counter starts at 0, so step 2 begins on the fourth tick: ticks 1 to 3 raise
                ' it to 3, and tick 4 moves on. Steps 4 and 7 wait the same way.
                If ucmp_counter >= 3 Then
                    cTest.Step1 = 2
                Else
                    ucmp_counter += 1
                End If
            Case 2
                ' When UCMPSS is not found, the step stays 2, so the check and the error text
                ' repeat every tick until it appears.
                If cTest.MT1 Like "*UCMPSS*" Then
                    cTest.T1("")
                    cTest.T2("")
                    cTest.B1("次へ")
                    cTest.B8("終了")
                    cTest.L2("～内容説明～")
                    cTest.L1("待機ブレーキの動作テストを行う機能です。" & vbCrLf & "ツールをUCMP BOX内の UCMPB に接続してください。" & vbCrLf & "UCMPBに接続していない場合は""終了""を押して接続し直してください。")
                    cTest.Step1 = 3
                Else
                    cTest.T1("")
                    cTest.T2("")
                    cTest.B1("")
                    cTest.B8("終了")
                    cTest.L2("")
                    cTest.L1("UCMPBと通信していません。" & vbCrLf & "ケーブルがUCMPBに接続されているか確認してください。")
                End If
            Case 3
                'ここで停止してる
            Case 4
                If realtime_monitor_2 Like "*UCMPSS = 8*" Then
                    cMain.send("M829", 0)
                End If
                cTest.Wait_Text()
                If ucmp_counter >= 3 Then
                    cTest.Step1 = 5
                Else
                    ucmp_counter += 1
                End If

            Case 5
                If cTest.MT1 Like "*RopeBrTst*" Then
                    cTest.B1("次へ")
                    cTest.B8("終了")
                    cTest.L2("")
                    cTest.L1("残り時間内にテストを実施しないと制止します。" & vbCrLf & "テストを実施しますか？" & vbCrLf & vbCrLf & "実施する場合は""次へ""を押してください。" & vbCrLf & "実施しない場合は""終了""を押してください。" & vbCrLf & vbCrLf & "制止するまでの残り時間 : " & cTest.MT2)
                    cTest.Step1 = 6
                Else
                    cTest.T1("")
                    cTest.T2("")
                    cTest.B1("")
                    cTest.B8("終了")
                    cTest.L2("")
                    cTest.L1("UCMPBと通信していません。" & vbCrLf & "ケーブルがUCMPBに接続されているか確認してください。")
                End If
                '保持継続
            Case 6
                ' Rewritten every tick so the remaining time from MT2 stays current; this prompt
                ' also asks for inspection mode.
                cTest.L1("残り時間内にテストを実施しないと制止します。" & vbCrLf & "テストを実施しますか？" & vbCrLf & vbCrLf & "実施する場合はインスペクションモードにしてから""次へ""を押してください。" & vbCrLf & "実施しない場合は""終了""を押してください。" & vbCrLf & vbCrLf & "制止するまでの残り時間 : " & cTest.MT2)

            Case 7
                cTest.Wait_Text()
                If ucmp_counter >= 3 Then
                    cTest.Step1 = 8
                    ' "8" is sent as the step becomes 8, so the check for "Ent.to" starts on the
                    ' next tick.
                    cMain.send("8", 0)
                Else
                    ucmp_counter += 1
                End If
            Case 8
                If cTest.MT1 Like "*Ent.to*" Then
                    cTest.B1("テスト実施")
                    cTest.B8("終了")
                    cTest.L2("")
                    cTest.L1("待機型ブレーキを落とし動作確認を実施します。" & vbCrLf & "インスペクションスイッチを入れてから""テスト実施""を押してください。" & vbCrLf & vbCrLf & "テストを行わない場合は""終了""を押してください。")
                    cTest.Step1 = 9
                Else
                    cTest.T1("")
                    cTest.T2("")
                    cTest.B1("")
                    cTest.B8("終了")
                    cTest.L2("")
                    cTest.L1("UCMPBと通信していません。" & vbCrLf & "ケーブルがUCMPBに接続されているか確認してください。")
                End If
            Case 9
                '止まる
            Case 10
                '実行中
                If cTest.txt2.Text = "" Then
                    ' Toggling the text each tick makes the status blink.
                    cTest.T2("     テスト中   ")
                Else
                    cTest.T2("")
                End If
                ' Tick 1 sends CR and sets the counter to 1. Ticks 2 to 19 raise it to 19 and
                ' check MT1 for OK. Tick 20 gives up, so there are at most 18 checks before step
                ' 11.
                If ucmp_counter >= 19 Then
                    cTest.Step1 = 11
                ElseIf ucmp_counter = 0 Then
                    cMain.send(vbCr, 0)
                    ucmp_counter += 1
                Else
                    ucmp_counter += 1

                    If cTest.MT1 Like "*OK*" Then
                        cTest.Step1 = 11
                    End If
                End If
            Case 11
                cTest.T2("")
                cTest.B8("終了")
                ' Nothing leaves step 11, so the verdict is redrawn from the latest MT1 on each
                ' tick.
                If cTest.MT1 Like "*OK*" Then
                    cTest.L2("テストは成功しました。")
                Else
                    cTest.L2("テストは失敗しました。")
                End If
        End Select
    End Sub

    Public Sub Click(ByVal SendTxt As String)

        Select Case SendTxt

            Case "次へ"

                ' In step 3 this button sends "M829" to start the test menu, and in step 6 it
                ' sends "M82"; other steps ignore it.
                If cTest.Step1 = 3 Then
                    cMain.send("M829", 0)
                    cTest.Step1 = 4
                    ucmp_counter = 0
                    cTest.B1("")
                    cTest.B2("")
                    cTest.B3("")
                    cTest.B4("")
                    cTest.B5("")
                    cTest.B6("")
                    cTest.B8("")

                    cTest.T1("")
                    cTest.T2("")
                    cTest.L1("")
                    cTest.L2("")
                    cTest.L3("")

                ElseIf cTest.Step1 = 6 Then
                    cMain.send("M82", 0)
                    cTest.Step1 = 7
                    ucmp_counter = 0
                    cTest.B1("")
                    cTest.B2("")
                    cTest.B3("")
                    cTest.B4("")
                    cTest.B5("")
                    cTest.B6("")
                    cTest.B8("")

                    cTest.T1("")
                    cTest.T2("")
                    cTest.L1("")
                    cTest.L2("")
                    cTest.L3("")

                End If

            Case "テスト実施"
                ' No command is sent here; step 10 sends CR on its first tick.
                cTest.Step1 = 10
                ucmp_counter = 0
                cTest.B1("")
                cTest.B2("")
                cTest.B3("")
                cTest.B4("")
                cTest.B5("")
                cTest.B6("")
                cTest.B8("")

                cTest.T1("")
                cTest.T2("")
                cTest.L1("")
                cTest.L2("")
                cTest.L3("")

        End Select
    End Sub

End Class
