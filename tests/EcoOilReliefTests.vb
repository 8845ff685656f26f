''' <summary>
''' ECO空転防止機能確認, リリーフバルブ動作確認 and VF油圧空転防止機能確認 (機種 ECO, 油圧; 確認), on the
''' ZKIP board and on the OCSS board.
''' </summary>
Public Class EcoOilReliefTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so App.Start resets the window and shared state
    ''' before every test.
    ''' </summary>
    Public Sub New()
        App.Start()
    End Sub

    <Fact>
    Public Sub EcoOnTheZkipBoard()
        Using b As New BoardRun("zkip")
            OpenFunction(b, "rb1", "rb3", "ECO空転防止機能確認")
            ' Waiting for the explanation heading makes sure the first page is drawn before 次へ is
            ' looked for.
            WaitFor("～内容説明～", Function() cTest.lbl2.Text = "～内容説明～")
            Press("次へ")
            Press("実行")
            ' Yes confirms the start; the next box, answered OK, reports the log result.
            Assert.StartsWith("機能確認: テストを開始します。", Answer(DialogResult.Yes))
            Assert.Equal("ログの確認が出来ました。: 空転防止機能は正常に動作しました。", Answer())
            WaitText("設定を元に戻しました。")
        End Using
    End Sub

    <Fact>
    Public Sub EcoOnTheOcssBoard()
        Using b As New BoardRun("ocss")
            OpenFunction(b, "rb1", "rb3", "ECO空転防止機能確認")
            Press("次へ")
            ' the car is on the top floor (12): it is sent to the bottom floor (1)
            Assert.StartsWith("現在、最上階です: ", Answer(DialogResult.Yes))
            WaitText("※ 最下階の階床は 01 です。")
            Press("次へ")
            Press("実行")
            Assert.StartsWith("機能確認: ", Answer(DialogResult.Yes))
            ' TimerCount is read off the UI thread and must already be 5, the number of seconds
            ' named in the box that ends the countdown.
            Assert.Equal(5, cMain.TimerCount)
            ' the countdown starts when its window is activated, as a click on it does
            WaitFor("タイマー", Function() cCountTimer.Visible)
            [Do](Sub() cCountTimer.Activate())
            ' 20 s is enough for the 5 s countdown and the box that follows it.
            Assert.Equal("WELVEREN: 5秒 経過しました。", Answer(seconds:=20))
            Press("次へ")
            Assert.Equal("ログの確認が出来ました。: 空転防止機能は正常に動作しました。", Answer())
            Press("次へ")
            WaitText("設定を元に戻しました。")
            ' At the end the setting is back at 60 on both sides of the monitor.
            Assert.Equal("o:00060 n:00060", realtime_monitor_2)
        End Using
    End Sub

    <Fact>
    Public Sub OilOnTheZkipBoard()
        Using b As New BoardRun("zkip")
            OpenFunction(b, "rb1", "rb3", "VF油圧空転防止機能確認")
            Press("次へ")
            Press("はい")
            ' Each step shows the same はい caption, so waiting for Step1 to reach the next value
            ' keeps Press from clicking the button of the previous step.
            WaitFor("step 5", Function() cTest.Step1 = 5)
            Press("はい")
            Assert.Equal("機能確認: モータを回転させます。" & vbCrLf & "よろしいですか？", Answer(DialogResult.Yes))
            WaitFor("step 8", Function() cTest.Step1 = 8)
            Press("はい")
            WaitFor("step 9", Function() cTest.Step1 = 9)
            Press("はい")
            Assert.Equal("ログの確認が出来ました。: 空転防止機能は正常に動作しました。", Answer())
            WaitText("設定を元に戻しました。")
        End Using
    End Sub

    <Fact>
    Public Sub OilOnAZkipBoardWithoutTheCheck()
        Using b As New BoardRun("zkip-na")
            OpenFunction(b, "rb1", "rb3", "VF油圧空転防止機能確認")
            WaitText("接続されているコントローラは、この機能に対応していません。")
            ' Only 終了 is left visible when the controller does not support the function.
            Assert.Equal({"終了"}, UI(Function() cTest.Controls.OfType(Of Button)().Where(Function(x) x.Visible).Select(Function(x) x.Text).ToArray()))
        End Using
    End Sub

    <Fact>
    Public Sub OilOnTheOcssBoard()
        Using b As New BoardRun("ocss")
            OpenFunction(b, "rb1", "rb3", "VF油圧空転防止機能確認")
            Press("次へ")
            ' the car is on the top floor (12): it is moved to the bottom floor (1)
            Assert.StartsWith("現在", Answer(DialogResult.Yes))
            WaitText("※ 最下階の階床は 01 です。")
            Press("はい")
            WaitFor("step 6", Function() cTest.Step1 = 6)
            ' While the function runs, the monitor shows the setting changed to 001; at the end it
            ' is back at 000.
            Assert.Equal("old:001 new:001", realtime_monitor_2)
            Press("はい")
            Assert.StartsWith("機能確認: モータを回転させます。", Answer(DialogResult.Yes))
            WaitFor("タイマー", Function() cCountTimer.Visible)
            [Do](Sub() cCountTimer.Activate())
            Assert.Equal("WELVEREN: 5秒 経過しました。", Answer(seconds:=20))
            Press("次へ")
            ' On the OCSS board the result box has a different caption, ログ確認終了, from the ZKIP one.
            Assert.Equal("ログ確認終了: 空転防止機能は正常に動作しました。", Answer())
            Press("次へ")
            WaitText("設定を元に戻しました。")
            Assert.Equal("old:000 new:000", realtime_monitor_2)
        End Using
    End Sub

    <Fact>
    Public Sub ReliefOnTheZkipBoard()
        Using b As New BoardRun("zkip")
            OpenFunction(b, "rb1", "rb3", "油圧・ECO" & vbCrLf & "リリーフバルブ動作確認")
            WaitFor("～内容説明～", Function() cTest.lbl2.Text = "～内容説明～")
            Press("次へ")
            ' The two waits run in order, so the INS mode message must show before the message
            ' that ends the test.
            WaitText("INSモードの確認ができました。")
            WaitText("INS運転を終了し、圧力の値を確認してください。")
        End Using
    End Sub

    <Fact>
    Public Sub ReliefOnTheOcssBoard()
        Using b As New BoardRun("ocss")
            OpenFunction(b, "rb1", "rb3", "油圧・ECO" & vbCrLf & "リリーフバルブ動作確認")
            Press("開始")
            Press("次へ")
            WaitText("INSモードの確認が出来ました。")
            Press("次へ")
            Press("テスト終了")
            ' At this point the monitor still shows the test value 10; once the end message shows,
            ' it must be back at 25.
            Assert.Equal("o:00010 n:00010", realtime_monitor_2)
            WaitText("設定の変更を終了しました。")
            Assert.Equal("o:00025 n:00025", realtime_monitor_2)
        End Using
    End Sub
End Class
