''' <summary>
''' Shows the board's clock and lets the user change it, in two modes kept in type: 0 copies the
''' monitor lines MT1 and MT2 to the text boxes, and 1 labels the field being edited. Click sends
''' the serial commands for each button. zkipFlg selects between two command sets and decides
''' whether TimeZero or TimeClear also run. Tick is polled to refresh the display.
''' </summary>
Public Class TIME
    ''' <summary>
    ''' 0 means display mode and 1 means setting mode; only Click changes it.
    ''' </summary>
    Dim type As Integer = 0

    Public Sub Load()
        cTest.L1("時計の表示 / 設定変更を行います。")
        cTest.B1("表示")
        cTest.B5("設定変更")
    End Sub

    Sub Tick()
        If type = 0 Then
            If cMain.zkipFlg = 1 Then
                ' With zkipFlg 1, lines are copied only once B1 no longer reads "表示", as it does
                ' after Load. Clicking "表示" blanks B1, so copying starts then.
                If cTest.GetB1 <> "表示" Then
                    cTest.T1(cTest.MT1)
                    cTest.T2(cTest.MT2)
                End If
            Else
                cTest.T1(cTest.MT1)
                cTest.T2(cTest.MT2)

            End If
        Else
            ' Fresh buffer elements are Nothing, which VB's string <> treats as equal to "", so a
            ' new buffer passes. Text found here reallocates the buffer instead of labelling on
            ' this tick.
            If cMain.Ansi_Buf(1, 16) <> "" Then
                'すでにY番目に何か文字が！？
                'バグってる
                cMain.Ansi_Buf = New String(1, 17) {}
            Else
                cTest.B6("")
                ' WEEKDAY must be tested before DAY, because "*DAY*" also matches a line
                ' containing WEEKDAY.
                If cTest.MT1 Like "*WEEKDAY*" Then
                    cTest.T1("設定(曜日)：")
                    cTest.B6("曜日設定詳細")
                ElseIf cTest.MT1 Like "*HOUR*" Then
                    cTest.T1("設定(時間)：")
                ElseIf cTest.MT1 Like "*MINUTE*" Then
                    cTest.T1("設定(分)：")
                ElseIf cTest.MT1 Like "*SECOND*" Then
                    cTest.T1("設定(秒)：")
                ElseIf cTest.MT1 Like "*DAY*" Then
                    cTest.T1("設定(日)：")
                ElseIf cTest.MT1 Like "*MONTH*" Then
                    cTest.T1("設定(月)：")
                ElseIf cTest.MT1 Like "*YEAR*" Then
                    cTest.T1("設定(年)：")
                ElseIf cMain.zkipFlg = 0 Then
                    cTest.T1(cTest.MT1)
                End If
                If cMain.zkipFlg = 1 Then
                    If cTest.GetB1 <> "表示" Then
                        cTest.T2(cTest.MT2)
                    End If
                Else
                    cTest.T2(cTest.MT2)

                End If
            End If
        End If

    End Sub

    Sub Click(ByVal SendTxt As String)
        Select Case SendTxt
            Case "設定変更"
                If cMain.zkipFlg = 1 Then
                    ' Enters setting mode with "M15" or "M142" by zkipFlg, a fresh 2-by-18 buffer,
                    ' and then "0"; the keypad and edit buttons replace the display buttons.
                    cMain.send("M15", 0)
                Else
                    cMain.send("M142", 0)
                End If
                cMain.Ansi_Buf = New String(1, 17) {}
                cTest.L1("時計の設定変更を行います。" & vbCrLf & "変更する値をキーパッドから入力してください。" & vbCrLf & "「登録」で変更、「クリア」で入力文字を1文字消去できます。" & vbCrLf & "設定画面は「時」⇔「分」⇔「秒」⇔「日」⇔「月」⇔「年」⇔「曜日(※)」⇔「時」⇔…の順で推移します。" & vbCrLf & "(「曜日」の設定が不要な場合もあります。)")
                type = 1
                cMain.send("0", 0)
                cTest.KeyShow()
                cTest.B3("前へ")
                cTest.B4("次へ")
                cTest.B1("登録")
                cTest.B2("クリア")
                cTest.B5("表示")
                If cMain.zkipFlg = 1 Then
                    cMain.TimeZero()
                End If
            Case "次へ"
                ' Next and previous field are sent as ">" and "<". Register sends CR and clears
                ' the buffer, and Clear sends DEL (127).
                cMain.send(">", 0)
                If cMain.zkipFlg = 1 Then
                    cMain.TimeZero()
                End If
            Case "前へ"
                cMain.send("<", 0)
                If cMain.zkipFlg = 1 Then
                    cMain.TimeZero()
                End If

            Case "登録"
                cMain.send(vbCr, 0)
                cMain.Ansi_Buf = New String(1, 17) {}
                If cMain.zkipFlg = 1 Then
                    cMain.TimeZero()
                End If
            Case "クリア"
                cMain.send(Chr(127), 0)
                If cMain.zkipFlg = 1 Then
                    cMain.TimeClear()
                End If

            Case "表示"

                ' Returns to display mode with "M14" or "M141" and hides the keypad and the help
                ' window.
                If cMain.zkipFlg = 1 Then
                    cMain.send("M14", 0)
                Else
                    cMain.send("M141", 0)
                End If
                cTest.KeyHide()
                type = 0
                cTest.L1("時計を表示します。")
                cTest.B1("")
                cTest.B2("")
                cTest.B3("")
                cTest.B4("")
                cTest.B5("設定変更")
                cHelp.Hide()

            Case "曜日設定詳細"

                ' Opens the help window with the weekday codes 0 to 6, titled with the button
                ' text.
                cHelp.Height = 250
                cHelp.Width = 250
                cHelp.fSize = 14
                cHelp.lbl1.Font = New Font(cMain.fName, cHelp.fSize)
                cHelp.lbl1.Text = "曜日設定値の詳細です。" & vbCrLf & vbCrLf & _
                                  "  0 : 日曜日(SUN)" & vbCrLf & _
                                  "  1 : 月曜日(MON)" & vbCrLf & _
                                  "  2 : 火曜日(TUE)" & vbCrLf & _
                                  "  3 : 水曜日(WED)" & vbCrLf & _
                                  "  4 : 木曜日(THU)" & vbCrLf & _
                                  "  5 : 金曜日(FRI)" & vbCrLf & _
                                  "  6 : 土曜日(SAT)"
                cHelp.Text = SendTxt
                cHelp.Show()
                cHelp.Activate()

        End Select
    End Sub

End Class
