''' <summary>
''' 数字キー。押されたキーをそのまま基板へ送信します。
''' </summary>
Public Class KeyPad

    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn0.Click, btn1.Click, btn2.Click, btn3.Click, btn4.Click, btn5.Click, btn6.Click, btn7.Click, btn8.Click, btn9.Click
        ' The caption of whichever of btn0 to btn9 was clicked goes unchanged to send, with 0 as
        ' the second argument.
        cMain.send(CType(sender, Button).Text, 0)
    End Sub
End Class
