''' <summary>
''' Clears a latched rope-stretch detection which, as the screen text says, a power cycle does not
''' reset. Load_S opens the menu chosen by cMain.zkipFlg, which DBPandSrelay sets. Click sets Step1
''' to 2 when the user asks for a check. Tick_S then reads cTest.MT1 and MT2, confirms the clear
''' prompt with a carriage return and reports the result.
''' </summary>
Public Class E_CLR
    Dim Ltxt1 As String = "検出状態を解除する機能です。"
    Dim Ltxt2 As String = "を検出した場合には、電源オフ・オンでは通常状態には復帰せず、解除には本操作が必要になります。" & vbCrLf & "「検出確認」を押してください。"

    Public Sub Load_S()
        cTest.B1("検出確認")

        If cMain.zkipFlg = 1 Then
            cMain.send("M13")
            cMain.RFlg = 1

            ' Only the zkipFlg 1 path sets Step1 here. Tick_S in that path acts only on steps 2
            ' and 3.
            cTest.Step1 = 1
        Else
            cMain.send("M152")
        End If
        cTest.L1("ロープ伸び" & Ltxt1 & vbCrLf & "ロープ伸び" & Ltxt2)
    End Sub

    Public Sub Tick_S()
        If cMain.zkipFlg = 1 Then
            Select Case cTest.Step1
                Case 2
                    cTest.wait_max_count = 0
                    ' A Clear SRF ? prompt means a detection is latched. A carriage return
                    ' confirms the clear, and step 3 waits for the result.
                    If cTest.MT1 Like "*Clear SRF ?*" Then
                        MsgBox("ロープ伸び状態が検出されました。" & vbCrLf & "解除を行います。", MsgBoxStyle.Information, "ロープ伸び状態が検出されました。")
                        cMain.send(vbCr)
                        cTest.Step1 = 3
                        cMain.wait(200)
                    ElseIf cTest.MT1 Like "*SRF is cleared*" Then
                        MsgBox("ロープ伸び状態は既に解除されています。", MsgBoxStyle.OkOnly, "ロープ伸び検出はされませんでした。")
                        ' Load_S runs right after this and sets Step1 back to 1, so the screen
                        ' waits for another press of the check button.
                        cTest.Step1 = 0

                        Load_S()
                        cMain.wait(200)
                        cTest.L2("～内容説明～")
                        cTest.T1("")
                        cTest.B1("検出確認")
                        cTest.B8("終了")
                    End If
                Case 3
                    cTest.T1("解除中")
                    If cTest.MT1 Like "*SRF is cleared*" Then
                        MsgBox("ロープ伸び状態は解除されました。", MsgBoxStyle.OkOnly, "ロープ伸び状態は解除されました。")
                        cTest.Step1 = 0
                        cTest.T1("")
                        cTest.B8("終了")
                    ElseIf cTest.MT2 Like "*please wait*" Then
                        ' Each tick that shows please wait counts once. After 120 such ticks the
                        ' exit button appears, while the step stays at 3 and keeps watching.
                        If cTest.wait_max_count >= 120 Then
                            cTest.B8("終了")
                        Else
                            cTest.wait_max_count += 1
                        End If
                    ElseIf cTest.MT1 Like "*Clear SRF ?*" Then
                        cTest.Step1 = 0

                        Load_S()
                        cMain.wait(200)
                        cTest.L2("～内容説明～")
                        cTest.T1("")
                        cTest.B8("終了")
                    End If
            End Select
        Else
            If cTest.MT1 Like "*SRF*" Then
                ' Under the default binary Option Compare, Clear matches the prompt but not SRF is
                ' cleared, which falls to the next branch. There, Step1 2 means the detection was
                ' already cleared, and 3 means it was just cleared.
                If cTest.MT1 Like "*Clear*" Then
                    MsgBox("ロープ伸び状態が検出されました。" & vbCrLf & "解除を行います。", MsgBoxStyle.Information, "ロープ伸び状態が検出されました。")
                    cMain.send(vbCr)
                    cTest.Step1 = 3
                    cMain.wait(200)
                ElseIf cTest.MT1 Like "*cleared*" Then
                    If cTest.Step1 = 2 Then
                        cTest.Step1 = 0
                        MsgBox("ロープ伸び状態は既に解除されています。", MsgBoxStyle.OkOnly, "ロープ伸び検出はされませんでした。")
                    ElseIf cTest.Step1 = 3 Then
                        cTest.Step1 = 0
                        MsgBox("ロープ伸び状態は解除されました。", MsgBoxStyle.OkOnly, "ロープ伸び状態は解除されました。")
                    End If
                    cTest.T1("")
                ElseIf cTest.MT1 Like "*Erasing*" Then
                    cTest.T1("解除中")
                End If
            Else
                ' Any tick in this path whose text lacks SRF stops the timer and reports the
                ' function as unsupported.
                cTest.TimerStop = 1

                cTest.Step1 = 0
                MsgBox("このマシンは、ロープ伸び検出解除機能に対応しておりません。" & vbCrLf & "ソフトウェアバージョンの確認をしてください。", MsgBoxStyle.OkOnly, "ロープ伸び検出解除機能が確認されませんでした。")
            End If
        End If
    End Sub

    Public Sub Click(ByVal SendTxt As String)
        Select Case SendTxt
            Case "検出確認"
                If cMain.zkipFlg = 1 Then
                    cTest.B8("")
                    cTest.wait_max_count = 0
                End If

                cTest.B1("")
                cTest.Step1 = 2
                cTest.L2("")
        End Select
    End Sub
End Class
