''' <summary>
''' Holds the state that the windows share: unit and board type codes, relative file paths, one
''' reference to each window, the two latest monitor text lines, selection values and stop flags.
''' Other code reads and writes these fields directly, with no locking. It also turns a key name
''' into the one-character command string that the relay test passes to cMain.send.
''' </summary>
Public Module Common

    Public unittype As Integer              '機器タイプ 'G2P or Gen2
    Public Const unittype_Gen2 = 1
    Public Const unittype_NGH = 2

    Public ConnectedBoard As Integer        '接続されている基板種別
    Public Const ConnectedBoard_OCSS = 1
    Public Const ConnectedBoard_UCMP = 2

    Public autojudged_unittype As Integer = 0 '判定をしたかどうか

    ''' <summary>
    ''' The .\ paths resolve against the current working directory, not the executable's folder, so
    ''' starting the program from another directory changes which files are used.
    ''' </summary>
    Public ReadOnly INIFILE As String = ".\COM_Port.ini"   'COMポジション情報を保持しておくファイル
    Public ReadOnly SNFILE As String = ".\WELVEREN.sn"   'シリアルナンバーを保持しておくファイル
    Public ReadOnly MASTERFILE As String = ".\WELVEREN.key"   'シリアルナンバーを解析するキーファイル
    Public ReadOnly DEBUGFILE As String = ".\WELVEREN.dbg"   'Debug用ファイルがあればデバッグモードになります

    '各画面のクラスを宣言
    Public cCountTimer As CountTimer = Nothing
    ''' <summary>
    ''' All window fields start as Nothing. UCMPRelay uses cTest and cMain without a check, so both
    ''' must be assigned before its Load or Tick runs.
    ''' </summary>
    Public cHelp As Help = Nothing
    Public cKeyPad As KeyPad = Nothing
    Public cMain As Main = Nothing
    Public cSetUp As SetUp = Nothing
    Public cTest As Test = Nothing
    Public cSelectTest As SelectTest = Nothing
    Public cUCMPRelay As UCMPRelay = Nothing

    Public DataSend_Stop As Boolean = False '送信停止中のフラグ

    Public notgotoOCSSmenu As Boolean = False

    ''' <summary>
    ''' The relay test reads these two strings on every tick and matches them with Like wildcard
    ''' patterns such as "*MCSS*".
    ''' </summary>
    Public realtime_monitor_1 As String = "" '実行中のtimer1の内容
    Public realtime_monitor_2 As String = "" '実行中のtimer2の内容
    Public selectedTestname As String = "" 'ユーザーが選択したテスト項目

    Public modelType_MainClass As Integer = 0 'Main classの種類
    Public testType_MainClass As Integer = 0 'Main class の中でも何を行うか
    Public HardPlatform As Integer = 0

    Public Enum _ARINASHI
        NON = -1
        NASHI = 0
        ARI = 1
    End Enum

    ''' <summary>
    ''' Members after None take the next integers, so ACD is 1 and MCS is 2; HardPlatform is a plain
    ''' Integer compared against them.
    ''' </summary>
    Public Enum HARD_PLTFORM
        None = 0
        ACD
        MCS
    End Enum

    Public Structure _Val
        Dim val1 As String
        Dim val2 As String
    End Structure

    ''' <summary>
    ''' Builds one character from the listed byte code. FUNC and FUNCTION give the same code. Any
    ''' name not listed leaves Cmd at 0 and returns the character with code 0.
    ''' </summary>
    Public Function ConvertStringToSvtValue(ByVal strValue As String) As String
        Dim Cmd As Byte = 0

        Select Case strValue
            Case "ENTER"
                Cmd = &HD
            Case "GOON"
                Cmd = &H3E
            Case "GOBACK"
                Cmd = &H3C
            Case "FUNC"
                Cmd = &H46
            Case "FUNCTION"
                Cmd = &H46
            Case "OFF"
                Cmd = &H61
            Case "ON"
                Cmd = &H62
            Case "UP"
                Cmd = &H63
            Case "DOWN"
                Cmd = &H64
            Case "SET"
                Cmd = &H53
            Case "CLEAR"
                Cmd = &H7F
            Case "TEST"
                Cmd = &H48
            Case "SELOUT"
                Cmd = &H66
            Case "SHIFT6"
                Cmd = &H52
            Case "DISPIN"
                Cmd = &H65
            Case "DISPSTATE"
                Cmd = &H58
            Case "ENTCALL"
                Cmd = &H59
        End Select
        Return Chr(Cmd)

    End Function

End Module
