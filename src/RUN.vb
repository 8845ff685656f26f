''' <summary>
''' Drives a run-counter screen: Load sets up the text and buttons, Click turns button captions into
''' commands sent through cMain.send, and Tick reacts to the text now in cTest.MT1. cTest.Step1
''' gates Tick. Load sets it to 0, and Click sets it to 1 only after sending a counter menu command
''' and waiting 400. cMain.zkipFlg picks between two command paths in all three methods. waitfg is
''' shared: Load and Click clear it, and Tick sets it after one unmatched pass, so a second
''' unmatched pass shows the unsupported message.
''' </summary>
Public Class RUN

    Private Stxt1(20) As String
    Private Stxt2(20) As String

    ''' <summary>
    ''' False until Tick has sent one "&gt;" while no counter text was recognised. Reset to False by
    ''' Load and by each "稼動状況表示" click.
    ''' </summary>
    Public waitfg As Boolean = False

    Public Sub Load()
        ' Step1 = 0 keeps Tick idle until a menu button sets Step1 to 1.
        cTest.Step1 = 0
        Call cTest.L1("[稼動状況表示]:" & vbCrLf & _
                      "    ノーマル走行回数、リレベル走行回数を表示します。" & vbCrLf & _
                      "    各データは電源の OFF/ON ではクリアされません。" & vbCrLf & _
                      "    各画面で、[クリア]ボタンを押すと値が 0 に戻ります。")
        Call cTest.B2("")
        Call cTest.B3("")
        ' When zkipFlg is 1 the first button reads "次へ" and nothing is sent yet. Otherwise RFlg is
        ' set and "M" is sent before the user picks the counters entry.
        If cMain.zkipFlg = 1 Then
            Call cTest.B1("次へ")
        Else
            Call cTest.B1("稼動状況表示")
            cMain.RFlg = 1

            Call cMain.send("M", 0)
        End If
        waitfg = False
    End Sub

    Public Sub Tick()

        If cTest.Step1 <> 0 Then
            ' Like with leading and trailing "*" matches the phrase anywhere in MT1. The phrase is
            ' then swapped for its Japanese label, keeping any count text around it.
            If cTest.MT1 Like "*NORMAL RUN CNT*" Then
                Call cTest.T1(cTest.MT1.Replace("NORMAL RUN CNT", "ﾉｰﾏﾙ走行回数:"))
                Call cTest.T2(cTest.MT2)
                Call cTest.L1("ﾉｰﾏﾙ走行回数を表示します。")
                Call cTest.B1("次へ")
                Call cTest.B2("")
            ElseIf cTest.MT1 Like "*RELEVEL RUN CNT*" Then
                Call cTest.T1(cTest.MT1.Replace("RELEVEL RUN CNT", "ﾘﾚﾍﾞﾙ走行回数:"))
                Call cTest.T2(cTest.MT2)
                Call cTest.L1("ﾘﾚﾍﾞﾙ走行回数を表示します。")
                Call cTest.B1("前へ")
                Call cTest.B2("")

            ElseIf cTest.MT1 Like "*Number of Runs*" Then
                Call cTest.T1(cTest.MT1.Replace("Number of Runs", "走行回数:"))
                Call cTest.T2(cTest.MT2)
                Call cTest.L1("走行回数を表示します。")
                Call cTest.B1("")
                Call cTest.B2("")

            ElseIf cMain.zkipFlg = 0 Then
                ' The first unmatched pass sends ">" once in case the counters are on the next
                ' page. A second unmatched pass shows the unsupported message and returns before
                ' the clear button is offered.
                If waitfg = False Then
                    Call cTest.Wait_Text()
                    Call cTest.L1("")

                    Call cMain.send(">", 0)
                    waitfg = True
                Else
                    Call cTest.L1("このエレベータは" & vbCrLf & "運行データ表示には対応していません")
                    Call cTest.B8("終了")
                    Exit Sub
                End If
            End If

            ' The clear button is offered only once lbl1 has text. The two branches differ only in
            ' the last button's caption: "終了" for zkipFlg 1, "戻る" otherwise.
            If cMain.zkipFlg = 1 Then
                If cTest.lbl1.Text <> "" Then
                    ' The IndexOf check stops the hint from being added again on every tick.
                    If cTest.lbl1.Text.IndexOf("[クリア]") < 0 Then cTest.lbl1.Text += vbCrLf & "データを 0 に戻すには[クリア]ボタンを押してください。"
                    Call cTest.B3("クリア")
                    Call cTest.B8("終了")
                End If
            Else
                If cTest.lbl1.Text <> "" Then
                    If cTest.lbl1.Text.IndexOf("[クリア]") < 0 Then cTest.lbl1.Text += vbCrLf & "データを 0 に戻すには[クリア]ボタンを押してください。"
                    Call cTest.B3("クリア")
                    Call cTest.B8("戻る")
                End If
            End If

        End If

    End Sub

    Public Sub Click(ByVal SendTxt As String)

        Select Case SendTxt
            Case "稼動状況表示"
                ' The counters menu entry differs by platform. ACD (HP1) needs M216 plus two
                ' page-forwards, and other platforms use M226.
                If HardPlatform = HARD_PLTFORM.ACD Then
                    Call cMain.send("M216", 0)
                    Call cMain.send(">", 0)
                    Call cMain.send(">", 0)
                Else
                    Call cMain.send("M226", 0)
                End If

                ' The 400 wait comes before Step1 is set, so Tick starts reading MT1 only after
                ' the pause.
                Call cMain.wait(400)
                cTest.Step1 = 1
                waitfg = False

            Case "クリア"
                ' With zkipFlg 1 the prompt names both counters, and "f" then a carriage return is
                ' sent.
                If cMain.zkipFlg = 1 Then
                    If MsgBox("ノーマル走行回数、および" & vbCrLf & "リレベル走行回数を" & vbCrLf & "クリアしますか？", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Call cMain.send("f", 0)
                        Call cMain.send(vbCr, 0)
                    End If
                Else
                    If MsgBox("クリアしますか？", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' On ACD (HP1) a carriage return alone confirms the clear. Other
                        ' platforms need "f" first.
                        If HardPlatform = HARD_PLTFORM.ACD Then
                            Call cMain.send(vbCr, 0)
                        Else
                            Call cMain.send("f", 0)
                            Call cMain.send(vbCr, 0)
                        End If
                    End If
                End If

            Case "次へ"
                If cMain.zkipFlg = 1 Then
                    ' On a run-count screen, ">" moves from normal to relevel count. Otherwise M27
                    ' opens the counter menu and Tick starts reading it.
                    If (cTest.MT1 Like "*RUN CNT*") Then
                        Call cMain.send(">", 0)
                    Else
                        Call cMain.send("M27", 0)
                        Call cMain.wait(400)
                        cTest.Step1 = 1
                    End If
                Else
                    Call cMain.send(">", 0)
                End If

            ' "前へ" is offered on the relevel screen and sends "<", the reverse of the ">" used by
            ' "次へ".
            Case "前へ"
                Call cMain.send("<", 0)

        End Select
    End Sub


End Class
