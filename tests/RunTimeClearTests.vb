''' <summary>
''' 運行データ表示 (機能区分 表示) on the ZKIP, OCSS and GECB boards, and on a board without the
''' counter.
''' </summary>
Public Class RunTimeClearTests

    Public Sub New()
        App.Start()
    End Sub

    <Fact>
    Public Sub RunOnTheZkipBoardShowsAndClearsTheCounts()
        Using b As New BoardRun("zkip")
            OpenFunction(b, "rb1", "rb4", "運行データ表示")
            Press("次へ")
            WaitFor("ﾉｰﾏﾙ走行回数", Function() cTest.txt1.Text = "ﾉｰﾏﾙ走行回数:" AndAlso cTest.txt2.Text = "0012345")
            Press("次へ")
            WaitFor("ﾘﾚﾍﾞﾙ走行回数", Function() cTest.txt1.Text = "ﾘﾚﾍﾞﾙ走行回数:" AndAlso cTest.txt2.Text = "0000321")
            Press("前へ")
            WaitFor("ﾉｰﾏﾙ走行回数", Function() cTest.txt1.Text = "ﾉｰﾏﾙ走行回数:")
            Press("クリア")
            Assert.StartsWith("WELVEREN: ノーマル走行回数、および", Answer(DialogResult.Yes))
            WaitFor("0", Function() cTest.txt2.Text = "0000000")
        End Using
    End Sub

    <Fact>
    Public Sub RunOnTheOcssBoard()
        Using b As New BoardRun("ocss")
            OpenFunction(b, "rb2", "rb4", "運行データ表示")
            Press("稼動状況表示")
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
            WaitText("運行データ表示には対応していません")
        End Using
    End Sub
End Class
