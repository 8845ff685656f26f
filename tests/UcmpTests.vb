''' <summary>
''' UCMP関連 (機種 ロープ, MRLE, リニア; 確認): 待機ブレーキ動作テスト, SR1,SR2コンタクタ動作時間 and
''' UCMリレーoff時間.
''' </summary>
Public Class UcmpTests

    Public Sub New()
        ' xUnit makes a new instance for each test, so every test runs App.Start first.
        App.Start()
    End Sub

    <Fact>
    Public Sub RopeBrakeTestOnTheUcmpBoard()
        ' The string chooses the board's scenario. Using disposes the run at the end, even when an
        ' assertion fails.
        Using b As New BoardRun("ucmp")
            OpenFunction(b, "rb2", "rb3", "UCMP関連", "待機ブレーキ動作テスト")
            WaitText("待機ブレーキの動作テストを行う機能です。")
            Press("次へ")
            ' The first 次へ leads to the remaining-time screen. The test waits for it before going
            ' on.
            WaitText("制止するまでの残り時間 : remain 1")
            Press("次へ")
            Press("テスト実施")
            ' WaitFor polls until the label shows the success text, since the result comes from
            ' the board later.
            WaitFor("the result", Function() cTest.lbl2.Text = "テストは成功しました。")
        End Using
    End Sub

    <Fact>
    Public Sub RopeBrakeTestWithoutOk()
        ' The "-fail" scenario of the same board makes the same steps end in failure.
        Using b As New BoardRun("ucmp-fail")
            OpenFunction(b, "rb2", "rb3", "UCMP関連", "待機ブレーキ動作テスト")
            Press("次へ")
            Press("次へ")
            Press("テスト実施")
            WaitFor("the result", Function() cTest.lbl2.Text = "テストは失敗しました。")
        End Using
    End Sub

    <Fact>
    Public Sub RopeBrakeTestOnABoardWithoutUcmpss()
        Using b As New BoardRun("zkip")
            OpenFunction(b, "rb2", "rb3", "UCMP関連", "待機ブレーキ動作テスト")
            ' On the zkip scenario the function stops at this message and no button is pressed.
            WaitText("UCMPBと通信していません。")
        End Using
    End Sub

    <Fact>
    Public Sub SrTimesOnTheUcmpBoard()
        Using b As New BoardRun("ucmp")
            OpenFunction(b, "rb2", "rb3", "UCMP関連", "SR1,SR2コンタクタ動作時間")
            WaitText("SR1,SR2コンタクタの動作時間の測定を行う機能です。")
            Press("次へ")
            Press("実行")
            ' Both fields must hold their texts at the same poll, which shows the test is running
            ' with time counting down.
            WaitFor("the time left", Function() cTest.txt1.Text = "テスト中" AndAlso cTest.txt2.Text.StartsWith("残り時間　"))
            WaitText("SR1　OFF時間　0123 [ms]" & vbNewLine & "SR2　OFF時間　0131 [ms]")
        End Using
    End Sub

    <Fact>
    Public Sub SrTimesWithoutInspection()
        Using b As New BoardRun("ucmp-fail")
            OpenFunction(b, "rb2", "rb3", "UCMP関連", "SR1,SR2コンタクタ動作時間")
            Press("次へ")
            WaitText("インスペクションスイッチをONにして下さい。")
            ' the switch is turned on: the board shows RESPONSE TEST
            Press("実行")
            WaitText("SR1　OFF時間　0123 [ms]")
        End Using
    End Sub

    <Fact>
    Public Sub UcmRelayOnTheOcssBoard()
        Using b As New BoardRun("ocss")
            OpenFunction(b, "rb2", "rb3", "UCMP関連", "UCMリレーoff時間")
            Press("表示")
            ' The three latest times appear as lines joined by CR LF.
            WaitText("最新　：0045ms" & vbCrLf & "前回　：0047ms" & vbCrLf & "前々回：0051ms")
            Press("UCMリレーテスト")
            ' After the relay test runs, the newest time changes from 0045 to 0039.
            WaitText("最新　：0039ms")
        End Using
    End Sub

    <Fact>
    Public Sub UcmRelayOnTheZkipBoard()
        Using b As New BoardRun("zkip")
            OpenFunction(b, "rb2", "rb3", "UCMP関連", "UCMリレーoff時間")
            Press("表示")
            WaitText("最新　：0045ms")
        End Using
    End Sub

    <Fact>
    Public Sub UcmRelayTestThatCannotRun()
        Using b As New BoardRun("ocss-fail")
            OpenFunction(b, "rb2", "rb3", "UCMP関連", "UCMリレーoff時間")
            Press("表示")
            Press("UCMリレーテスト")
            WaitText("UCMリレーテストが実行できません。")
            ' 前へ goes back, and the display again shows the stored latest time.
            Press("前へ")
            WaitText("最新　：0045ms")
        End Using
    End Sub

    <Fact>
    Public Sub UcmRelayOnTheUcmpBoardTimesOut()
        Using b As New BoardRun("ucmp")
            OpenFunction(b, "rb2", "rb3", "UCMP関連", "UCMリレーoff時間")
            ' On the ucmp scenario no button is pressed. The function reports a timeout by itself.
            WaitText("タイムアウトを検出しました。")
        End Using
    End Sub
End Class
