''' <summary>
''' 機能選択画面。ボタンの文字は Main.SelectTestType が設定します。
''' </summary>
Public Class SelectTest

    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1.Click, btn2.Click, btn3.Click, btn4.Click, btn5.Click
        ' Choices are made by caption text, so each Case string must equal a button caption
        ' exactly.
        Select Case CType(sender, Button).Text
            Case "UCMP関連"
                ' Group captions open no test; they replace the buttons with three sub-items and
                ' blank btn4 and btn5, which hides those two through btn_TextChanged.
                SetItems("待機ブレーキ動作テスト", "SR1,SR2コンタクタ動作時間", "UCMリレーoff時間")
            Case "コントローラ関連"
                SetItems("リミットスイッチ機能確認", "信号動作時間確認", "DBP・セーフティリレーoff時間")
            Case "ECO逆止弁異常判定", "バッファースイッチ動作確認", "油温モニター動作確認", "非常停止時の減速距離"
                '未対応の機能
            Case Else
                ' The test form picks its job class from this exact text when it becomes visible,
                ' so the name must be set before Show.
                selectedTestname = CType(sender, Button).Text
                Me.Hide()
                cTest.Show()
        End Select
    End Sub

    ''' <summary>
    ''' テキストが空のボタンは表示しません。
    ''' </summary>
    Private Sub btn_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1.TextChanged, btn2.TextChanged, btn3.TextChanged, btn4.TextChanged, btn5.TextChanged
        CType(sender, Button).Visible = (CType(sender, Button).Text <> "")
    End Sub

    ''' <summary>
    ''' Exactly three items fit a group; the last two buttons are always emptied.
    ''' </summary>
    Private Sub SetItems(ByVal txt1 As String, ByVal txt2 As String, ByVal txt3 As String)
        btn1.Text = txt1
        btn2.Text = txt2
        btn3.Text = txt3
        btn4.Text = ""
        btn5.Text = ""
    End Sub

    Private Sub SelectTest_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a user close becomes a hide, so the form can be shown again; other close reasons
        ' still close it.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
            cMain.Show()
        End If
    End Sub
End Class
