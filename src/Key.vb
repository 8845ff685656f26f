''' <summary>
''' シリアルナンバーを表示します。
''' </summary>
Public Class Key

    Private Sub Key_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim serialInfo As New SN
        serialInfo.GetSN()
        ' GetSN is called on the same new instance before SerialNo is read, so the label is
        ' refreshed on every load.
        lbl1.Text = "シリアルナンバー : " & serialInfo.SerialNo
    End Sub

    Private Sub btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1.Click
        Me.Close()
    End Sub
End Class
