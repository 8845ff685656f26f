''' <summary>
''' コントローラ関連 (機種 ロープ, MRLE, リニア; 確認): リミットスイッチ機能確認, 信号動作時間確認 and
''' DBP・セーフティリレーoff時間.
''' </summary>
Public Class ControllerTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so App.Start runs before every test
    ''' here: it opens the main window only the first time, and otherwise closes what an earlier
    ''' test left open and resets the shared state so each test starts disconnected.
    ''' </summary>
    Public Sub New()
        App.Start()
    End Sub

    <Fact>
    Public Sub NtsdOnTheZkipBoard()
        Using b As New BoardRun("zkip")
            ' rb2 and rb3 pick the 機種 and 機能区分 shown in the class summary; コントローラ関連 opens its
            ' submenu in SelectTest, and リミットスイッチ機能確認 opens the Test window.
            OpenFunction(b, "rb2", "rb3", "コントローラ関連", "リミットスイッチ機能確認")
            Press("次へ")
            Press("下部リミット確認")
            WaitFor("the car position", Function() cTest.txt1.Text = "現在のかご位置=8420mm" AndAlso cTest.txt2.Text = "1LS学習値     =840mm")
            Press("走行開始")
            WaitFor("テスト中", Function() cTest.txt1.Text = "テスト中  位置=5210mm")
            ' The box is answered only after 5210mm has shown, so the test checks that the
            ' position is shown during the run before the end-of-run box appears.
            Assert.Equal("WELVEREN: 走行を終了しました。" & vbCrLf & "リミット(強制停止)スイッチ機能は正常に動作しています。", Answer())
            Press("上部リミット確認")
            WaitFor("the 2LS position", Function() cTest.txt2.Text = "2LS学習値     =845mm")
        End Using
    End Sub

    <Fact>
    Public Sub NtsdOnTheZkipBoardAborted()
        Using b As New BoardRun("zkip-fail")
            OpenFunction(b, "rb2", "rb3", "コントローラ関連", "リミットスイッチ機能確認")
            Press("次へ")
            Press("上部リミット確認")
            Press("走行開始")
            ' After a failed run, Press waits for 下部リミット確認 to be offered again, so the screen must
            ' return to the choice of direction.
            Assert.StartsWith("ログの確認はできませんでした。: 動作は正常ではありません。", Answer())
            Press("下部リミット確認")
        End Using
    End Sub

    <Fact>
    Public Sub NtsdOnTheOcssBoardRunsUpAndDown()
        Using b As New BoardRun("ocss")
            OpenFunction(b, "rb2", "rb3", "コントローラ関連", "リミットスイッチ機能確認")
            Press("次へ")
            ' the car is on 12: 次へ calls it to the bottom floor
            WaitText("かごを最下階に走行させます。")
            Press("次へ")
            WaitFor("the learned values", Function() cTest.txt1.Text = "1LS学習値 = 840mm" AndAlso cTest.txt2.Text = "2LS学習値 = 845mm")
            ' SetUpTxt is read off the UI thread. Its second value, 30, is the one
            ' realtime_monitor_2 must show again at the end.
            Assert.Equal(New String() {"60", "30"}, cTest.SetUpTxt)
            Press("設計値 参照")
            ' The Help text is expected to contain 840mm, the same value as the 1LS learned value
            ' shown just before.
            WaitFor("Help", Function() cHelp.Visible AndAlso cHelp.lbl1.Text.Contains("840mm"))
            Press("次へ")
            Press("走行開始")
            WaitFor("UP", Function() cTest.txt2.Text = "UP   現在階：06")
            Assert.StartsWith("WELVEREN: 走行を終了しました。", Answer())
            WaitText("次に下方向の機能確認を行います。")
            Press("次へ")
            Press("走行開始")
            WaitFor("DOWN", Function() cTest.txt2.Text = "DOWN 現在階：07")
            Assert.StartsWith("WELVEREN: 走行を終了しました。", Answer())
            Press("次へ")
            WaitText("お疲れ様でした。")
            ' VELOC SFTY TEST is back at 30
            Assert.Equal("o:00030 n:00030", realtime_monitor_2)
        End Using
    End Sub

    <Fact>
    Public Sub NtsdOnTheOcssBoardWithoutTheStopInTheLog()
        Using b As New BoardRun("ocss-fail")
            OpenFunction(b, "rb2", "rb3", "コントローラ関連", "リミットスイッチ機能確認")
            Press("次へ")
            WaitText("かごを最下階に走行させます。")
            Press("次へ")
            WaitFor("the learned values", Function() cTest.txt1.Text = "1LS学習値 = 840mm")
            Press("次へ")
            Press("走行開始")
            Press("ログ確認")
            ' This allows 60 s, more than the default 40, for the box that ends the log check.
            Assert.StartsWith("ログの確認は出来ませんでした。: 動作は正常ではありません。", Answer(seconds:=60))
            Press("次へ")
            ' 次へ still reaches the end screen after the failed check.
            WaitText("お疲れ様でした。")
        End Using
    End Sub

    <Fact>
    Public Sub SignalTimeOnTheZkipBoard()
        Using b As New BoardRun("zkip")
            OpenFunction(b, "rb2", "rb3", "コントローラ関連", "信号動作時間確認")
            Press("LBoff-BSoff")
            ' WaitText only needs lbl1 to contain the text, so the page heading is checked later,
            ' at 486, when 前ページへ comes back to it.
            WaitText("BS1 : 0123" & vbCrLf & "BS2 : 0145")
            Press("次ページへ")
            WaitText("LB command off -> BS off" & vbCrLf & vbCrLf & "BS1 : 0210" & vbCrLf & "BS2 : 0232")
            Press("前ページへ")
            WaitText("LB relay off -> BS off")
            Press("機能選択画面へ")
            Press("LBoff-BSoff")
            ' Choosing the function again reads the values anew, and the board gives the same
            ' 0123.
            WaitText("BS1 : 0123")
        End Using
    End Sub

    <Fact>
    Public Sub SignalTimeWithoutReadings()
        Using b As New BoardRun("zkip-new")
            OpenFunction(b, "rb2", "rb3", "コントローラ関連", "信号動作時間確認")
            Press("LBoff-BSoff")
            ' The zkip-new board has no readings: the labels still appear, with nothing after " :
            ' ".
            WaitText("LB relay off -> BS off" & vbCrLf & vbCrLf & "BS1 : " & vbCrLf & "BS2 : ")
            Press("次ページへ")
            WaitText("LB command off -> BS off" & vbCrLf & vbCrLf & "BS1 : " & vbCrLf & "BS2 : ")
        End Using
    End Sub

    <Fact>
    Public Sub SignalTimeOnABoardWithoutOcss()
        Using b As New BoardRun("gecb")
            OpenFunction(b, "rb2", "rb3", "コントローラ関連", "信号動作時間確認")
            ' OpenFunction has already waited for the Test window, so a board without OCSS still
            ' gets the window, with the message in txt1 instead of buttons to read.
            WaitFor("not supported", Function() cTest.txt1.Text = "この機能は接続されている基板には対応していません。")
        End Using
    End Sub

    <Fact>
    Public Sub RelaysOnTheOcssBoard()
        Using b As New BoardRun("ocss")
            OpenFunction(b, "rb2", "rb3", "コントローラ関連", "DBP・セーフティリレーoff時間")
            Press("DBPリレー")
            WaitText("最新　[ms]：012" & vbCrLf & "前回　[ms]：015" & vbCrLf & "前々回[ms]：018")
            Press("DBPリレーテスト")
            ' A new DBP test pushes a newer reading, 009, into 最新.
            WaitText("最新　[ms]：009")
            Press("Sリレーのデータを表示")
            WaitText("セーフティリレー offまでの時間" & vbCrLf & "最新　[ms]：021")
            Press("DBPリレーのデータを表示")
            WaitText("DBP offまでの時間")
            ' the OCSS board stays an OCSS board for the functions after this one
            Assert.Equal(0, cMain.zkipFlg)
        End Using
    End Sub

    <Fact>
    Public Sub RelaysWithOneRunOnRecord()
        Using b As New BoardRun("zkip-new")
            OpenFunction(b, "rb2", "rb3", "コントローラ関連", "DBP・セーフティリレーoff時間")
            Press("DBPリレー")
            ' With only one run on record, 前回 and 前々回 stay empty.
            WaitText("最新　[ms]：012" & vbCrLf & "前回　[ms]：" & vbCrLf & "前々回[ms]：")
        End Using
    End Sub

    <Fact>
    Public Sub RelaysOnABoardWithoutTheMenu()
        Using b As New BoardRun("gecb")
            OpenFunction(b, "rb2", "rb3", "コントローラ関連", "DBP・セーフティリレーoff時間")
            Press("セーフティリレー")
            ' The button is offered, but reading the menu fails on the GECB board and the failure
            ' is shown in lbl1.
            WaitText("メニューを読み込めませんでした。")
        End Using
    End Sub
End Class
