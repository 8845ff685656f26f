''' <summary>
''' Counts down once per Timer1 tick and shows the remaining time. At zero it stops the timer,
''' reports cMain.TimerCount seconds in a message box and closes. Closing puts the next-step text
''' and button on cTest.
''' </summary>
Public Class CountTimer

    Dim count As Double = 200 '200*0.1sec ->20sec

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If count <= 0 Then
            Timer1.Enabled = False
            If MsgBox(CStr(cMain.TimerCount) + "秒 経過しました。") = vbOK Then
                Me.Close()
            End If
        Else
            count -= 1
            ' For example, a count of 155 shows "15.50s".
            lbl1.Text = Format(count / 10, "00.00") + "s"
        End If
    End Sub

    Private Sub CountTimer_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Timer1.Enabled = True
    End Sub

    Private Sub CountTimer_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        cTest.B1("次へ")
        cTest.L1("空転防止機能が動作したことを確認します。" & vbCrLf & "「次へ」を押してください。")
    End Sub

    Public Sub TimerReset()
        ' Converts seconds to ticks, so TimerCount 30 gives 300. Without this call the count
        ' starts at 200.
        count = cMain.TimerCount * 10
    End Sub

    Private Sub CountTimer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
