Imports System
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.IO

''' <summary>
''' Runs once per start: it takes the record left in the ClientParameter setting, appends it to a
''' per-user pending file, then, by the saved Mode, sends the pending lines to a TCP server or keeps
''' them. Shared fields (LogFmt, SendArray, FileExistingFlag, IP, PortNo, RegPath) must be set by
''' main before SendServer and Send read them.
''' </summary>
Module dsmAgent

    ''' <summary>
    ''' The order matters: settings are read, the record is consumed and cleared, appended to the
    ''' file, then the mode decides whether SendServer runs; each path ends the process.
    ''' </summary>
    Sub main(ByVal CmdArgs() As String)
        Dim ReadAppSetting As New System.Configuration.AppSettingsReader
        Dim i As Integer
        Dim WkString As String
        Dim WkString2() As String
        Dim WkArrayCnt As Integer
        Dim AA As Exception
        Dim BB As Exception
        Dim IniKey As String
        Dim IniParam As String
        Dim SendOK As Boolean
        Dim CC As Exception

        '二重起動の防止
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) <> 0 Then
            End
        End If

        '環境変数の設定
        ApPath = Application.StartupPath
        UserName = Environment.UserName
        MachineName = Environment.MachineName
        TargetDirectory = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\DriveSensor"
        TargetFilePath = TargetDirectory & "\logLI." & UserName
        TargetFileName = "logLI." & UserName
        CopyFilePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\DriveSensorManagement\Client\Temp_SendData_" & UserName
        ' WkPath is the per-user pending file: every run appends to it, and SendServer deletes it
        ' or rewrites it with the unsent lines.
        WkPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\DriveSensorManagement\Client\Work_SendData_" & UserName
        IniKey = "Software\DriveSensorManagement\Client"
        IniParam = "LastRegPath"
        ' RegPath is where BaseDate, BaseTime, BaseSeqNo, ErrFlag and ErrTime live; through GetReg
        ' and SetReg it becomes a separate .sreg file, so the default gives one file per user.
        RegPath = RegAccess7.GetReg(IniKey, IniParam)    '部単位のキーを取り出し
        If RegPath = "" Then
            RegPath = "Software\DriveSensorManagement\Client\" & UserName
        End If

        'タイマインターバル時間（分）を取り出し
        Intvl = 1
        ' Intvl stays 1 minute when the setting is missing or non-numeric; a value such as "1.5"
        ' passes IsNumeric but makes Integer.Parse throw, and the empty Catch keeps 1.
        Try
            Configwk = ReadAppSetting.GetValue("Intvl", GetType(String)).ToString
            If IsNumeric(Configwk) Then
                Intvl = Integer.Parse(Configwk)
            End If
        Catch AA
        End Try

        'サーバIPアドレス、ポート番号を読み出し
        IP = "127.0.0.1"    '初期値
        PortNo = 49200
        ' One Try covers both reads, so a PortNo that fails to parse keeps port 49200 while an IP
        ' already read is kept.
        Try
            IniKey = "Software\DriveSensorManagement\Client"
            IniParam = "IPAddress"
            RegWk = RegAccess7.GetReg(IniKey, IniParam)
            If RegWk <> "" Then
                IP = RegWk
            End If
            IniKey = "Software\DriveSensorManagement\Client"
            IniParam = "PortNo"
            RegWk = RegAccess7.GetReg(IniKey, IniParam)
            If RegWk <> "" Then
                PortNo = Integer.Parse(RegWk)
            End If
        Catch BB
        End Try

        'コマンド格納領域のクリア　（CmdCntにログフォーマットのフィールド数を設定）
        CmdCnt = 12
        ' The array gets indexes 0 to 12; index 0 is never used, and 1 to 12 hold the fields.
        ReDim CmdData(CmdCnt)
        For i = 1 To CmdCnt
            CmdData(i) = ""
        Next

        'レジストリよりコマンドパラメータの読出し
        IniKey = "Software\DriveSensorManagement\Client"
        IniParam = "ClientParameter"
        RegWk = RegAccess7.GetReg(IniKey, IniParam)
        ' Split of "" gives one empty element, so a missing parameter leaves all 12 fields empty;
        ' fields past the 12th are dropped.
        WkString2 = Split(RegWk, ",")
        WkArrayCnt = WkString2.Length
        If WkArrayCnt > 12 Then
            WkArrayCnt = 12
        End If
        For i = 1 To WkArrayCnt
            CmdData(i) = WkString2(i - 1)
        Next

        'レジストリよりコマンドパラメータの削除
        IniKey = "Software\DriveSensorManagement\Client"
        IniParam = "ClientParameter"
        ' Cleared right after reading, so a later run with no new parameter sees empty fields.
        RegAccess7.DeleteReg(IniKey, IniParam)

        '日時をレジストリから読み出し
        With LogFmt
            .YMD = CmdData(1)
            .HMS = CmdData(2)
            .QQ = CmdData(3)
            .L = CmdData(4)
            .XXXX = CmdData(5)
            .N9999 = CmdData(6)
            .FF = CmdData(7)
            .A = CmdData(8)
            .S88888888 = CmdData(9)
            .BB = CmdData(10)
            .UU = CmdData(11)
            .MM = CmdData(12)
        End With

        'ログ形式作成
        WkString = ""
        ' Rejoins the 12 fields with commas and no quoting, the same form SendServer parses back.
        For i = 1 To 12
            WkString = WkString & CmdData(i)
            If i = 12 Then
            Else
                WkString = WkString & ","
            End If
        Next
        WkString = WkString & vbCrLf

        '送信保留用ファイル作成(通常送信失敗時に書込む)
        FileExistingFlag = True
        ' Records whether pending lines existed before this run's append; SendServer uses it to
        ' send LogFmt directly when the file holds only this line.
        If File.Exists(WkPath) = False Then
            FileExistingFlag = False
        End If
        ' Appended in every mode, even Online; SendServer removes it after a full send.
        My.Computer.FileSystem.WriteAllText(WkPath, WkString, True)

        ' The Base values are updated unless field 4 is W, X, Y or Z.
        If (CmdData(4) <> "W") And (CmdData(4) <> "X") And (CmdData(4) <> "Y") And (CmdData(4) <> "Z") Then
            'レジストリフィールド、ベース時刻　初期設定
            RegAccess7.SetReg(RegPath, "BaseDate", LogFmt.YMD)
            RegAccess7.SetReg(RegPath, "BaseTime", LogFmt.HMS)
            RegAccess7.SetReg(RegPath, "BaseSeqNo", LogFmt.QQ)
        End If

        Errtimer = False
        ' A missing ErrFlag is initialised to "0"; any value other than "0" arms the offline timer
        ' check.
        RegWk = RegAccess7.GetReg(RegPath, "ErrFlag")
        If RegWk = "" Then
            RegWk = "0"
            RegAccess7.SetReg(RegPath, "ErrFlag", RegWk)
        ElseIf RegWk <> "0" Then
            'オフライン状態でエラータイマ設定されている時
            Errtimer = True     'タイマー監視する
        End If

        'モードの取りだし
        IniKey = "Software\DriveSensorManagement\Client"
        IniParam = "Mode"
        RegWk = RegAccess7.GetReg(IniKey, IniParam)
        ' A missing Mode defaults to "Local" and is saved, so later runs read it.
        If RegWk = "" Then
            Mode = "Local"      'デフォルトはトレイ領域に滞留
            IniKey = "Software\DriveSensorManagement\Client"
            IniParam = "Mode"
            RegAccess7.SetReg(IniKey, IniParam, Mode)
        Else
            Mode = RegWk
        End If

        '取り出したモードに応じてログを送信する
        Select Case Mode
            ' In Offline mode, sending resumes when no timer is armed or once ErrTime plus Intvl
            ' has passed: with ErrTime 10:00 and Intvl 1, a run at 10:00:40 keeps the line and a
            ' run at 10:01:30 sends.
            Case "Offline"
                '指定分時間経過後にオンライン送信(時刻&日付は切り捨て)　
                SendOK = False
                If Errtimer = False Then
                    SendOK = True           'オフライン時にタイマ監視なしの場合は送信する
                Else
                    Try
                        RegWk = RegAccess7.GetReg(RegPath, "ErrTime")
                        If RegWk <> "" Then
                            ' The parse uses the current culture, the same one ErrTime.ToString
                            ' used when the value was written; an unreadable value lands in the
                            ' Catch, which restarts the wait from now.
                            ErrTime = DateTime.Parse(RegWk)
                        Else
                            '取り出しエラー
                            ErrTime = Now
                            RegAccess7.SetReg(RegPath, "ErrTime", ErrTime.ToString)
                        End If
                    Catch CC
                        'レジストリから読出しエラー
                            ErrTime = Now
                            RegAccess7.SetReg(RegPath, "ErrTime", ErrTime.ToString)
                    End Try
                    If ErrTime.AddMinutes(Intvl) < Now Then
                        '指定分経過後
                        SendOK = True
                        Errtimer = False
                        ' ErrFlag is reset before the attempt; if sending fails again, SendServer
                        ' sets it back to "1" with a fresh ErrTime.
                        RegAccess7.SetReg(RegPath, "ErrFlag", "0")  'タイマ再設定
                    End If
                End If

                If SendOK = True Then
                    'オンライン送信
                    Mode = "Online"
                    IniKey = "Software\DriveSensorManagement\Client"
                    IniParam = "Mode"
                    RegAccess7.SetReg(IniKey, IniParam, Mode)
                    SendServer()
                End If
            Case "Online"
                'オンライン送信
                SendServer()
            ' Nothing is sent, so lines keep piling up in the pending file.
            Case "Local"
                'ローカルログ採取中
            Case Else
                ' An unknown value is replaced by Local and nothing is sent on this run.
                Mode = "Local"      '使用外のモードは、すべてローカルログ採取中とする
                IniKey = "Software\DriveSensorManagement\Client"
                IniParam = "Mode"
                RegAccess7.SetReg(IniKey, IniParam, Mode)
        End Select
        End
    End Sub

    ''' <summary>
    ''' Loads SendArray (1-based) either from LogFmt alone or from every pending line, sends the
    ''' entries in order, and at the first failure rewrites the file with the unsent ones and
    ''' switches to Offline.
    ''' </summary>
    Private Sub SendServer()
        Dim i As Integer
        Dim j As Integer
        Dim WkString() As String
        Dim CntOfField As Integer
        Dim OneField As String
        Dim AA As Exception
        Dim WkWord As String
        Dim BB As Exception
        Dim Pieces() As String

        'ログファイルの取り出し
        If FileExistingFlag = False Then
            'ログファイルがないとき現在のログを送信する
            SendArrayCnt = 1
            ' Index 0 is left unused, matching the loop from 1 to SendArrayCnt.
            ReDim SendArray(SendArrayCnt)
            SendArray(SendArrayCnt) = LogFmt
        Else
            SendArrayCnt = 0
            'ログがファイルに書き込まれている場合
            Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(WkPath)
                MyReader.TextFieldType = FileIO.FieldType.Delimited
                MyReader.SetDelimiters(",")
                MyReader.HasFieldsEnclosedInQuotes = False     '書込みと同じく引用符なしで読む

                While Not MyReader.EndOfData
                    Try
                        WkString = MyReader.ReadFields()
                        CntOfField = 0
                        ' LogWk is reset for each line; a line with fewer than 12 fields leaves
                        ' the remaining slots Nothing, and extra fields grow the array but only
                        ' slots 1 to 12 are used.
                        ReDim LogWk(12)
                        For Each OneField In WkString
                            CntOfField = CntOfField + 1
                            If CntOfField > 12 Then
                                ReDim Preserve LogWk(CntOfField)
                            End If
                            LogWk(CntOfField) = OneField
                        Next OneField
                    Catch
                    End Try
                    With LogFmt
                        .YMD = LogWk(1)
                        .HMS = LogWk(2)
                        .QQ = LogWk(3)
                        .L = LogWk(4)
                        .XXXX = LogWk(5)
                        .N9999 = LogWk(6)
                        .FF = LogWk(7)
                        .A = LogWk(8)
                        .S88888888 = LogWk(9)
                        .BB = LogWk(10)
                        .UU = LogWk(11)
                        .MM = LogWk(12)
                    End With

                    SendArrayCnt = SendArrayCnt + 1
                    ' The first ReDim drops any earlier contents; later ones keep what was
                    ' gathered.
                    If SendArrayCnt = 1 Then
                        ReDim SendArray(SendArrayCnt)
                    Else
                        ReDim Preserve SendArray(SendArrayCnt)
                    End If
                    SendArray(SendArrayCnt) = LogFmt
                End While
            End Using

        End If

        If SendArrayCnt > 0 Then
            '１行づつ送信する
            For i = 1 To SendArrayCnt
                ' Stops at the first failure; entries before i were already sent and are not
                ' written back.
                If Send(i) = False Then
                    '送信失敗（サーバに繋がらない等）の場合、アプリの終了コード
                    'ログファイルを削除し、未送信ログ全体をファイル書込みし
                    'オフラインモードに遷移
                    Try
                        File.Delete(WkPath)
                    Catch AA
                    End Try
                    'ファイル書込み(未送信があったら上書き)
                    For j = i To SendArrayCnt
                        ' 24 pieces: the 12 fields with commas between them, then CRLF, the same
                        ' line form main appends.
                        ReDim Pieces(23)
                        '今回失敗のログ出力
                        Pieces(0) = SendArray(j).YMD
                        Pieces(1) = ","
                        Pieces(2) = SendArray(j).HMS
                        Pieces(3) = ","
                        Pieces(4) = SendArray(j).QQ
                        Pieces(5) = ","
                        Pieces(6) = SendArray(j).L
                        Pieces(7) = ","
                        Pieces(8) = SendArray(j).XXXX
                        Pieces(9) = ","
                        Pieces(10) = SendArray(j).N9999
                        Pieces(11) = ","
                        Pieces(12) = SendArray(j).FF
                        Pieces(13) = ","
                        Pieces(14) = SendArray(j).A
                        Pieces(15) = ","
                        Pieces(16) = SendArray(j).S88888888
                        Pieces(17) = ","
                        Pieces(18) = SendArray(j).BB
                        Pieces(19) = ","
                        Pieces(20) = SendArray(j).UU
                        Pieces(21) = ","
                        Pieces(22) = SendArray(j).MM
                        Pieces(23) = vbCrLf
                        '残りログを書込み
                        WkWord = String.Concat(Pieces)
                        My.Computer.FileSystem.WriteAllText(WkPath, WkWord, True)
                    Next
                    'レジストリのエラーフラグをセット
                    RegAccess7.SetReg(RegPath, "ErrFlag", "1")          'オフラインタイマを設定
                    ErrTime = Now
                    RegAccess7.SetReg(RegPath, "ErrTime", ErrTime.ToString)
                    RegAccess7.SetReg("Software\DriveSensorManagement\Client", "Mode", "Offline")      'オフラインモードへ
                    Exit Sub
                End If
            Next
            ' Every entry was sent, so the pending file goes away and the next run treats its line
            ' as the only one.
            Try
                File.Delete(WkPath)
            Catch BB
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the server replies exactly "OK", and also when the entry has an empty YMD
    ''' or HMS, because then nothing is sent; SendServer then treats that entry as delivered.
    ''' </summary>
    Private Function Send(ByVal i As Integer) As Boolean
        Dim rtn As Boolean = True
        Dim SendLine As String
        Dim enc As Encoding
        Dim istrm As MemoryStream
        Dim nstrm As NetworkStream
        Dim rsl As String
        Dim bufData As Byte()
        Dim ReadSize As Integer
        Dim cbt1() As Byte
        Dim client As TcpClient
        Dim BB2 As Exception

        Try

            ' Sent without a trailing CRLF.
            SendLine = SendArray(i).YMD & "," & SendArray(i).HMS & "," & SendArray(i).QQ & "," & SendArray(i).L & "," & SendArray(i).XXXX & "," & _
                                    SendArray(i).N9999 & "," & SendArray(i).FF & "," & SendArray(i).A & "," & _
                                    SendArray(i).S88888888 & "," & SendArray(i).BB & "," & SendArray(i).UU & "," & SendArray(i).MM

            '日付、時刻が無い場合でもログを送ってきていたので、抑止
            If (SendArray(i).YMD <> "") And (SendArray(i).HMS <> "") Then
                client = New TcpClient
                ' A Read that waits longer than this throws, and the Catch turns the timeout into
                ' False.
                client.ReceiveTimeout = 30000       '30秒応答が無いサーバは送信失敗とみなす

                client.Connect(IP, PortNo)
                nstrm = client.GetStream()

                '送信のためのデータ作成
                enc = System.Text.Encoding.UTF8
                cbt1 = enc.GetBytes(SendLine)

                '送信
                nstrm.Write(cbt1, 0, cbt1.Length)
                nstrm.Flush()

                'サーバからの反応の受信
                istrm = New MemoryStream
                ' New Byte(4096) allocates 4097 bytes.
                bufData = New Byte(4096) {}
                Do
                    ' Keeps reading while more bytes are immediately available; a Read of 0 means
                    ' the server closed without replying, and Exit Try still runs the Finally.
                    ReadSize = nstrm.Read(bufData, 0, bufData.Length)
                    If ReadSize = 0 Then
                        'サーバ接続（通信認証読込み）エラー（TCP/IP)とみなす
                        rtn = False
                        Exit Try
                    Else
                        istrm.Write(bufData, 0, ReadSize)
                    End If
                Loop While (nstrm.DataAvailable = True)
                ' Decoded as UTF-8 and compared exactly, so a reply such as "OK" & vbCrLf counts
                ' as a failure.
                rsl = enc.GetString(istrm.ToArray())
                istrm.Close()

                If rsl <> "OK" Then
                    rtn = False
                End If

                nstrm.Close()
                client.Close()
            End If
        Catch BB2
            rtn = False
            '送信失敗（サーバに繋がらない等）の場合、アプリの終了コード
        Finally
            ' Covers the early exits; client stays Nothing when the entry was skipped.
            If Not (client Is Nothing) Then client.Close()
        End Try
        Return rtn
    End Function

End Module
