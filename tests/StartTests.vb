Imports System.Diagnostics
Imports System.IO

''' <summary>
''' The program's own start and 終了, 接続設定 read back at the next start, ヘルプ and Key.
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
    Public Sub ExitEndsTheProgram()
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(here, "WELVEREN.exe") & """")
        psi.UseShellExecute = False
        psi.WorkingDirectory = here
        Dim before As List(Of String) = Windows()
        Using p As Process = Process.Start(psi)
            Try
                Dim limit As DateTime = DateTime.Now.AddSeconds(30)
                Dim opened As List(Of String) = Windows()
                Do Until opened.Except(before).Any()
                    Assert.True(DateTime.Now < limit, "the main window did not open")
                    Thread.Sleep(200)
                    opened = Windows()
                Loop
                ' 終了 is the first item of the menu bar
                Process.Start("xdotool", "windowactivate --sync " & opened.Except(before).First() & " mousemove --window " & opened.Except(before).First() & " 33 17 click 1").WaitForExit()
                Assert.True(p.WaitForExit(30000), "the program did not end")
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub HelpShowsTheVersion()
        App.Start()
        Post(Sub() Form.ヘルプToolStripMenuItem.PerformClick())
        Assert.StartsWith("バージョン表示: ソフトウェア : WELVEREN" & vbCrLf & vbCrLf & "バージョン : ", Answer())
    End Sub

    <Fact>
    Public Sub KeyMenuWithTheKeyFileAndTheSerialNumber()
        App.Start()
        Dim sn(780) As Byte
        sn(777) = &H31 : sn(778) = &H32 : sn(779) = &H33 : sn(780) = &H34
        File.WriteAllBytes("WELVEREN.sn", sn)
        File.WriteAllText("WELVEREN.key", "")
        Try
            Dim shown As String = UI(Function()
                                         Dim again As New Main()
                                         again.Show()
                                         Dim visible As Boolean = again.key.Visible
                                         again.Dispose()
                                         cMain = Form
                                         Dim k As New Key()
                                         k.Show()
                                         Dim text As String = k.lbl1.Text
                                         k.btn1.PerformClick()
                                         Return visible & " " & text
                                     End Function)
            Assert.Equal("True シリアルナンバー : SN1234", shown)
        Finally
            File.Delete("WELVEREN.sn")
            File.Delete("WELVEREN.key")
        End Try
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

    Private Function Windows() As List(Of String)
        Dim psi As New ProcessStartInfo("xdotool", "search --name TELMERIO")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using p As Process = Process.Start(psi)
            Return p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList()
        End Using
    End Function

    Private Function MainWindows() As Integer
        Dim psi As New ProcessStartInfo("xwininfo", "-root -tree")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using p As Process = Process.Start(psi)
            Return p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.None).Count(Function(l) l.Contains("""TELMERIO メンテナンスツール"""))
        End Using
    End Function
End Class
