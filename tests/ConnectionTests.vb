''' <summary>
''' 接続 / 切断 and 決定 from the main window, against the board stand-in for each kind of board.
''' </summary>
Public Class ConnectionTests

    Public Sub New()
        App.Start()
    End Sub

    <Fact>
    Public Sub ZkipBoardIsHP2WithZkip()
        Using b As New BoardRun("zkip")
            Connect(b)
            WaitFor("ZKIP 有", Function() Form.zkipFlg = 1)
            Assert.Equal("有", UI(Function() Form.zlb.Text))
            Assert.Equal(2, HardPlatform)
            Assert.Equal("OCSS=1", realtime_monitor_1)
            Assert.Equal("MCSS=2", realtime_monitor_2)
        End Using
    End Sub

    <Fact>
    Public Sub OcssBoardIsHP2WithoutZkipAndGoesToTheOcssMenu()
        Using b As New BoardRun("ocss")
            ' M124> leads through the OCSS menu to its page 2
            Dim seen As Boolean = False
            Dim watch As New Thread(Sub()
                                        Do Until seen
                                            seen = (realtime_monitor_1 = "GROUP 2/2")
                                            Thread.Sleep(10)
                                        Loop
                                    End Sub)
            watch.IsBackground = True
            watch.Start()
            Connect(b)
            Assert.Equal(0, Form.zkipFlg)
            Assert.Equal("無", UI(Function() Form.zlb.Text))
            Assert.True(watch.Join(20000), "M124> was not sent")
        End Using
    End Sub

    <Fact>
    Public Sub GecbBoardIsHP1()
        Using b As New BoardRun("gecb")
            Connect(b)
            Assert.Equal(1, HardPlatform)
            Assert.Equal(-1, Form.zkipFlg)
            Assert.Equal("GECB=1 DRIVE=2", realtime_monitor_1)
        End Using
    End Sub

    <Fact>
    Public Sub UcmpBoardTellsTheUnitType()
        Using b As New BoardRun("ucmp")
            Connect(b)
            WaitFor("UCMP", Function() Form.zkipFlg = 0 AndAlso ConnectedBoard = ConnectedBoard_UCMP)
            Assert.Equal(2, autojudged_unittype)
        End Using
    End Sub

    <Fact>
    Public Sub DisconnectThenConnectAgain()
        Using b As New BoardRun("zkip")
            Connect(b)
            [Do](Sub() Form.cn.PerformClick())
            Assert.Equal("接続", UI(Function() Form.cn.Text))
            Assert.False(UI(Function() Form.btn1.Enabled))
            Assert.Equal(-1, Form.zkipFlg)
            [Do](Sub() Form.cn.PerformClick())
            WaitFor("決定", Function() Form.btn1.Enabled AndAlso Form.zkipFlg = 1)
        End Using
        ' a board that answers F6 with "SN" alone: the first packet after 切断 is skipped all the same
        Using b As New BoardRun("zkip-nosn")
            Connect(b)
            [Do](Sub() Form.cn.PerformClick())
            [Do](Sub() Form.cn.PerformClick())
            WaitFor("決定", Function() Form.btn1.Enabled AndAlso Form.zkipFlg = 1)
        End Using
    End Sub

    <Fact>
    Public Sub DecideOpensTheFunctionMenu()
        Using b As New BoardRun("zkip")
            Connect(b)
            [Do](Sub()
                     Form.rb1.Checked = True
                     Form.rb3.Checked = True
                     Form.btn1.PerformClick()
                 End Sub)
            Assert.True(UI(Function() cSelectTest.Visible))
            Assert.Equal({"ECO空転防止機能確認", "油圧・ECO" & vbCrLf & "リリーフバルブ動作確認", "ECO逆止弁異常判定", "VF油圧空転防止機能確認", ""},
                         UI(Function() {cSelectTest.btn1.Text, cSelectTest.btn2.Text, cSelectTest.btn3.Text, cSelectTest.btn4.Text, cSelectTest.btn5.Text}))
            ' 機種 ロープ, 操作 from the main window again
            [Do](Sub()
                     cSelectTest.Close()
                     Form.rb2.Checked = True
                     Form.rb5.Checked = True
                     Form.btn1.PerformClick()
                 End Sub)
            Assert.Equal("ロープ伸び検出解除", UI(Function() cSelectTest.btn3.Text))
            ' コントローラ関連 lists its three items, and one opens the Test window
            [Do](Sub()
                     cSelectTest.Close()
                     Form.rb3.Checked = True
                     Form.btn1.PerformClick()
                     cSelectTest.btn4.PerformClick()
                 End Sub)
            Assert.Equal({"リミットスイッチ機能確認", "信号動作時間確認", "DBP・セーフティリレーoff時間"},
                         UI(Function() {cSelectTest.btn1.Text, cSelectTest.btn2.Text, cSelectTest.btn3.Text}))
            [Do](Sub() cSelectTest.btn2.PerformClick())
            Assert.True(UI(Function() cTest.Visible AndAlso Not cSelectTest.Visible))
        End Using
    End Sub

    <Fact>
    Public Sub ErrorPaths()
        ' A port that cannot be opened
        [Do](Sub() Form.Serial1.PortName = "/tmp/welveren-no-such-port")
        Post(Sub() Form.cn.PerformClick())
        Assert.StartsWith("Error: ", Answer())
        Assert.Equal("接続", UI(Function() Form.cn.Text))

        Using b As New BoardRun("ucmp")
            ' 決定 with the port closed: the UCMP board's monitor enables it again after 切断
            Connect(b)
            [Do](Sub() Form.cn.PerformClick())
            WaitFor("決定", Function() Form.btn1.Enabled)
            Post(Sub() Form.btn1.PerformClick())
            Assert.Equal("シリアルポート接続されていません。: 接続をしてください。", Answer())

            ' A board that does not answer: 決定 before any reply, then the 10 s timeout
            b.Halt()
            [Do](Sub() Form.cn.PerformClick())
            Post(Sub() Form.btn1.PerformClick())
            Assert.StartsWith("PSIBを接続してください。: ", Answer())
            Assert.StartsWith(": 接続に失敗しました。", Answer(seconds:=20))
            ' the port stays open until the program is restarted
            Post(Sub() Form.cn.PerformClick())
            Assert.Equal("エラー: " & b.Port & "は既に接続されています。", Answer())
        End Using
    End Sub
End Class
