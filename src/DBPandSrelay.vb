''' <summary>
''' Measures and shows the off time of either the DBP relay or the safety relay, and can start a DBP
''' relay test. Load sets up the screen and starts the timer. Tick then runs one step per timer tick
''' of a state machine held in cTest.Step1. Each step reads the menu text in realtime_monitor_1 and
''' realtime_monitor_2 and sends keys with cMain.send. Click moves the machine forward from the
''' button texts. After every tick, FailureCheck shows a not-supported message once a retry limit
''' has set FaultFlg.NotSupported.
''' </summary>
Public Class DBPandSrelay
    ''' <summary>
    ''' The relay chosen, relay.DBP or relay.Safty. It picks which menu entry to stop on
    ''' and which text the data view shows.
    ''' </summary>
    Dim selectedRelay As Int32 = 0
    ''' <summary>
    ''' Phase of the DBP relay test. At 1, the next Enter prompt is confirmed with a carriage
    ''' return. At 2, the following prompt returns to the data view.
    ''' </summary>
    Dim dbp_StepFlg As Int32 = 0
    ''' <summary>
    ''' Counts consecutive ticks in which the expected menu text was not seen. It is reset to 0 on
    ''' entering SarchRelayMenu, so that step gets its own limit of 8 after the limit of 5 in the
    ''' step before it.
    ''' </summary>
    Dim retryTime As Int32 = 0
    Private Enum relay
        Undefinded = 0
        DBP = 1
        Safty = 2
    End Enum

    Private Enum STEP_
        Instruction_aboutFunction = 2
        SelectRelay = 3
        CheckzkipAndEnterRelayMenu = 4
        SarchRelayMenu = 5
        ShowRelayData = 6
        DBPRelayTest = 20
    End Enum

    ''' <summary>
    ''' The Shared field makes this a single flag rather than one per instance. Load clears it, the
    ''' retry limits in Tick set it, and FailureCheck reads it after each tick.
    ''' </summary>
    Private Structure FaultFlg
        Public Shared NotSupported As Boolean = False
    End Structure

    Public Sub Load()
        cTest.initialize_all()
        cTest.Step1 = STEP_.Instruction_aboutFunction
        notgotoOCSSmenu = True

        cMain.send("M", 19001)
        FaultFlg.NotSupported = False
        cTest.Timer(True)
    End Sub

    Public Sub Tick()
        cMain.RFlg = 1
        Select Case cTest.Step1
            Case STEP_.Instruction_aboutFunction
                cTest.L1("DBPリレーのoff時間およびセーフティリレー（CZまたはS1・S2を)のoff時間を測定する機能です。" & vbCrLf & vbCrLf & "測定したいリレーを選択して下さい。" & _
                         vbCrLf & vbCrLf & "対象機種：" & vbCrLf & "Gen2-B、Gen2-P、Gen2 Mod")
                cTest.btn1.Text = "DBPリレー"
                cTest.btn2.Text = "セーフティリレー"

                ' Step1 keeps its value and the timer stops, so this text is drawn once. Only a
                ' relay button in Click restarts the timer and moves on.
                cTest.Step1 = STEP_.Instruction_aboutFunction
                cTest.Timer(False)
            Case STEP_.SelectRelay

            Case STEP_.CheckzkipAndEnterRelayMenu
                If realtime_monitor_1 Like "*OCSS*" And realtime_monitor_2 Like "*MCSS*" Then
                    cMain.zkipFlg = 1
                    cMain.send("M28")
                    cTest.Step1 = STEP_.SarchRelayMenu
                    retryTime = 0
                ElseIf realtime_monitor_1 Like "*OCSS*" And realtime_monitor_1 Like "*MCSS*" Then
                    cMain.zkipFlg = 0
                    cMain.send("M258")
                    cTest.Step1 = STEP_.SarchRelayMenu
                    retryTime = 0
                Else
                    ' Neither layout is showing yet, so M is resent and the step tries again. The
                    ' sixth miss in a row (retryTime 6 > 5) sets the not-supported flag.
                    cTest.Wait_Text()
                    cMain.send("M")
                    retryTime += 1
                    If retryTime > 5 Then
                        FaultFlg.NotSupported = True
                    End If
                End If
            Case STEP_.SarchRelayMenu
                ' The "DBP off" and "S  off" entries sit side by side. ">" moves from DBP to S and
                ' "<" moves back, until the entry for selectedRelay is showing.
                If realtime_monitor_1 Like "*DBP off*" Then
                    If selectedRelay = relay.DBP Then
                        ' The wanted entry is showing, so no key is sent and the menu stays on it.
                        ' The next tick reads the times.
                        cTest.initialize_all()
                        cTest.lbl1.BringToFront()
                        cTest.Change_lbl1_Range(9, 12, 286, 619)

                        cTest.Step1 = STEP_.ShowRelayData
                    ElseIf selectedRelay = relay.Safty Then
                        cMain.send(">")
                    End If
                ElseIf realtime_monitor_1 Like "*S  off*" Then
                    If selectedRelay = relay.DBP Then
                        cMain.send("<")
                    ElseIf selectedRelay = relay.Safty Then
                        cTest.initialize_all()
                        cTest.lbl1.BringToFront()
                        cTest.Change_lbl1_Range(9, 12, 286, 619)

                        cTest.Step1 = STEP_.ShowRelayData
                    End If
                Else
                    ' Neither off entry is visible yet, so > steps through the menu. The ninth
                    ' miss in a row marks the menu as not supported.
                    cTest.Wait_Text()
                    cMain.send(">")
                    retryTime += 1
                    If retryTime > 8 Then
                        FaultFlg.NotSupported = True
                    End If
                End If

            Case STEP_.ShowRelayData
                ' Split on a single space, so a double space gives an empty token. "12  15" splits
                ' into "12", "" and "15". Tokens 0, 2 and 4 are read below; a shorter line is
                ' extended to five tokens, and the missing ones show empty.
                Dim time() As String = Trim(realtime_monitor_2).Split(" "c)
                If time.Length < 5 Then ReDim Preserve time(4)

                ' The text is redrawn on every tick, so the three times follow realtime_monitor_2
                ' as it changes. time(0) is labelled the latest, time(2) the previous and time(4)
                ' the one before that.
                If selectedRelay = relay.DBP Then
                    cTest.initialize_all()
                    cTest.lbl1.BringToFront()
                    cTest.Change_lbl1_Range(9, 12, 286, 619)
                    cTest.L1("ノーマル運転で走行させて下さい。" & vbCrLf & vbCrLf & "ADOが機能していない場合、数値が更新されない可能性があります。" & _
                             vbCrLf & "数値が更新されない場合は「DBPリレーテスト」をクリックし" & vbCrLf & "DBPリレーを直接動作させられます。" & _
                             vbCrLf & vbCrLf & "DBP offまでの時間" & vbCrLf & "最新　[ms]：" & time(0) & vbCrLf & "前回　[ms]：" & time(2) & vbCrLf & "前々回[ms]：" & time(4))
                    cTest.B1("DBPリレーテスト")
                    cTest.B2("Sリレーのデータを表示")
                ElseIf selectedRelay = relay.Safty Then
                    cTest.lbl1.BringToFront()
                    cTest.Change_lbl1_Range(9, 12, 286, 619)
                    cTest.L1("ノーマル運転で走行させ、走行中にミッションキーでドアを開け" & vbCrLf & "非常停止させて下さい。" & vbCrLf & vbCrLf & "セーフティリレー offまでの時間" & vbCrLf & _
                             "最新　[ms]：" & time(0) & vbCrLf & "前回　[ms]：" & time(2) & vbCrLf & "前々回[ms]：" & time(4))
                    cTest.B1("DBPリレーのデータを表示")
                End If
            Case STEP_.DBPRelayTest
                ' Two ticks on the Enter prompt finish the test. The first confirms it with a
                ' carriage return. The second returns to ShowRelayData and sends a, since the
                ' inner pattern matches whenever the outer one does.
                If realtime_monitor_1 Like "*dbp test*" And realtime_monitor_1 Like "*ENTER*" Then
                    If dbp_StepFlg = 1 Then
                        cMain.send(vbCr)
                        dbp_StepFlg = 2
                    ElseIf dbp_StepFlg = 2 Then
                        cTest.initialize_all()
                        cTest.Step1 = STEP_.ShowRelayData
                        dbp_StepFlg = 1
                        If realtime_monitor_1 Like "*test*" And realtime_monitor_1 Like "*ENTER*" Then
                            cMain.send("a")
                        End If
                    End If
                ElseIf realtime_monitor_1 Like "*DBP test*" Then
                    cTest.Wait_Text()
                End If
        End Select
        FailureCheck()
    End Sub

    ''' <summary>
    ''' Buttons are told apart by their text. Each case first checks cTest.Step1, so a press in any
    ''' other step is ignored.
    ''' </summary>
    Public Sub Click(ByVal SenderTxt As String)
        Select Case SenderTxt
            Case "DBPリレー"
                If cTest.Step1 = STEP_.Instruction_aboutFunction Then
                    cTest.initialize_all()
                    cTest.L1("")
                    cTest.L2("")
                    selectedRelay = relay.DBP
                    cTest.Step1 = STEP_.CheckzkipAndEnterRelayMenu
                    cTest.btn1.Text = ""
                    cTest.btn2.Text = ""
                    cTest.Timer(True)
                End If

            Case "セーフティリレー"
                If cTest.Step1 = STEP_.Instruction_aboutFunction Then
                    cTest.initialize_all()
                    cTest.L1("")
                    cTest.L2("")
                    selectedRelay = relay.Safty
                    cTest.Step1 = STEP_.CheckzkipAndEnterRelayMenu
                    cTest.btn1.Text = ""
                    cTest.btn2.Text = ""
                    cTest.Timer(True)
                End If

            Case "DBPリレーテスト"
                ' b is sent only while the DBP off entry is on screen. dbp_StepFlg is set to 1
                ' either way, ready for the first Enter prompt.
                If cTest.Step1 = STEP_.ShowRelayData Then
                    If realtime_monitor_1 Like "*DBP*" And realtime_monitor_1 Like "*off*" Then
                        cMain.send("b")
                        cTest.Step1 = STEP_.DBPRelayTest
                    End If
                    dbp_StepFlg = 1
                End If

            Case "Sリレーのデータを表示"
                If cTest.Step1 = STEP_.ShowRelayData Then
                    ' Step1 stays at ShowRelayData, so the next tick draws the safety text and its
                    ' own button for the newly selected relay.
                    selectedRelay = relay.Safty
                    cMain.send(">")
                    cTest.B1("")
                    cTest.B2("")
                End If

            Case "DBPリレーのデータを表示"
                If cTest.Step1 = STEP_.ShowRelayData Then
                    selectedRelay = relay.DBP
                    cMain.send("<")
                    cTest.B1("")
                    cTest.B2("")
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Discarding the output buffer keeps keys already queued from reaching the controller after
    ''' the flow has ended.
    ''' </summary>
    Private Sub FailureCheck()
        If FaultFlg.NotSupported = True Then
            cTest.initialize_all()
            cMain.Serial1.DiscardOutBuffer()
            cTest.TimerStop = 1
            cTest.lbl1.BringToFront()
            cTest.L1("メニューを読み込めませんでした。" & vbCrLf & "接続先のシステムがこの機能に対応していません。")
            cMain.send("M")
            Exit Sub
        End If
    End Sub
End Class
