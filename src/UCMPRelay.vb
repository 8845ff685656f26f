' Runs the UCM relay off-time test as a step machine held in cTest.Step1: Load resets state and
' starts cTest's timer, Tick runs the current step once per call, and Click advances the steps
' that wait for the user. Each step reads the two monitor lines, sends key strings through
' cMain.send to move through the device menus, and writes text and buttons to cTest. The path goes
' from finding the initial menu, through a password step on some boards, to the UCMP menu, a
' description, the off-time menu, the live off-time display and the relay-off run, with two error
' steps.
Imports WELVEREN.Common

Public Class UCMPRelay

    ''' <summary>
    ''' Main.Monitor_Timer_Tick reads this. Nothing sets it, so Main takes its automatic branch.
    ''' </summary>
    Public ForTestFlg As Boolean = False

    ''' <summary>
    ''' Reset by Load, by some transitions and on every PrepardToOffUcmRelay tick. Other transitions
    ''' carry the count over, so a step can start with ticks already used.
    ''' </summary>
    Dim retry_count As Integer = 0
    ''' <summary>
    ''' Set once ENTER has been sent inside the UCM test menu; after that, seeing "UCM off T" again
    ''' means the run has ended.
    ''' </summary>
    Dim executed_enter_flag As Boolean = False

    Private Enum Menu
        Unknown = -1
        Initial = 2
        Mcss_Initial = 3
        Mcss_HitPassword = 4
        Drive_Initial = 5
        Ucmp_Initial = 6
        Ucmp_UcmRelayOffTimeMonitor = 7
        Ucmp_ExecuteUcmRelayOff = 8
    End Enum
    ''' <summary>
    ''' The negative members are the two error steps; Tick handles each member in its own Case.
    ''' </summary>
    Private Enum STEP_
        Error_UnavailableUcmRelayTest = -2
        Error_TimeOut = -1

        GoToInitialMenu = 1
        HitPasswordForUcmp = 2
        GoToUcmpMenu = 3
        ShowTestDiscription = 4
        GoToUcmRelayOffTimeMenu = 5
        PrepardToOffUcmRelay = 6
        ExecuteUcmRelayOff = 7
    End Enum

#Region "ModuleのLoadイベント"
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Must run before the first Tick: it clears cTest, zeroes the counter, starts cTest's timer
    ''' and sets the first step.
    ''' </summary>
    Public Sub Load()
        Call cTest.initialize_all()
        cMain.RFlg = 1
        retry_count = 0
        Call cTest.Timer(True)
        notgotoOCSSmenu = True
        cTest.Step1 = STEP_.GoToInitialMenu
    End Sub
#End Region

#Region "ModuleのTickイベント"
    Public Sub Tick()
        Select Case cTest.Step1 'メニュー選択中かメニューの階層かの判断と、メニューの初期操作を行う
            Case STEP_.GoToInitialMenu
                Call cTest.Wait_Text()

                If realtime_monitor_1 Like "*MCSS*" OrElse realtime_monitor_2 Like "*MCSS*" Then

                    If realtime_monitor_1 Like "*MCSS*" AndAlso realtime_monitor_2 Like "*DBSS*" Then
                        'ZEN Master board + SCDB for ocss

                        cMain.zkipFlg = 0 'ZEN flag Mcss

                        'Drive menu
                        cMain.send("8", 0) '<KEY 8 >
                        cTest.Step1 = STEP_.GoToUcmpMenu
                        Exit Sub

                    ElseIf realtime_monitor_2 Like "*MCSS*" Then
                        'CGAL master board

                        cMain.zkipFlg = 1
                        cTest.Step1 = STEP_.HitPasswordForUcmp
                        Exit Sub

                    Else
                        ' Starting from 0, the counter reaches 3, 6 and 9 on the 3rd, 5th and 7th
                        ' unmatched tick. Each time it sends MM and skips one value, so the 8th
                        ' tick reaches 11 and times out.
                        retry_count += 1

                        If retry_count < 10 Then
                            If retry_count Mod 3 = 0 Then
                                cMain.send("MM", 0)
                                retry_count += 1
                            End If

                        Else
                            cTest.Step1 = STEP_.Error_TimeOut
                        End If
                    End If
                Else
                    ' Reached only when neither line shows MCSS, and only on ACD hardware; any
                    ' other platform goes straight to retrying.
                    If HardPlatform = HARD_PLTFORM.ACD Then '20090513
                        If realtime_monitor_1 Like "*GECB*" OrElse realtime_monitor_2 Like "*UCMP*" Then
                            'G2P
                            'Drive menu
                            cMain.send("3", 0) '<KEY 3 >
                            cTest.Step1 = STEP_.GoToUcmpMenu
                            Exit Sub
                        End If
                    End If

                    ' Same counting as the MCSS branch above: MM is sent on reaching 3, 6 and 9,
                    ' and the step times out on reaching 11.
                    retry_count += 1

                    If retry_count < 10 Then
                        If retry_count Mod 3 = 0 Then
                            cMain.send("MM", 0)
                            retry_count += 1
                        End If

                    Else
                        cTest.Step1 = STEP_.Error_TimeOut
                    End If
                End If


            Case STEP_.HitPasswordForUcmp
                Call cTest.Wait_Text()
                ' Unless the platform is MCS and zkipFlg is 1, this step sends nothing and keeps
                ' Step1 unchanged.
                If HardPlatform = HARD_PLTFORM.MCS Then
                    If cMain.zkipFlg = 1 Then
                        If realtime_monitor_2 Like "*MCSS*" Then
                            cMain.send("2", 0)
                        Else

                            If IsCustomerMenuOfMcss() Then

                                ' Sends four key codes, pauses through cMain.wait, then sends "8";
                                ' the counter is then reset because it may carry ticks from the
                                ' initial-menu search.
                                cMain.send(ConvertStringToSvtValue("TEST"), 0)
                                cMain.send(ConvertStringToSvtValue("ENTCALL"), 0)
                                cMain.send(ConvertStringToSvtValue("DISPSTATE"), 0)
                                cMain.send(ConvertStringToSvtValue("TEST"), 0)

                                cMain.wait(100)


                                'Drive menu
                                cMain.send("8", 0) '<KEY 8 >
                                'Drive menu
                                cTest.Step1 = STEP_.GoToUcmpMenu
                                retry_count = 0

                            Else
                                ' The first ticks only count up to 5; the next unmatched tick
                                ' sends M and returns to the initial-menu search without a reset.
                                ' So a step entered at 0 sends M on its 6th tick, and the search
                                ' resumes at 6.
                                If retry_count < 10 Then
                                    If retry_count < 5 Then
                                        retry_count += 1
                                    Else
                                        retry_count += 1
                                        'Cafe mode <KEY M > 
                                        cMain.send("M", 0)
                                        cTest.Step1 = STEP_.GoToInitialMenu
                                    End If

                                Else
                                    cTest.Step1 = STEP_.Error_TimeOut
                                End If
                            End If
                        End If
                    End If
                End If

            Case STEP_.GoToUcmpMenu
                Call cTest.Wait_Text()

                ' Clearing lbl1 is what lets ShowTestDiscription write its text exactly once.
                If IsInitialMenuOfUcmp() Then
                    cTest.Step1 = STEP_.ShowTestDiscription
                    Call cTest.initialize_all()
                    cTest.lbl1.BringToFront()
                    cTest.L1("")

                ElseIf realtime_monitor_1 Like "*Wait for UCMP*" Then '20090513
                    'G2P
                    retry_count += 1
                    If retry_count > 10 Then
                        cTest.Step1 = STEP_.Error_UnavailableUcmRelayTest
                    End If
                Else
                    retry_count += 1

                    ' Any other screen sends the search back to the initial menu with the counter
                    ' reset.
                    If retry_count > 10 Then
                        cTest.Step1 = STEP_.GoToInitialMenu
                        retry_count = 0
                    End If

                End If

            Case STEP_.ShowTestDiscription

                ' Text and button are set only when they differ, so repeated ticks change nothing
                ' while the step waits for a 表示 click.
                If cTest.lbl1.Text = "" Then
                    cTest.L1("内容説明" & vbCrLf & vbCrLf & _
                             "UCMリレーのoff時間を測定する機能です。" & vbCrLf & _
                             "表示ボタンンをクリックするとUCMリレーがoffになるまでの時間を表示します。" & vbCrLf & vbCrLf & _
                             "対象機種：" & vbCrLf & _
                             "Gen2 Prestige, Gen2 Premier")
                End If
                If cTest.btn1.Text <> "表示" Then
                    cTest.B1("表示")
                End If


            Case STEP_.GoToUcmRelayOffTimeMenu
                Call cTest.Wait_Text()
                If IsInitialMenuOfUcmp() Then
                    cMain.send("16", 0) '<KEY 16(PAGE save & option) > 
                ElseIf realtime_monitor_1 Like "*UCM off T*" Then
                    cTest.Step1 = STEP_.PrepardToOffUcmRelay
                    Call cTest.initialize_all()
                    cTest.B1("UCMリレーテスト")
                    retry_count = 0
                Else
                    ' The counter is not reset on entry, so ticks left from earlier steps, or from
                    ' the error step when 前へ returns here, shorten the 10-tick allowance.
                    If retry_count > 10 Then
                        cTest.Step1 = STEP_.Error_TimeOut
                    Else
                        retry_count += 1
                    End If

                End If

            Case STEP_.PrepardToOffUcmRelay
                If realtime_monitor_1 Like "*UCM off T*" Then
                    'UCMP＿UCMリレーオフ時間を記録
                    Dim UCM_offTime() As String
                    UCM_offTime = RecordUcmOffTime()

                    '毎周期UCMリレーオフ時間を表示
                    cTest.L1("かごがフロアレベルに停止している状態でインスペクションモードに切り替えてから" & vbCrLf & _
                       "「UCMリレーテスト」をクリックするとでUCMリレーを直接動作させることができます。" & vbCrLf & _
                       "下記値はリアルタイムで更新されています。" & vbCrLf & _
                       "UCM offまでの動作時間" & vbCrLf & _
                       "最新　：" & UCM_offTime(0) & "ms" & vbCrLf & _
                       "前回　：" & UCM_offTime(1) & "ms" & vbCrLf & _
                       "前々回：" & UCM_offTime(2) & "ms")
                    cTest.lbl1.Refresh()
                End If
                If cTest.btn1.Text <> "UCMリレーテスト" Then
                    'かごがフロアレベルに停止している状態でインスペクションモードに切り替えてから「UCMリレーテスト」をクリックする
                    cTest.B1("UCMリレーテスト")
                End If
                ' Zeroed on every tick so the relay-off run starts counting from 0.
                retry_count = 0

            Case STEP_.ExecuteUcmRelayOff
                Call Executing_Text()

                ' Before ENTER is sent, TEST is sent on each tick that still shows the off-time
                ' menu. After ENTER, seeing this menu again ends the run and returns to the live
                ' display.
                If realtime_monitor_1 Like "*UCM off T*" Then
                    If executed_enter_flag = False Then
                        cMain.send(ConvertStringToSvtValue("TEST"), 0)
                        retry_count += 1
                    Else
                        cTest.lbl1.BringToFront()
                        Call cTest.initialize_all()
                        cTest.Step1 = STEP_.PrepardToOffUcmRelay
                    End If

                ElseIf realtime_monitor_1 Like "*UCM test*" Then

                    ' ENTER is sent once per run; later ticks in the UCM test menu send TEST
                    ' instead.
                    If realtime_monitor_1 Like "*ENTER*" Then
                        If executed_enter_flag = False Then
                            cMain.send(ConvertStringToSvtValue("ENTER"), 0)
                            executed_enter_flag = True
                        Else
                            cMain.send(ConvertStringToSvtValue("TEST"), 0)
                        End If
                    Else
                        ' Only this branch checks the shared counter, so ticks counted in the
                        ' other branches also bring the limit of 7 closer.
                        retry_count += 1
                        'UCM testのMenuではあるが、ENTERを持つMenuでない
                        If retry_count > 7 Then
                            Call cTest.initialize_all()
                            cTest.Step1 = STEP_.Error_UnavailableUcmRelayTest
                        End If
                    End If

                Else
                    retry_count += 1
                End If

            Case STEP_.Error_TimeOut
                ' These lines run again on every tick that reaches this step.
                cTest.TimerStop = 1

                Call cTest.initialize_all()
                cTest.L1("タイムアウトを検出しました。" & vbCrLf & "終了ボタンを押して下さい。")


            Case STEP_.Error_UnavailableUcmRelayTest

                cTest.TimerStop = 1

                Call cTest.initialize_all()
                cTest.L1("UCMリレーテストが実行できません。" & vbCrLf & _
                   "エレベーターが以下の状態であることを確認して「戻る」ボタンを" & vbCrLf & _
                   "押して下さい。" & vbCrLf & _
                   "・インスペクションモードになっている" & vbCrLf & _
                   "・かごがフロアレベルに停止している" & vbCrLf & _
                   "・ドアが全閉状態である" & vbCrLf & _
                   "・UCMリレーが駆動されている")

                ' Click handles 前へ to leave this error step.
                If cTest.btn1.Text <> "前へ" Then cTest.B1("前へ")
        End Select
    End Sub
#End Region

#Region "ボタン"
    ''' <summary>
    ''' Each button acts only in the step that showed it, so a click on stale button text does
    ''' nothing.
    ''' </summary>
    Public Sub Click(ByVal SenderTxt As String)
        Select Case SenderTxt
            Case "表示"
                If cTest.Step1 = STEP_.ShowTestDiscription Then
                    cTest.Step1 = STEP_.GoToUcmRelayOffTimeMenu
                End If

            Case "UCMリレーテスト"
                If cTest.Step1 = STEP_.PrepardToOffUcmRelay Then
                    ' Clearing the button blocks a second click during the run, and clearing the
                    ' flag makes the run send ENTER again.
                    cTest.B1("")
                    executed_enter_flag = False
                    cTest.Step1 = STEP_.ExecuteUcmRelayOff
                End If

            Case "前へ"
                Select Case cTest.Step1
                    Case STEP_.Error_UnavailableUcmRelayTest
                        ' TEST is sent before the off-time menu step is retried, and TimerStop
                        ' returns to 0 after the error step set it to 1.
                        cMain.send(ConvertStringToSvtValue("TEST"), 0)
                        cTest.Step1 = STEP_.GoToUcmRelayOffTimeMenu
                        cTest.TimerStop = 0
                        cTest.B1("")
                End Select
        End Select

    End Sub
#End Region


    Private Function IsCustomerMenuOfMcss() As Boolean
        If realtime_monitor_1 Like "*ECO start fail*" OrElse _
           realtime_monitor_2 Like "*VFH start fail*" OrElse _
           realtime_monitor_1 Like "*relef valve*" OrElse _
           realtime_monitor_2 Like "*check value*" OrElse _
           realtime_monitor_1 Like "*Emrg-stop*" OrElse _
           realtime_monitor_2 Like "*Terminal stop*" OrElse _
           realtime_monitor_1 Like "*Perform data*" OrElse _
           realtime_monitor_2 Like "*Time=8*" Then

            Return True 'Customer Menu of mcss

        Else
            Return False
        End If
    End Function
    Private Function IsInitialMenuOfUcmp() As Boolean
        'G2P
        If realtime_monitor_1 Like "*MONITOR*" AndAlso realtime_monitor_1 Like "*LOG*" AndAlso _
           realtime_monitor_2 Like "*SETUP*" AndAlso realtime_monitor_2 Like "*CLR*" Then

            Return True
        End If

        Return False
    End Function

    Private Function RecordUcmOffTime() As String()
        Dim array() As String = Trim(realtime_monitor_2).Split(New Char() {" "c})

        Try
            Dim strTmpArray() As String = {"none", "none", "none"}
            Dim length As Integer = 0

            For i As Integer = 0 To array.Length - 1
                If array(i) <> "" AndAlso length < 3 Then
                    strTmpArray(length) = array(i)
                    length += 1
                End If
            Next

            Return strTmpArray

        Catch ex As Exception
            Dim errorArray() As String = {"none", "none", "none"}

            Return errorArray
        End Try
    End Function

    ''' <summary>
    ''' Alternates txt1 between 実行中 and empty on each call, so the text blinks once per tick during
    ''' the run.
    ''' </summary>
    Private Sub Executing_Text()
        Dim tmp1 As String = "実行中"
        If cTest.txt1.Text = tmp1 Then
            cTest.T1("")
        Else
            cTest.T1(tmp1)
        End If
    End Sub
End Class
