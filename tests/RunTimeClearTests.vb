''' <summary>
''' 運行データ表示 (機能区分 表示) on the ZKIP, OCSS and GECB boards, and on a board without the
''' counter; 時計確認/設定 with the KeyPad; ロープ伸び検出解除.
''' </summary>
Public Class RunTimeClearTests

    ''' <summary>
    ''' xUnit builds a new instance for each test; App.Start resets the window and shared state
    ''' before each one.
    ''' </summary>
    Public Sub New()
        App.Start()
    End Sub

    <Fact>
    Public Sub RunOnTheZkipBoardShowsAndClearsTheCounts()
        Using b As New BoardRun("zkip")
            OpenFunction(b, "rb1", "rb4", "運行データ表示")
            Press("次へ")
            ' The ZKIP board shows its counts page by page, the normal count first.
            WaitFor("ﾉｰﾏﾙ走行回数", Function() cTest.txt1.Text = "ﾉｰﾏﾙ走行回数:" AndAlso cTest.txt2.Text = "0012345")
            Press("次へ")
            WaitFor("ﾘﾚﾍﾞﾙ走行回数", Function() cTest.txt1.Text = "ﾘﾚﾍﾞﾙ走行回数:" AndAlso cTest.txt2.Text = "0000321")
            Press("前へ")
            WaitFor("ﾉｰﾏﾙ走行回数", Function() cTest.txt1.Text = "ﾉｰﾏﾙ走行回数:")
            Press("クリア")
            Assert.StartsWith("WELVEREN: ノーマル走行回数、および", Answer(DialogResult.Yes))
            ' Yes confirms the clear, and the count then reads as all zeros.
            WaitFor("0", Function() cTest.txt2.Text = "0000000")
        End Using
    End Sub

    <Fact>
    Public Sub RunOnTheOcssBoard()
        Using b As New BoardRun("ocss")
            OpenFunction(b, "rb2", "rb4", "運行データ表示")
            Press("稼動状況表示")
            ' OCSS and GECB boards show a single count, under 稼動状況表示, instead of the ZKIP pages.
            WaitFor("走行回数", Function() cTest.txt1.Text = "走行回数:" AndAlso cTest.txt2.Text = "0004567")
            Press("クリア")
            Assert.Equal("WELVEREN: クリアしますか？", Answer(DialogResult.Yes))
            WaitFor("0", Function() cTest.txt2.Text = "0000000")
        End Using
    End Sub

    <Fact>
    Public Sub RunOnTheGecbBoard()
        Using b As New BoardRun("gecb")
            OpenFunction(b, "rb2", "rb4", "運行データ表示")
            Press("稼動状況表示")
            WaitFor("走行回数", Function() cTest.txt1.Text = "走行回数:" AndAlso cTest.txt2.Text = "0000789")
            Press("クリア")
            Assert.Equal("WELVEREN: クリアしますか？", Answer(DialogResult.Yes))
            WaitFor("0", Function() cTest.txt2.Text = "0000000")
        End Using
    End Sub

    <Fact>
    Public Sub RunOnABoardWithoutTheCounter()
        Using b As New BoardRun("ucmp")
            OpenFunction(b, "rb2", "rb4", "運行データ表示")
            Press("稼動状況表示")
            ' The UCMP board has no counter, so the function only shows that it is not supported.
            WaitText("運行データ表示には対応していません")
        End Using
    End Sub

    ''' <summary>
    ''' Clicks one KeyPad button for each character, in order, each in its own UI call; First fails
    ''' the test if no button has that character as its text.
    ''' </summary>
    Private Sub Key(ByVal digits As String)
        For Each d As Char In digits
            [Do](Sub() cKeyPad.Controls.OfType(Of Button)().First(Function(x) x.Text = d).PerformClick())
        Next
    End Sub

    <Fact>
    Public Sub TimeOnTheZkipBoardShowsAndSetsTheClock()
        Using b As New BoardRun("zkip")
            OpenFunction(b, "rb1", "rb5", "時計確認/設定")
            Press("表示")
            WaitFor("the clock", Function() cTest.txt1.Text = "2026/12/16" AndAlso cTest.txt2.Text = "10:30:00 W3")
            Press("設定変更")
            ' 設定変更 starts with the hour, set to the clock's current 10, and shows the KeyPad.
            WaitFor("the hour", Function() cKeyPad.Visible AndAlso cTest.txt1.Text = "設定(時間)：" AndAlso cTest.txt2.Text = "10")
            Key("09")
            WaitFor("09", Function() cTest.txt2.Text = "09")
            Press("登録")
            ' 登録 stores the typed hour before 次へ moves on to the minutes.
            Press("次へ")
            WaitFor("the minute", Function() cTest.txt1.Text = "設定(分)：")
            Press("前へ")
            WaitFor("the hour", Function() cTest.txt1.Text = "設定(時間)：")
            ' 前へ from the hour goes to the weekday, so the weekday comes before the hour in the
            ' settings.
            Press("前へ")
            WaitFor("the weekday", Function() cTest.txt1.Text = "設定(曜日)：")
            Press("曜日設定詳細")
            WaitFor("Help", Function() cHelp.Visible AndAlso cHelp.lbl1.Text.Contains("6 : 土曜日(SAT)"))
            Press("表示")
            ' 表示 closes the KeyPad and the Help window, and the clock shows hour 09, so the 登録 at
            ' 748 reached the board.
            WaitFor("the clock as set", Function() Not cKeyPad.Visible AndAlso Not cHelp.Visible AndAlso cTest.txt2.Text = "09:30:00 W3")
        End Using
    End Sub

    <Fact>
    Public Sub TimeOnTheOcssBoardClearsATypedDigit()
        Using b As New BoardRun("ocss")
            OpenFunction(b, "rb2", "rb5", "時計確認/設定")
            Press("設定変更")
            WaitFor("the hour", Function() cTest.txt1.Text = "設定(時間)：")
            Key("23")
            WaitFor("23", Function() cTest.txt2.Text = "23")
            Press("クリア")
            Key("1")
            ' クリア removes only the last digit typed: 23 becomes 2, and typing 1 gives 21.
            WaitFor("21", Function() cTest.txt2.Text = "21")
            Press("登録")
            Press("表示")
            WaitFor("the clock as set", Function() cTest.txt2.Text = "21:30:00 W3")
        End Using
    End Sub

    <Fact>
    Public Sub ClearOnTheZkipBoardClearsTheDetectedStretch()
        Using b As New BoardRun("zkip")
            OpenFunction(b, "rb2", "rb5", "ロープ伸び検出解除")
            Press("検出確認")
            Assert.Equal("ロープ伸び状態が検出されました。: ロープ伸び状態が検出されました。" & vbCrLf & "解除を行います。", Answer())
            Assert.Equal("ロープ伸び状態は解除されました。: ロープ伸び状態は解除されました。", Answer())
            ' The 2 s pause gives time for any further box to appear; the next check expects none
            ' to be open.
            Thread.Sleep(2000)
            Assert.Equal("", UI(Function() String.Join(",", OpenBoxes().Select(Function(f) f.Text))))
        End Using
    End Sub

    <Fact>
    Public Sub ClearOnTheZkipBoardWithNothingDetected()
        Using b As New BoardRun("zkip-fail")
            OpenFunction(b, "rb2", "rb5", "ロープ伸び検出解除")
            Press("検出確認")
            Assert.Equal("ロープ伸び検出はされませんでした。: ロープ伸び状態は既に解除されています。", Answer())
            ' With nothing detected, the screen offers 検出確認 again.
            WaitFor("検出確認", Function() cTest.btn1.Visible AndAlso cTest.btn1.Text = "検出確認")
        End Using
    End Sub

    <Fact>
    Public Sub ClearOnTheOcssBoard()
        Using b As New BoardRun("ocss")
            OpenFunction(b, "rb2", "rb5", "ロープ伸び検出解除")
            ' On the OCSS board, detection runs as soon as the function opens, with no 検出確認 press;
            ' 解除中 shows between the two boxes.
            Assert.StartsWith("ロープ伸び状態が検出されました。: ", Answer())
            WaitFor("解除中", Function() cTest.txt1.Text = "解除中")
            Assert.Equal("ロープ伸び状態は解除されました。: ロープ伸び状態は解除されました。", Answer())
        End Using
    End Sub

    <Fact>
    Public Sub ClearOnABoardWithoutIt()
        Using b As New BoardRun("ucmp")
            OpenFunction(b, "rb2", "rb5", "ロープ伸び検出解除")
            ' The UCMP board does not have this function, so only the box that says so appears.
            Assert.StartsWith("ロープ伸び検出解除機能が確認されませんでした。: このマシンは", Answer())
        End Using
    End Sub
End Class
