''' <summary>
''' Stand-in for the elevator controller board (stubs/, not part of the tool). It opens a
''' pseudo-terminal, links its name at the path given on the command line, and answers the tool's
''' keys from a screen file for one kind of board (see zkip.txt and the others beside this file).
'''
''' Screen file: "screen NAME" starts a screen (the first one is the top screen, where "M" always
''' leads), "line TEXT" gives its lines 1 and 2, "key K NAME" the screen a key leads to (K is one
''' character, or CR, DEL, SP), "after N NAME" the screen shown N seconds later, and "value V" makes
''' it a value screen: typed digits build the new value {n}, DEL takes one back, CR stores it as
''' {o}. {s} shows the seconds left before "after". {NAME} shows the stored value of screen NAME.
''' A value screen is drawn over the last one without clearing it, and its line 2 leaves column 16
''' alone, as the controller's setting screens do.
''' A key a screen does not list leaves that screen showing, and is answered by drawing it again.
''' "include FILE" reads another screen file first, so a file can change a few of its screens.
''' "serial NNNN" is the number the board answers, as "SNNNNN", to the tool's F6 on connecting.
''' </summary>
Module Board

    Private Class Screen
        Public Name As String
        Public Lines As New List(Of String)
        Public Keys As New Dictionary(Of String, String)
        Public AfterSec As Integer = -1
        Public AfterName As String = ""
        Public Value As String = Nothing
        Public Width As Integer = 0
    End Class

    Private Declare Function posix_openpt Lib "libc" (ByVal flags As Integer) As Integer
    Private Declare Function grantpt Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function unlockpt Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function ptsname Lib "libc" (ByVal fd As Integer) As IntPtr
    Private Declare Function open Lib "libc" (ByVal path As String, ByVal flags As Integer) As Integer
    Private Declare Function read Lib "libc" (ByVal fd As Integer, ByVal buf As Byte(), ByVal count As IntPtr) As IntPtr
    Private Declare Function write Lib "libc" (ByVal fd As Integer, ByVal buf As Byte(), ByVal count As IntPtr) As IntPtr
    Private Declare Function tcgetattr Lib "libc" (ByVal fd As Integer, ByVal termios As Byte()) As Integer
    Private Declare Sub cfmakeraw Lib "libc" (ByVal termios As Byte())
    Private Declare Function tcsetattr Lib "libc" (ByVal fd As Integer, ByVal act As Integer, ByVal termios As Byte()) As Integer
    Private Declare Function symlink Lib "libc" (ByVal target As String, ByVal path As String) As Integer
    Private Declare Function unlink Lib "libc" (ByVal path As String) As Integer

    Private Const O_RDWR As Integer = 2
    Private Const O_NOCTTY As Integer = &H100

    Private Screens As New Dictionary(Of String, Screen)
    Private TopName As String = ""
    Private Serial As String = ""
    Private Current As Screen
    Private Typed As String = ""
    Private ShownAt As DateTime
    Private Master As Integer
    Private ReadOnly Lock As New Object

    Function Main(ByVal args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: Board.exe LINK-PATH SCREEN-FILE")
            Return 2
        End If
        Load(args(1))

        Master = posix_openpt(O_RDWR Or O_NOCTTY)
        If Master < 0 OrElse grantpt(Master) <> 0 OrElse unlockpt(Master) <> 0 Then
            Console.Error.WriteLine("no pseudo-terminal")
            Return 1
        End If
        Dim slaveName As String = Runtime.InteropServices.Marshal.PtrToStringAnsi(ptsname(Master))
        ' The slave stays open here too, so reading the master never ends while the tool is away.
        Dim slave As Integer = open(slaveName, O_RDWR Or O_NOCTTY)
        Dim tio(255) As Byte
        tcgetattr(slave, tio)
        cfmakeraw(tio)
        tcsetattr(slave, 0, tio)
        unlink(args(0))
        symlink(slaveName, args(0))
        Console.WriteLine(args(0) & " -> " & slaveName)

        Current = Screens(TopName)
        ShownAt = DateTime.Now
        Dim timer As New Threading.Thread(AddressOf Clock)
        timer.IsBackground = True
        timer.Start()

        Dim buf(255) As Byte
        Do
            Dim n As Integer = read(Master, buf, New IntPtr(buf.Length)).ToInt32()
            If n <= 0 Then
                Threading.Thread.Sleep(100)
                Continue Do
            End If
            For i As Integer = 0 To n - 1
                SyncLock Lock
                    KeyIn(buf(i))
                End SyncLock
            Next
        Loop
    End Function

    Private Sub Load(ByVal path As String)
        Dim s As Screen = Nothing
        For Each raw As String In IO.File.ReadAllLines(path)
            Dim line As String = raw.TrimEnd()
            If line.Trim() = "" OrElse line.TrimStart().StartsWith("#") Then Continue For
            line = line.TrimStart()
            Dim word As String = line.Split(" "c)(0)
            Dim rest As String = If(line.Length > word.Length, line.Substring(word.Length + 1), "")
            Dim parts As String() = rest.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Select Case word
                Case "include"
                    Load(IO.Path.Combine(IO.Path.GetDirectoryName(path), parts(0)))
                Case "serial"
                    Serial = parts(0)
                Case "screen"
                    s = New Screen With {.Name = rest.Trim()}
                    Screens(s.Name) = s
                    If TopName = "" Then TopName = s.Name
                Case "line"
                    s.Lines.Add(rest)
                Case "key"
                    s.Keys(parts(0)) = parts(1)
                Case "after"
                    s.AfterSec = CInt(parts(0))
                    s.AfterName = parts(1)
                Case "value"
                    s.Value = parts(0)
                    s.Width = parts(0).Length
                Case Else
                    Throw New Exception(path & ": " & raw)
            End Select
        Next
    End Sub

    Private Sub KeyIn(ByVal b As Byte)
        If b = &HF6 Then
            Send("SN" & Serial)
            Exit Sub
        End If
        Dim k As String
        Select Case b
            Case 13 : k = "CR"
            Case 127 : k = "DEL"
            Case 32 : k = "SP"
            Case Else : k = Chr(b)
        End Select
        If k = "M" Then
            Show(TopName)
        ElseIf Current.Keys.ContainsKey(k) Then
            Show(Current.Keys(k))
        ElseIf Current.Value IsNot Nothing AndAlso (Char.IsDigit(k, 0) OrElse k = "DEL" OrElse k = "CR") Then
            If k = "CR" Then
                If Typed <> "" Then Current.Value = Typed.PadLeft(Current.Width, "0"c).Substring(0, Current.Width)
                Typed = ""
            ElseIf k = "DEL" Then
                If Typed <> "" Then Typed = Typed.Substring(0, Typed.Length - 1)
            Else
                Typed = Right(Typed & k, Current.Width)
            End If
            Draw()
        Else
            Draw()
        End If
    End Sub

    Private Sub Show(ByVal name As String)
        If Not Screens.ContainsKey(name) Then Throw New Exception("no screen " & name)
        Current = Screens(name)
        Typed = ""
        ShownAt = DateTime.Now
        Draw()
    End Sub

    Private Function Fill(ByVal text As String) As String
        For Each s As Screen In Screens.Values
            If s.Value IsNot Nothing Then text = text.Replace("{" & s.Name & "}", s.Value)
        Next
        If Current.Value IsNot Nothing Then
            text = text.Replace("{o}", Current.Value)
            text = text.Replace("{n}", If(Typed = "", Current.Value, Typed.PadLeft(Current.Width, "0"c)))
        End If
        Dim left As Integer = Math.Max(0, Current.AfterSec - CInt(Math.Floor((DateTime.Now - ShownAt).TotalSeconds)))
        Return text.Replace("{s}", left.ToString())
    End Function

    Private Sub Draw()
        Dim inPlace As Boolean = Current.Value IsNot Nothing
        Dim out As String = If(inPlace, "", Chr(27) & "[2J") & Chr(27) & "[1;1H"
        Dim line1 As String = If(Current.Lines.Count > 0, Fill(Current.Lines(0)), "")
        Dim line2 As String = If(Current.Lines.Count > 1, Fill(Current.Lines(1)), "")
        out &= If(inPlace, line1.PadRight(16), line1) & Chr(27) & "[2;1H" & If(inPlace, line2.PadRight(15), line2)
        Send(out)
    End Sub

    Private Sub Send(ByVal out As String)
        Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(out)
        write(Master, bytes, New IntPtr(bytes.Length))
    End Sub

    ''' <summary>
    ''' Timed changes, and the countdown of a screen that shows {s}.
    ''' </summary>
    Private Sub Clock()
        Do
            Threading.Thread.Sleep(1000)
            SyncLock Lock
                If Current.AfterSec >= 0 AndAlso (DateTime.Now - ShownAt).TotalSeconds >= Current.AfterSec Then
                    Show(Current.AfterName)
                ElseIf Current.Lines.Exists(Function(l) l.Contains("{s}")) Then
                    Draw()
                End If
            End SyncLock
        Loop
    End Sub

End Module
