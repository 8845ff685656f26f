Imports System.Diagnostics
Imports System.IO

''' <summary>
''' The program's own start, and 接続設定 read back at the next start.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowOpensThroughTheProgramsStart()
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(here, "WELVEREN.exe") & """")
        psi.UseShellExecute = False
        psi.WorkingDirectory = here
        Dim before As Integer = MainWindows()
        Using p As Process = Process.Start(psi)
            Try
                Dim limit As DateTime = DateTime.Now.AddSeconds(30)
                Do Until MainWindows() > before
                    Assert.True(DateTime.Now < limit, "the main window did not open")
                    Assert.False(p.HasExited, "the program ended")
                    Thread.Sleep(200)
                Loop
            Finally
                p.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PortSetInSetUpIsReadBackAtTheNextStart()
        App.Start()
        Post(Sub() Form.com.PerformClick())
        WaitFor("接続設定", Function() cSetUp.Visible)
        [Do](Sub()
                 cSetUp.cb1.Text = "/tmp/welveren-port"
                 cSetUp.btn1.PerformClick()
             End Sub)
        ' the next start of the main window
        Dim port As String = UI(Function()
                                    Dim again As New Main()
                                    again.Show()
                                    Dim name As String = again.Serial1.PortName
                                    again.Dispose()
                                    cMain = Form
                                    Return name
                                End Function)
        Assert.Equal("/tmp/welveren-port", port)
    End Sub

    Private Function MainWindows() As Integer
        Dim psi As New ProcessStartInfo("xwininfo", "-root -tree")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using p As Process = Process.Start(psi)
            Return p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.None).Count(Function(l) l.Contains("""TELMERIO メンテナンスツール"""))
        End Using
    End Function
End Class
