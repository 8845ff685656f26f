' Runs a screen that finds the board's MCSS menu over the serial link, then shows brake-switch
' (BS1, BS2) off times read from the monitor text. Load resets the screen and starts the timer,
' and Tick then advances on cTest.Step1: 1 sends "M", 2 waits for the menu, 3 idles until a
' button, and 4 reads timings through From_LBoff_to_BSoff. Click moves between steps and sets
' stepflg.brakeswitch_step to 1 or 2, which picks the LB relay or the LB command timing. The
' Shared structure fields keep their values across instances and reloads.
Option Strict Off
Option Explicit On

Public Class SignalTime
    '機能一覧（Enum)
    Private Enum functionList
        Undefined = 0       '未定義
        LBoff_BSoff = 1
    End Enum

    ''' <summary>
    ''' Becomes LBoff_BSoff only when that button is clicked in step 3; Load resets it to Undefined,
    ''' but returning to the selection screen does not.
    ''' </summary>
    Private selectedFunction As Integer = 0
    Private Structure stepflg
        ''' <summary>
        ''' Picks which timing From_LBoff_to_BSoff reads: 1 is the LB relay page and 2 is the LB
        ''' command page. It is 0 after a mismatch, which no Case handles, so nothing is read until
        ''' a page button or an error screen sets it again. Load does not reset it.
        ''' </summary>
        Public Shared brakeswitch_step As Integer = 1
    End Structure

    Private Structure sigtime
        ''''''ブレーキスイッチ関連
        Friend Structure bs
            ''' <summary>
            ''' Each field keeps the last four characters cut from realtime_monitor_2 for that
            ''' timing and stays empty until that page is read.
            ''' </summary>
            Public Shared from_CLBoff_to_bs1off As String = "" 'LＢリレーON -> BS OFF
            Public Shared from_CLBoff_to_bs2off As String = "" 'LＢリレーON -> BS OFF
            Public Shared from_LBoff_to_BS1off As String = "" 'LＢコマンドON -> BS OFF
            Public Shared from_LBoff_to_BS2off As String = "" 'LＢコマンドON -> BS OFF

        End Structure

    End Structure


#Region "初期処理"
    ''' <summary>
    ''' Step 1 makes the first Tick probe for the menu; the Shared timing state and both Static
    ''' counters keep their values.
    ''' </summary>
    Public Sub Load()
        selectedFunction = functionList.Undefined

        cMain.RFlg = 1
        cTest.Step1 = 1
        notgotoOCSSmenu = True
        ' Drops serial output still queued from an earlier screen before the "M" probe goes out.
        cMain.Serial1.DiscardOutBuffer()

        cTest.L2("")
        cTest.initialize_all()
        cTest.Timer(True)
    End Sub
#End Region

#Region "タイマー"
    Public Sub Tick()
        ' Counts the ticks spent in step 2 without finding the menu. It is static, so it carries
        ' over between ticks of this instance (each load of the screen makes a new one) and is
        ' reset to 0 only when the menu is found.
        Static NCounter As Integer = 0


        cMain.RFlg = 1

        '未検出時
        If NCounter >= 5 Then
            ' After five step-2 misses, Step1 becomes 0, which no Case matches, and the timer
            ' stops, so the screen idles with the message shown.
            cTest.initialize_all()
            cTest.Step1 = 0
            cTest.T1("この機能は接続されている基板には対応していません。")
            cTest.Change_txt1_FontSize(12, HorizontalAlignment.Center)
            cTest.Timer(False)
            Exit Sub
        End If

        Select Case cTest.Step1
            Case 1 'MCSS check!
                ' Because the step moves to 2, the reply is checked from the next tick on.
                cMain.send("M", 0)
                cTest.Step1 = 2
                cTest.initialize_all()
            Case 2

                If realtime_monitor_1 Like "*OCSS*" Then
                    ''なんかオカシイ
                    If realtime_monitor_1 Like "*MCSS*" OrElse _
                       realtime_monitor_2 Like "*MCSS*" Then
                        If realtime_monitor_1 Like "*MCSS*" Then
                            cMain.zkipFlg = 0
                            cMain.send("258", 0)
                            cTest.Step1 = 3
                        ElseIf realtime_monitor_2 Like "*MCSS*" Then
                            cMain.zkipFlg = 1
                            cMain.send("2", 0)
                            cTest.Step1 = 3
                        End If

                        cTest.initialize_all()
                        cTest.T1("")
                        cTest.T2("")
                        cTest.L2("～内容説明～")
                        cTest.L1("信号やリレー等の動作時間を確認するための機能です。" & vbCrLf & "実行したい機能を選択して下さい。")

                        cTest.B1("LBoff-BSoff")
                        cTest.B2("")
                        cTest.B3("")
                        cTest.B4("")
                        cTest.B5("")
                        cTest.B6("")
                        cTest.B7("")
                        ' With the timer off, step 3 waits for Click to restart it.
                        cTest.Timer(False)
                        NCounter = 0
                        Exit Select
                    End If
                End If
                ' The menu is not found yet, so the screen probes again and counts the miss; after
                ' the fifth miss, the next tick shows the unsupported-board message.
                cTest.Wait_Text()
                cMain.send("M", 0)
                NCounter += 1
            Case 3
                Exit Select
            Case 4
                '選択状態に寄って動作を変化させる
                Select Case selectedFunction
                    Case functionList.Undefined
                        MsgBox("機能が定義されていません" & vbCrLf & "ツールを再起動してください")
                        cTest.Hide()
                        cSelectTest.Show()
                        Exit Sub

                    Case functionList.LBoff_BSoff
                        Dim After_result As Integer = 0
                        ' The result is brakeswitch_step after the read. Tick returns either way,
                        ' and the timer stays on, so the read repeats every tick in step 4.
                        After_result = Me.From_LBoff_to_BSoff()
                        If After_result = 255 OrElse After_result = 0 Then
                            'Undefined(初期値)に戻るならそれでもOK
                        Else


                        End If
                        Exit Sub

                    Case Else
                        '呼ばれることのない箇所
                        MsgBox("呼ばれることのない箇所")

                End Select
        End Select

    End Sub
#End Region

#Region "クリック"
    ''' <summary>
    ''' Stops the timer first. Only branches that enter a running step restart it, so an unhandled
    ''' text or a closed port leaves the screen stopped.
    ''' </summary>
    Public Sub Click(ByVal SenderTxt As String)
        cTest.Timer(False)

        If cMain.Serial1.IsOpen = True Then
            Select Case SenderTxt
                ' The page buttons act only when LBoff-BSoff is selected: "b" goes to the command
                ' page with brakeswitch_step 2, and "a" goes back to the relay page with step 1.
                Case "次ページへ"
                    Select Case selectedFunction
                        Case functionList.LBoff_BSoff
                            cMain.send("b", 0)
                            cTest.lbl1.BringToFront()
                            cTest.Change_lbl1_Range(1, 12, 286, 619)
                            cTest.B1("機能選択画面へ")
                            cTest.B4("前ページへ")
                            cTest.Step1 = 4
                            stepflg.brakeswitch_step = 2
                            cTest.Timer(True)
                        Case Else
                    End Select
                Case "前ページへ"
                    Select Case selectedFunction
                        Case functionList.LBoff_BSoff
                            cMain.send("a", 0)
                            cTest.lbl1.BringToFront()
                            cTest.Change_lbl1_Range(1, 12, 286, 619)
                            cTest.B1("機能選択画面へ")
                            cTest.B4("次ページへ")
                            cTest.Step1 = 4
                            stepflg.brakeswitch_step = 1
                            cTest.Timer(True)
                        Case Else
                    End Select
                Case "LBoff-BSoff"
                    ' Accepted only in step 3, after the menu was found. brakeswitch_step is not
                    ' set here, so it keeps its last value.
                    If cTest.Step1 = 3 Then
                        selectedFunction = functionList.LBoff_BSoff

                        cTest.T1("")
                        cTest.T2("")
                        cTest.L1("")
                        cTest.L2("")
                        cTest.initialize_all()

                        cTest.lbl1.BringToFront()
                        cTest.Change_lbl1_Range(1, 12, 286, 619)
                        cTest.Change_lbl1_FontSize(18, ContentAlignment.TopLeft)

                        cTest.B1("機能選択画面へ")
                        cTest.B4("次ページへ")
                        cTest.Step1 = 4
                        cTest.Timer(True)

                    End If
                ' Step 2 checks the current monitor text first and sends "M" only if the menu is
                ' not seen.
                Case "機能選択画面へ"
                    cTest.T1("")
                    cTest.T2("")
                    cTest.L1("")
                    cTest.L2("")

                    cTest.Step1 = 2
                    cTest.initialize_all()
                    cTest.Timer(True)

                Case Else

            End Select
        End If
    End Sub
#End Region

    Private Function From_LBoff_to_BSoff() As Integer
        'BS OFF
        Static NCounter As Integer = 0


        'すでにオフになっている場合クリアして、待ち状態に戻す
        If (realtime_monitor_1 Like "*LBrly*" OrElse realtime_monitor_1 Like "*LBcmd*") = False Then
            ' true, falseが反転しているけど処理順によってうまく行く
            If realtime_monitor_1 Like "*OCSS=1*" AndAlso _
                realtime_monitor_2 Like "*MCSS=2*" AndAlso _
                realtime_monitor_2 Like "*DCSS=3*" AndAlso _
                realtime_monitor_2 Like "*DBSS=4*" Then
                ' All four entries, OCSS=1, MCSS=2, DCSS=3 and DBSS=4, must be present before "2"
                ' is sent.
                cMain.send("2", 0)

            ElseIf _
                (realtime_monitor_1) Like "*ECO start fail*" OrElse _
                (realtime_monitor_2) Like "*VFH start fail*" OrElse _
                (realtime_monitor_1) Like "*relef valve*" OrElse _
                (realtime_monitor_2) Like "*check value*" OrElse _
                (realtime_monitor_1) Like "*Emrg-stop*" OrElse _
                (realtime_monitor_2) Like "*Terminal stop*" OrElse _
                (realtime_monitor_1) Like "*Perform data*" OrElse _
                (realtime_monitor_2) Like "*Time=8*" Then

                cMain.send("8", 0)
                ' The next page read then expects the LBrly line again.
                stepflg.brakeswitch_step = 1

            Else
                cMain.send("M", 0)
            End If

        ElseIf (realtime_monitor_1 Like "*LBrly*") OrElse (realtime_monitor_1 Like "*LBcmd*") Then
            '起動チェック ～ホントは戻したい～

            Select Case stepflg.brakeswitch_step

                Case 1
                    If realtime_monitor_1 Like "*LBrly->*" AndAlso realtime_monitor_1 Like "*BS OFF*" Then
                        Dim tmp As String           'そのままだとカットできないので置き換え
                        tmp = realtime_monitor_2 '"......BS1 = 1234....BS2 = 5678.."

                        ' Takes the 4 characters that start 4 past "BS1". For example, "BS1=1234"
                        ' gives "1234". If "BS1" is absent, IndexOf returns -1 and the read starts
                        ' at index 3. Mid gives fewer characters, or none, if the line is too short.
                        ''BS1
                        sigtime.bs.from_CLBoff_to_bs1off = Mid(tmp, tmp.IndexOf("BS1") + 5, 4)

                        ''BS2
                        sigtime.bs.from_CLBoff_to_bs2off = Mid(tmp, tmp.IndexOf("BS2") + 5, 4)
                        cTest.L1("LB relay off -> BS off" & vbCrLf & vbCrLf & "BS1 : " & sigtime.bs.from_CLBoff_to_bs1off & vbCrLf & "BS2 : " & sigtime.bs.from_CLBoff_to_bs2off)
                    Else
                        ' Page 1 without the relay line makes the method re-probe and set the step
                        ' to 0, which stops reads until a page button or error screen sets it.
                        cMain.send("M", 0)
                        stepflg.brakeswitch_step = 0
                        NCounter += 1
                    End If

                Case 2
                    ' Mirrors Case 1 for the command page and stores into the from_LBoff fields;
                    ' "BS2=5678" gives "5678".
                    If realtime_monitor_1 Like "*LBcmd->*" AndAlso realtime_monitor_1 Like "*BS OFF*" Then
                        Dim tmp As String           'そのままだとカットできないので置き換え
                        tmp = realtime_monitor_2 '"......BS1 = 1234....BS2 = 5678.."

                        ''BS1
                        sigtime.bs.from_LBoff_to_BS1off = Mid(tmp, tmp.IndexOf("BS1") + 5, 4)

                        ''BS2
                        sigtime.bs.from_LBoff_to_BS2off = Mid(tmp, tmp.IndexOf("BS2") + 5, 4)
                        cTest.L1("LB command off -> BS off" & vbCrLf & vbCrLf & "BS1 : " & sigtime.bs.from_LBoff_to_BS1off & vbCrLf & "BS2 : " & sigtime.bs.from_LBoff_to_BS2off)
                    Else
                        cMain.send("M", 0)
                        stepflg.brakeswitch_step = 0
                    End If

                ' No branch here assigns 255; with that value the method just returns it.
                Case 255
                    '断線した場合

            End Select

        End If

        Return stepflg.brakeswitch_step
    End Function


End Class
