''' <summary>
''' 接続設定画面。選択または入力したポート名を COM_Port.ini に保存します。
''' </summary>
Public Class SetUp

    Private Sub SetUp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cb1.Items.Clear()
        cb1.Items.AddRange(System.IO.Ports.SerialPort.GetPortNames())
        ' Text is set rather than a list item, so the current name shows even if no detected port
        ' has it.
        cb1.Text = cMain.Serial1.PortName
    End Sub

    Private Sub btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1.Click
        ' The typed text is taken as well as a listed name, and PortName is set before WriteINI so
        ' the new value is saved.
        cMain.Serial1.PortName = cb1.Text
        cMain.WriteINI()
        Me.Close()
    End Sub

    Private Sub btn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn2.Click
        ' Cancel closes without touching Serial1.
        Me.Close()
    End Sub
End Class
