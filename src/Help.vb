''' <summary>
''' Hides itself on a button click and on a close request; Load saves the label's starting font size
''' in fSize for other code.
''' </summary>
Public Class Help

    Public fSize As Single

    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn.Click
        Me.Hide()
    End Sub

    Private Sub Help_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fSize = lbl1.Font.Size
    End Sub

    Private Sub Help_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Hide()
    End Sub
End Class
