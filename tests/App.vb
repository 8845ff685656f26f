Imports System.Diagnostics
Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's main window on a UI thread of its own, the way the program shows it, and
''' lets the tests click, wait and answer the MsgBoxes the program shows.
''' </summary>
Public Module App
    Public Form As Main = Nothing
    Private Failure As Exception = Nothing

    ''' <summary>
    ''' Opens the main window once, and leaves it disconnected with the platform not yet decided,
    ''' as at a fresh start.
    ''' </summary>
    Public Sub Start()
        If Form Is Nothing Then
            Dim ready As New ManualResetEvent(False)
            Dim t As New Thread(Sub()
                                    Try
                                        Form = New Main()
                                        AddHandler Form.Shown, Sub() ready.Set()
                                        Application.Run(Form)
                                    Catch ex As Exception
                                        Failure = ex
                                        ready.Set()
                                    End Try
                                End Sub)
            t.SetApartmentState(ApartmentState.STA)
            t.IsBackground = True
            t.Start()
            Assert.True(ready.WaitOne(30000), "the main window did not open")
            Assert.True(Failure Is Nothing, "" & If(Failure Is Nothing, "", Failure.ToString()))
        End If
        ' a function and its MsgBoxes that a failed test left open
        StopTheFunction()
        [Do](Sub()
                 For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                     If f Is cTest OrElse f Is cSelectTest Then f.Close()
                     If f IsNot Form Then f.Hide()
                 Next
                 Form.Show()
                 If Form.Serial1.IsOpen Then Form.cn.PerformClick()
                 Form.Tim1.Enabled = False
                 Form.Timer2.Enabled = False
                 Form.Monitor_Timer.Enabled = False
                 Form.btn1.Enabled = False
             End Sub)
        HardPlatform = 0
        ConnectedBoard = 0
        autojudged_unittype = 0
        notgotoOCSSmenu = False
        realtime_monitor_1 = ""
        realtime_monitor_2 = ""
    End Sub

    ''' <summary>
    ''' Stops the Test window's ticks and answers the MsgBoxes left open (Cancel), until none is
    ''' left. Mono ignores Close on a window while a MsgBox of its tick is open, and the rest of
    ''' that tick runs only once the box is gone.
    ''' </summary>
    Public Sub StopTheFunction()
        [Do](Sub() cTest.Timer(False))
        Dim limit As DateTime = DateTime.Now.AddSeconds(30)
        Do While UI(Function()
                        Dim open As List(Of Form) = OpenBoxes()
                        open.ForEach(Sub(f) f.DialogResult = DialogResult.Cancel)
                        Return open.Count > 0
                    End Function) AndAlso DateTime.Now < limit
            Thread.Sleep(300)
        Loop
    End Sub

    ''' <summary>
    ''' Runs f on the UI thread. A MsgBox that it opens unasked fails the test instead of blocking it,
    ''' and so does an exception that ended the UI thread.
    ''' </summary>
    Public Function UI(Of T)(ByVal f As Func(Of T)) As T
        Assert.True(Failure Is Nothing, "the window's thread ended: " & If(Failure Is Nothing, "", Failure.ToString()))
        Dim r As IAsyncResult = Form.BeginInvoke(f)
        If Not r.AsyncWaitHandle.WaitOne(30000) Then
            Assert.True(False, "the window did not answer: " & Answer())
        End If
        Return CType(Form.EndInvoke(r), T)
    End Function

    Public Sub [Do](ByVal a As Action)
        UI(Function()
               a()
               Return True
           End Function)
    End Sub

    ''' <summary>
    ''' Clicks without waiting, for a click whose handler opens a MsgBox.
    ''' </summary>
    Public Sub Post(ByVal a As Action)
        Form.BeginInvoke(a)
    End Sub

    Public Sub WaitFor(ByVal what As String, ByVal cond As Func(Of Boolean), Optional ByVal seconds As Integer = 40)
        Dim limit As DateTime = DateTime.Now.AddSeconds(seconds)
        Do Until UI(cond)
            Assert.True(DateTime.Now < limit, "timed out waiting for " & what & " (display: " & realtime_monitor_1 & " / " & realtime_monitor_2 & "; open: " & UI(AddressOf Boxes) & ")")
            Thread.Sleep(100)
        Loop
    End Sub

    ''' <summary>
    ''' The MsgBoxes shown now.
    ''' </summary>
    Public Function OpenBoxes() As List(Of Form)
        Return Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).ToList()
    End Function

    ''' <summary>
    ''' A MsgBox's caption and text as "caption: text".
    ''' </summary>
    Private Function BoxText(ByVal box As Form) As String
        Return box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
    End Function

    ''' <summary>
    ''' The MsgBoxes open now, for a failure's message.
    ''' </summary>
    Private Function Boxes() As String
        Return String.Join(" | ", OpenBoxes().Select(AddressOf BoxText))
    End Function

    ''' <summary>
    ''' Waits for the MsgBox the program shows, closes it with the given answer and returns its
    ''' caption and text as "caption: text".
    ''' </summary>
    Public Function Answer(Optional ByVal result As DialogResult = DialogResult.OK, Optional ByVal seconds As Integer = 40) As String
        Dim box As Form = Nothing
        WaitFor("a message box", Function()
                                     box = OpenBoxes().FirstOrDefault()
                                     Return box IsNot Nothing
                                 End Function, seconds)
        Return UI(Function()
                      Dim text As String = BoxText(box)
                      box.DialogResult = result
                      Return text
                  End Function)
    End Function

    ''' <summary>
    ''' Sets the port in 接続設定 as a user does, clicks 接続 and waits for 決定.
    ''' </summary>
    Public Sub Connect(ByVal b As BoardRun)
        Post(Sub() Form.com.PerformClick())
        WaitFor("接続設定", Function() cSetUp.Visible)
        [Do](Sub()
                 cSetUp.cb1.Text = b.Port
                 cSetUp.btn1.PerformClick()
             End Sub)
        [Do](Sub() Form.cn.PerformClick())
        WaitFor("決定", Function() Form.btn1.Enabled AndAlso Form.cn.Text = "切断")
    End Sub

    ''' <summary>
    ''' Connects, chooses 機種 (rb1 or rb2) and 機能区分 (rb3 to rb5), clicks 決定, then the captions
    ''' in SelectTest, and waits for the Test window.
    ''' </summary>
    Public Sub OpenFunction(ByVal b As BoardRun, ByVal model As String, ByVal type As String, ByVal ParamArray captions As String())
        Connect(b)
        [Do](Sub()
                 CType(Form.gb2.Controls(model), RadioButton).Checked = True
                 CType(Form.gb1.Controls(type), RadioButton).Checked = True
                 Form.btn1.PerformClick()
             End Sub)
        For Each caption As String In captions
            [Do](Sub() cSelectTest.Controls.Cast(Of Button)().First(Function(btn) btn.Text = caption).PerformClick())
        Next
        WaitFor("the Test window", Function() cTest.Visible)
    End Sub

    ''' <summary>
    ''' Waits until the Test window offers the button, then clicks it. A click that opens a MsgBox
    ''' is answered by the caller.
    ''' </summary>
    Public Sub Press(ByVal caption As String, Optional ByVal seconds As Integer = 40)
        Dim btn As Button = Nothing
        WaitFor(caption, Function()
                             btn = cTest.Controls.OfType(Of Button)().FirstOrDefault(Function(x) x.Visible AndAlso x.Text = caption)
                             Return btn IsNot Nothing
                         End Function, seconds)
        Post(Sub() btn.PerformClick())
    End Sub

    Public Sub WaitText(ByVal text As String, Optional ByVal seconds As Integer = 40)
        WaitFor(text, Function() cTest.lbl1.Text.Contains(text), seconds)
    End Sub
End Module

''' <summary>
''' The board stand-in (stubs/board) for one screen file, in a process of its own.
''' </summary>
Public Class BoardRun
    Implements IDisposable

    Private Shared Count As Integer = 0
    Public ReadOnly Port As String
    Private ReadOnly Proc As Process

    Public Sub New(ByVal kind As String)
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        Port = "/tmp/welveren-test-" & Process.GetCurrentProcess().Id & "-" & Interlocked.Increment(Count)
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(here, "Board.exe") & """ " & Port & " """ & Path.Combine(here, "board", kind & ".txt") & """")
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        Proc = Process.Start(psi)
        Dim said As String = Proc.StandardOutput.ReadLine()
        If said Is Nothing Then said = Proc.StandardError.ReadToEnd()
        Assert.Contains(Port, said)
    End Sub

    ''' <summary>
    ''' Stops the board: the line stays, and nothing answers on it.
    ''' </summary>
    Public Sub Halt()
        Process.Start("kill", "-STOP " & Proc.Id).WaitForExit()
    End Sub

    ''' <summary>
    ''' 切断 first, as a user does before unplugging the board. A port that 接続 opened without an
    ''' answer is left open by the program until it is restarted; it is closed here instead.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            StopTheFunction()
            [Do](Sub()
                     If Form.cn.Text = "切断" Then
                         Form.cn.PerformClick()
                     ElseIf Form.Serial1.IsOpen Then
                         Form.Serial1.Close()
                     End If
                 End Sub)
        Finally
            Proc.Kill()
            Proc.WaitForExit()
            File.Delete(Port)
        End Try
    End Sub
End Class
