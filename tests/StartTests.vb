Imports System.Diagnostics
Imports System.IO

''' <summary>
''' The program's own start and 終了, 接続設定 read back at the next start, ヘルプ and Key.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' StartProgram hands back the new window's id through window, but this test does not use it.
    ''' The test passes once the window opens, and is then done with the program.
    ''' </summary>
    <Fact>
    Public Sub MainWindowOpensThroughTheProgramsStart()
        Dim window As String = Nothing
        Using p As Process = StartProgram(window)
            ' Kill ends the separate mono process so it does not outlive the test. Using then only
            ' releases the Process object.
            p.Kill()
        End Using
    End Sub

    <Fact>
    Public Sub ExitEndsTheProgram()
        Dim window As String = Nothing
        Using p As Process = StartProgram(window)
            Try
                ' 終了 is the first item of the menu bar
                Process.Start("xdotool", "windowactivate --sync " & window & " mousemove --window " & window & " 33 17 click 1").WaitForExit()
                ' The program has 30 seconds to end by itself after the click.
                Assert.True(p.WaitForExit(30000), "the program did not end")
            Finally
                ' Killing a program that did not end keeps a failed assertion from leaving it
                ' running for later tests.
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub HelpShowsTheVersion()
        App.Start()
        Post(Sub() Form.ヘルプToolStripMenuItem.PerformClick())
        ' Only the fixed start is compared, so the version text after "バージョン : " can be anything.
        Assert.StartsWith("バージョン表示: ソフトウェア : WELVEREN" & vbCrLf & vbCrLf & "バージョン : ", Answer())
    End Sub

    <Fact>
    Public Sub KeyMenuWithTheKeyFileAndTheSerialNumber()
        App.Start()
        ' sn(780) makes a 781-byte file of zeros. Its last four bytes are the ASCII digits 1 to 4,
        ' which the test expects to see after "SN".
        Dim sn(780) As Byte
        sn(777) = &H31 : sn(778) = &H32 : sn(779) = &H33 : sn(780) = &H34
        File.WriteAllBytes("WELVEREN.sn", sn)
        File.WriteAllText("WELVEREN.key", "")
        Try
            ' A fresh Main reads the two files just written, as it would at the program's next
            ' start.
            Assert.True(AtNextStart(Function(again) again.key.Visible), "the Key menu is hidden")
            Dim shown As String = UI(Function()
                                         Dim k As New Key()
                                         k.Show()
                                         ' The label text is taken before btn1 is clicked.
                                         Dim text As String = k.lbl1.Text
                                         k.btn1.PerformClick()
                                         Return text
                                     End Function)
            Assert.Equal("シリアルナンバー : SN1234", shown)
        Finally
            ' Both files are deleted even on failure, so later tests start without them.
            File.Delete("WELVEREN.sn")
            File.Delete("WELVEREN.key")
        End Try
    End Sub

    <Fact>
    Public Sub PortSetInSetUpIsReadBackAtTheNextStart()
        App.Start()
        Post(Sub() Form.com.PerformClick())
        ' The form is shown through Post, so the test polls until cSetUp is visible before
        ' touching its controls.
        WaitFor("接続設定", Function() cSetUp.Visible)
        [Do](Sub()
                 cSetUp.cb1.Text = "/tmp/welveren-port"
                 cSetUp.btn1.PerformClick()
             End Sub)
        ' the next start of the main window
        Assert.Equal("/tmp/welveren-port", AtNextStart(Function(again) again.Serial1.PortName))
    End Sub

    ''' <summary>
    ''' Starts WELVEREN.exe as its users do and waits for its main window, whose id it gives back.
    ''' </summary>
    Private Function StartProgram(ByRef window As String) As Process
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        ' The path is quoted so a directory with spaces stays one argument to mono.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(here, "WELVEREN.exe") & """")
        psi.UseShellExecute = False
        ' Working directory and exe both come from the test output directory, so relative files
        ' there are the ones the program finds.
        psi.WorkingDirectory = here
        ' Windows listed before the start are excluded, so only a TELMERIO window that appears
        ' afterwards counts as the program's.
        Dim before As List(Of String) = Windows()
        Dim p As Process = Process.Start(psi)
        Dim limit As DateTime = DateTime.Now.AddSeconds(30)
        ' The list is polled every 200 ms. The wait ends early if the process exits, and fails
        ' after 30 seconds.
        Do Until Windows().Except(before).Any()
            If DateTime.Now >= limit OrElse p.HasExited Then
                ' The process is killed first because the failing Assert throws and nothing after
                ' it runs.
                If Not p.HasExited Then p.Kill()
                Assert.True(False, "the main window did not open")
            End If
            Thread.Sleep(200)
        Loop
        ' If several new windows appeared, the first id in xdotool's output is taken.
        window = Windows().Except(before).First()
        Return p
    End Function

    ''' <summary>
    ''' Main as it opens at the next start of the program; the first one stays the program's window.
    ''' </summary>
    Private Function AtNextStart(Of T)(ByVal read As Func(Of Main, T)) As T
        Return UI(Function()
                      Dim again As New Main()
                      again.Show()
                      ' The value is read before Dispose, while the second Main's controls still
                      ' exist.
                      Dim value As T = read(again)
                      again.Dispose()
                      ' cMain is set back to Form, so later code works with the first window
                      ' again.
                      cMain = Form
                      Return value
                  End Function)
    End Function

    Private Function Windows() As List(Of String)
        Dim psi As New ProcessStartInfo("xdotool", "search --name TELMERIO")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using p As Process = Process.Start(psi)
            ' xdotool prints one id per line. RemoveEmptyEntries drops the blank entry left by the
            ' final line feed.
            Return p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList()
        End Using
    End Function
End Class
