' Starts a single per-user watcher that replays new entries from a DriveSensor log into
' dsmAgent.exe and then hands control to frmWatcher. main sets the shared module flags and
' registry defaults and builds the log paths, then starts dsmStab.exe and replays what was logged
' since the last run before showing the form. FileContentsCheck and InspectLog hand each record
' over in the same way: they write it to the ClientParameter registry value and run dsmAgent.exe,
' waiting for it to exit. GetBaseTime supplies the date/time/sequence watermark that decides which
' log lines count as new.
Imports Accessor
Imports System.IO
Imports System.Configuration
Module dsmWatcher

    Sub main()
        ' GetProcessesByName includes this process, so UBound is 0 only when it is the sole
        ' instance; with two or more copies running, UBound is non-zero and the new copy ends at
        ' once.
        Dim ActSetting As New System.Configuration.AppSettingsReader
        '多重起動チェック、既に起動済みなら終了。
        If UBound(Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) Then
            End
        End If
        '* フラグを定義する
        WatchFlag = False                                   ' LOGファイル監視フラグ
        ' LoFlag is set only in FileContentsCheck, by an "LO" record read while WatchFlag is on,
        ' and nothing in this module clears it. While it is set, FileContentsCheck starts no
        ' further agent runs.
        LoFlag = False                                      ' LOG退避・終了可能フラグ
        '
        DSEndFlag = False                                   ' DriveSensor終了_Login用
        DSLoopCnt = 0                                       ' DriveSensor終了待ちループ回数チェック用_Login
        DSSEndFlag = False                                  ' DriveSensor終了_Logoff用
        DSSLoopCnt = 0                                      ' DriveSensor終了待ちループ回数チェック用_Logoff
        '
        EndFlag = False                                     ' Watcher終了フラグ
        ProceedFlag = False                                 ' 作業中(インスタンス起動時、メイン監視、LOG内容確認中、
        '                                                       LOG検知時の内容チェック中、インスタンスデータ確認中）
        WkFlag = False                                      ' 各種作業用
        SendErrFlag = False                                 ' 送信エラーフラグ
        '
        ApPath = Application.StartupPath                    ' アプリケーション起動パスの記憶
        '
        '　エンドリクエストのレジストリが欠落していた場合はエンドリクエスト情報を
        '新規に生成する
        '
        RegWk = GetReg("Software\DriveSensorManagement\Client", "EndRequest")
        ' Only "1" counts as a stop request in FileContentsCheck and InspectLog, so seeding "0"
        ' lets both of them run.
        If RegWk = "" Then
            RegWk = "0"
            SetReg("Software\DriveSensorManagement\Client", "EndRequest", RegWk)
        End If
        '
        '　起動時の初期設定を行う
        '
        UserName = Environment.UserName                                                 ' ログオン者領域
        MachineName = Environment.MachineName                                           ' マシン名
        '
        WatcherData.TargetDirectoryX = _
            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\DriveSensor"
        ' The file name carries the logon user, so each user has a separate log and a separate
        ' working copy, even though the folder is shared.
        WatcherData.TargetFilePathX = _
            WatcherData.TargetDirectoryX & "\" & "logLI." & UserName                    ' 監視対象ファイルパス+ログオン者部
        WatcherData.TargetFileNameX = _
            "logLI." & UserName                                                         ' 監視対象ファイル名+ログオン者部
        WatcherData.CopyFilePathX = _
            Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & _
            "\DriveSensorManagement\Client\Temp_SendData_" & UserName                   ' 監視対象ファイルコピー先+ログオン者部
        ' Only the major version number is kept. A value of 6 or higher turns on the VirtualStore
        ' log set below.
        WatcherData.OSVersion = _
            System.Environment.OSVersion.Version.Major
        '
        WatcherData.TargetDirectoryV = ""
        ' The V set stays blank unless the major version is at least 6, and it is read only under
        ' that same test.
        WatcherData.TargetFilePathV = ""
        WatcherData.TargetFileNameV = ""
        WatcherData.CopyFilePathV = ""
        '
        If WatcherData.OSVersion >= 6 Then
            WatcherData.TargetDirectoryV = _
                "C:\Users\" & UserName & "\AppData\Local\VirtualStore\ProgramData\DriveSensor"
            WatcherData.TargetFilePathV = _
                WatcherData.TargetDirectoryV & "\" & "logLI." & UserName                ' 監視対象ファイルパス+ログオン者部
            WatcherData.TargetFileNameV = _
                "logLI." & UserName                                                     ' 監視対象ファイル名+ログオン者部
            WatcherData.CopyFilePathV = _
                Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & _
                "\DriveSensorManagement\Client\Temp_SendDataV_" & UserName              ' 監視対象ファイルコピー先+ログオン者部
        End If
        '
        RegPath = "Software\DriveSensorManagement\Client\" & UserName                  ' SensorData格納先レジストリキーパス
        ' RegPathV is the same key as RegPath; the V watermark values get a "V" suffix in their
        ' names, while GetBaseTime always reads the unsuffixed names through RegPath.
        RegPathV = "Software\DriveSensorManagement\Client\" & UserName                 ' SensorDataV格納先レジストリキーパス
        '
        '　順序管理用のレジストリ初期設定
        '
        RegWk = GetReg(RegPath, "BaseDate")
        ' A missing BaseDate means a first run, so the watermark is set to the current moment.
        ' Only later log lines will then count as new.
        If RegWk = "" Then
            BaseNow = Now
            BaseDate = (BaseNow.Year - 2000) * 10000 + BaseNow.Month * 100 + BaseNow.Day
            ' Each time part is packed as digits, for example hour 9, minute 5, second 7 give
            ' 90507. Format then pads it to "090507" so that it parses back to the same number.
            BaseTime = BaseNow.Hour * 10000 + BaseNow.Minute * 100 + BaseNow.Second
            BaseSeqNo = 0
            RegWk = Format(BaseDate, "000000")
            SetReg(RegPath, "BaseDate", RegWk)
            SetReg(RegPathV, "BaseDateV", RegWk)
            RegWk = Format(BaseTime, "000000")
            SetReg(RegPath, "BaseTime", RegWk)
            SetReg(RegPathV, "BaseTimeV", RegWk)
            RegWk = Format(BaseSeqNo, "00")
            SetReg(RegPath, "BaseSeqNo", RegWk)
            SetReg(RegPathV, "BaseSeqNoV", RegWk)
        End If
        '
        '　終了監視間隔と監視ループ回数を取得する
        '
        EndIntvl = 3
        ' These are the defaults (3 × 10 = 30). If reading or parsing EndIntvl fails, KickLoop is
        ' never read and keeps its default.
        KickLoop = 10
        Try
            Configwk = ActSetting.GetValue("EndIntvl", Type.GetType("System.String")).ToString
            EndIntvl = Integer.Parse(Configwk)
            Configwk = ActSetting.GetValue("KickLoop", Type.GetType("System.String")).ToString
            KickLoop = Integer.Parse(Configwk)
        Catch ex As Exception
        End Try
        ' The product must lie between 15 and 60, or both values revert to the defaults. For
        ' example, EndIntvl 5 with KickLoop 20 gives 100, which is rejected.
        Dim IntTestWk As Integer = EndIntvl * KickLoop
        If IntTestWk < 15 Or IntTestWk > 60 Then
            EndIntvl = 3
            KickLoop = 10
        End If
        '
        '　クライアント・スタブプロセス起動前チェック
        '
        '　DriveSensor.exeの存在判定が必要
        '
        DriveSensorPath = "C:\Program Files\DriveSensor\DriveSensor.exe"
        Try
            RegWk = GetReg("Software\DriveSensorManagement\Client", "DriveSensorPath")
            If RegWk <> "" Then
                DriveSensorPath = RegWk
            End If
        Catch ex As Exception
        End Try
        '
        DRExistFlag = True
        ' The configured path is accepted only if its last 15 characters are exactly
        ' "DriveSensor.exe" and the file exists.
        If Mid(DriveSensorPath, DriveSensorPath.Length - "DriveSensor.exe".Length + 1) <> "DriveSensor.exe" Then
            DRExistFlag = False
        End If
        If Not System.IO.File.Exists(DriveSensorPath) Then
            DRExistFlag = False
        End If
        ' When DriveSensor.exe is absent, a "W" record with code "W1" and zeroed counters is sent
        ' through InspectLog, so the agent learns about it.
        If Not DRExistFlag Then
            WkNow = Now()
            LogFmt.YMD = Format(WkNow.Year - 2000, "00") & Format(WkNow.Month, "00") & Format(WkNow.Day, "00")
            LogFmt.HMS = Format(WkNow.Hour, "00") & Format(WkNow.Minute, "00") & Format(WkNow.Second, "00")
            LogFmt.QQ = "00"
            LogFmt.L = "W"
            LogFmt.XXXX = "0000"
            LogFmt.N9999 = "0000"
            LogFmt.FF = "W1"
            LogFmt.A = ""
            LogFmt.S88888888 = "00000000"
            LogFmt.BB = ""
            LogFmt.UU = UserName
            LogFmt.MM = MachineName
            InspectLog(LogFmt)
        End If
        '
        StabPath = ApPath & "\dsmStab.exe"
        ' Passing True starts dsmStab.exe only when no process with that name is running.
        ProcessFork(True, StabPath, "dsmStab.exe")
        '
        '　強制終了要求のチェック
        '
        '　　前回の終了状況確認(前回開始～今回開始間の情報)を行う
        '　　前回停止時期より後でないと正式に記録されない。
        '　　また、WatcherData.OSVersion = 6以上の場合 C:\Users\<LogonUser>\AppData\Local\を含む
        '　　Virtualの結果データも比較を行う
        '
        Urgency = ""
        UrgencyV = ""
        Try
            Urgency = GetReg("Software\DriveSensorManagement\Client", "Urgency")
            UrgencyV = Urgency
        Catch ex As Exception
        End Try
        ' Any value other than "Urgency" means a normal start. The code waits 60 seconds so
        ' DriveSensor has time to write its log before the replay. For an urgent start, the flag
        ' is simply cleared instead.
        If Urgency <> "Urgency" Then
            '
            '　非緊急終了の場合は、起動後６０秒をめどにDriveSensor.exeのログが
            '　出力されていることを期待し、ファイル監視を開始するスタイルとする。
            '
            Threading.Thread.Sleep(60000)                       ' 60秒後
            '
            '　前回のLOG終了場所を確認し、LOGとレジストリ結果データを合わせる
            '
            TargetFilePath = WatcherData.TargetFilePathX
            TargetFileName = WatcherData.TargetFileNameX
            CopyFilePath = WatcherData.CopyFilePathX
            TargetDirectory = WatcherData.TargetDirectoryX
            '
            LastLogoffTarget = GetReg("Software\DriveSensorManagement\Client", "LastLogoffTarget")
            ' If the previous session left a different log file, that file is replayed first
            ' against the registry key stored for it.
            If LastLogoffTarget <> "" Then
                If TargetFilePath <> LastLogoffTarget Then
                    LastRegPath = GetReg("Software\DriveSensorManagement\Client", "LastRegPath")
                    If LastRegPath <> "" Then
                        ' FileContentsCheck and GetBaseTime read the module-wide RegPath and
                        ' TargetFilePath, so those are swapped in for the old file and restored
                        ' afterwards.
                        TempRegPath = RegPath
                        TempTargetFilePath = TargetFilePath
                        RegPath = LastRegPath
                        TargetFilePath = LastLogoffTarget
                        If System.IO.File.Exists(TargetFilePath) Then
                            FileContentsCheck()
                        End If
                        RegPath = TempRegPath
                        TargetFilePath = TempTargetFilePath
                    End If
                End If
            End If
            '
            If System.IO.File.Exists(TargetFilePath) Then
                FileContentsCheck()
            End If
        Else
            SetReg("Software\DriveSensorManagement\Client", "Urgency", "")
        End If
        '
        '　LastLogoffTarget（前回ログオフ時のファイル）をSoftware\DriveSensorManagement\Client
        '　にセットし、Regパスの情報もSoftware\DriveSensorManagement\Clientに最後に対応したレジ
        '　ストリを代入しておく。
        '
        SetReg("Software\DriveSensorManagement\Client", "LastLogoffTarget", TargetFilePath)
        ' These values record the current file and key, so the next start can find this session's
        ' log when the user or the path has changed.
        SetReg("Software\DriveSensorManagement\Client", "LastRegPath", RegPath)

        '　Vista以降対応　ログインユーザーのC:\Users以下(VirtualStore)のログも確認する

        '
        If WatcherData.OSVersion >= 6 Then
            ' The VirtualStore copy goes through the same steps. FileContentsCheck still reads the
            ' watermark through RegPath, which holds the same key as RegPathV.
            If UrgencyV <> "Urgency" Then
                TargetFilePath = WatcherData.TargetFilePathV
                TargetFileName = WatcherData.TargetFileNameV
                CopyFilePath = WatcherData.CopyFilePathV
                TargetDirectory = WatcherData.TargetDirectoryV
                '
                LastLogoffTarget = GetReg("Software\DriveSensorManagement\Client", "LastLogoffTargetV")
                If LastLogoffTarget <> "" Then
                    If TargetFilePath <> LastLogoffTarget Then
                        LastRegPath = GetReg("Software\DriveSensorManagement\Client", "LastRegPathV")
                        If LastRegPath <> "" Then
                            TempRegPath = RegPath
                            TempTargetFilePath = TargetFilePath
                            RegPath = LastRegPath
                            TargetFilePath = LastLogoffTarget
                            If System.IO.File.Exists(TargetFilePath) Then
                                FileContentsCheck()
                            End If
                            RegPath = TempRegPath
                            TargetFilePath = TempTargetFilePath
                        End If
                    End If
                End If
                '
                If System.IO.File.Exists(TargetFilePath) Then
                    FileContentsCheck()
                End If
            End If
            ' These are stored even after an urgent start. In that case TargetFilePath holds
            ' whatever value it had before, because the V paths were never assigned.
            SetReg("Software\DriveSensorManagement\Client", "LastLogoffTargetV", TargetFilePath)
            SetReg("Software\DriveSensorManagement\Client", "LastRegPathV", RegPathV)
        End If
        'タイマープロセスのスタートフラグをセット
        WatchFlag = True                                ' LOGファイル監視スタート
        ' WatchFlag is turned on only now, so the startup replay above still passes "LO" records
        ' to the agent instead of setting LoFlag.
        Application.Run(New frmWatcher())
        End
    End Sub
    ''' <summary>
    ''' Replays entries of TargetFilePath that are newer than the registry watermark, one agent run
    ''' per entry. It does nothing when EndFlag is set or EndRequest is "1". A line whose date, time
    ''' or sequence is not a number is passed over; any other exception ends the pass for all
    ''' remaining lines, and the exception is swallowed. The copy is closed either way.
    ''' </summary>
    Public Sub FileContentsCheck()
        ' ProceedFlag marks the module as busy for as long as the replay runs, and it is always
        ' cleared on the way out.
        ProceedFlag = True
        Dim FNo As Integer
        Dim LogItem As Integer
        Dim LogRecord As String
        Dim LogAry() As String = Nothing
        Dim NewLogFlag As Boolean
        If EndFlag Then                                 ' エンドフラグON
            ProceedFlag = False
        Else
            If GetReg("Software\DriveSensorManagement\Client", "EndRequest") = "1" Then   '緊急終了リクエスト
                ProceedFlag = False
            End If
        End If
        If ProceedFlag Then
            Try
                ' Reading a copy, overwritten on each pass, keeps the live log free for
                ' DriveSensor to keep writing.
                System.IO.File.Copy(TargetFilePath, CopyFilePath, True)  ' 一応監視中ファイルをコピーしてから採用する
                FNo = FreeFile()
                FileOpen(FNo, CopyFilePath, OpenMode.Input)
                Dim LogCnt As Integer
                Do Until EOF(FNo)
                    ' At least five slots are always prepared, so that fields 2 to 5 exist even on
                    ' short lines.
                    LogItem = 5
                    LogCnt = 0
                    LogRecord = LineInput(FNo)
                    If LogRecord <> "" Then
                        LogAry = Split(LogRecord, ",")
                        If LogAry.Length > 5 Then
                            LogItem = LogAry.Length
                        End If
                        LogCnt = LogAry.Length
                    End If
                    ' LogWk is indexed from 1. Slots beyond the fields actually present are blank,
                    ' so an empty line gives all-blank fields and then fails the number parse
                    ' below.
                    ReDim LogWk(LogItem)
                    For I As Integer = 1 To LogItem
                        LogWk(I) = ""
                    Next
                    For I As Integer = 1 To LogCnt
                        LogWk(I) = LogAry(I - 1)
                    Next
                    ' Field 1 is fixed-width: date in characters 1–6, time in 7–12, sequence in
                    ' 13–14, type in 15, then 16–19 and 20–23. Character 24 is skipped and 25–26
                    ' hold the code.
                    LogFmt.YMD = Mid(LogWk(1), 1, 6)
                    LogFmt.HMS = Mid(LogWk(1), 7, 6)
                    LogFmt.QQ = Mid(LogWk(1), 13, 2)
                    LogFmt.L = Mid(LogWk(1), 15, 1)
                    LogFmt.XXXX = Mid(LogWk(1), 16, 4)
                    LogFmt.N9999 = Mid(LogWk(1), 20, 4)
                    ' For "E" and "D" records, the code characters and fields 2–4 are joined into
                    ' BB, and the other three parts stay blank.
                    If LogFmt.L <> "E" And LogFmt.L <> "D" Then
                        LogFmt.FF = Mid(LogWk(1), 25, 2)
                        LogFmt.A = LogWk(2)
                        LogFmt.S88888888 = LogWk(3)
                        LogFmt.BB = LogWk(4)
                    Else
                        LogFmt.FF = ""
                        LogFmt.A = ""
                        LogFmt.S88888888 = ""
                        LogFmt.BB = Mid(LogWk(1), 25, 2) & LogWk(2) & LogWk(3) & LogWk(4)
                    End If
                    LogFmt.UU = LogWk(5)
                    LogFmt.MM = MachineName
                    '
                    '　可変部の文字数オーバーチェック
                    '
                    If LenB(LogFmt.BB) > 32 Then
                        LogFmt.BB = MidB(LogFmt.BB, 1, 32)
                    End If
                    If LenB(LogFmt.UU) > 32 Then
                        LogFmt.UU = MidB(LogFmt.UU, 1, 32)
                    End If
                    If LenB(LogFmt.MM) > 32 Then
                        LogFmt.MM = MidB(LogFmt.MM, 1, 32)
                    End If
                    '
                    '　既処理のデータ件数を確認
                    '
                    Try
                        ' Any line whose date, time or sequence is not numeric is skipped. Empty
                        ' lines and headers end up here.
                        CurrentDate = Integer.Parse(LogFmt.YMD)
                        CurrentTime = Integer.Parse(LogFmt.HMS)
                        CurrentSeqNo = Integer.Parse(LogFmt.QQ)
                    Catch ex As Exception
                        Continue Do
                    End Try
                    ' The watermark is read again for every line, so any registry change made
                    ' while entries are being replayed takes effect from the next line.
                    GetBaseTime()
                    NewLogFlag = False
                    ' Lines are compared by date, then time, then sequence. With a watermark of
                    ' 090507 and sequence 02 at the same date, a line at 090507 with sequence 03
                    ' is new, and one with sequence 02 is not.
                    If CurrentDate > BaseDate Then
                        NewLogFlag = True
                    End If
                    If (CurrentDate = BaseDate) And (CurrentTime > BaseTime) Then
                        NewLogFlag = True
                    End If
                    If (CurrentDate = BaseDate) And (CurrentTime = BaseTime) And (CurrentSeqNo > BaseSeqNo) Then
                        NewLogFlag = True
                    End If
                    If NewLogFlag Then
                        ' "LO ログオン/オフ(Record種別:L LogonもしくはLogoffを示す)
                        ' LOGファイル監視中かつ該当レコードの場合
                        If WatchFlag And LogFmt.FF = "LO" Then
                            LoFlag = True
                        End If
                        If Not LoFlag Then
                            ' The twelve parts are written in the same order as in InspectLog.
                            ClientParam = LogFmt.YMD & "," & LogFmt.HMS & "," & LogFmt.QQ & "," & _
                                LogFmt.L & "," & LogFmt.XXXX & "," & LogFmt.N9999 & "," & _
                                LogFmt.FF & "," & LogFmt.A & "," & LogFmt.S88888888 & "," & _
                                LogFmt.BB & "," & LogFmt.UU & "," & LogFmt.MM
                            SetReg("Software\DriveSensorManagement\Client", "ClientParameter", ClientParam)
                            ExeString = ApPath & "\dsmAgent.exe"
                            Dim myProcess As Process
                            myProcess = Process.Start(ExeString)
                            ' The wait means agent runs happen one at a time, in file order, and
                            ' the next line is read only after the current run ends.
                            myProcess.WaitForExit()
                        End If
                    End If
                Loop
            Catch ex As Exception
            Finally
                ' The file is closed on success and on a swallowed error alike. FNo is still 0 if
                ' the copy itself failed.
                FileClose(FNo)
            End Try
        End If
        ProceedFlag = False
    End Sub
    ''' <summary>
    ''' Loads the BaseDate/BaseTime/BaseSeqNo watermark from RegPath. Any missing value is taken
    ''' from the current moment (sequence 0) and written back.
    ''' </summary>
    Public Sub GetBaseTime()
        BaseNow = Now
        BaseDate = (BaseNow.Year - 2000) * 10000 + BaseNow.Month * 100 + BaseNow.Day
        BaseTime = BaseNow.Hour * 10000 + BaseNow.Minute * 100 + BaseNow.Second
        BaseSeqNo = 0
        Try
            ' If a stored value does not parse, the remaining reads are abandoned, and those parts
            ' keep the current-moment defaults without being saved.
            RegWk = GetReg(RegPath, "BaseDate")
            If RegWk <> "" Then
                BaseDate = Integer.Parse(RegWk)
            Else
                RegWk = Format(BaseDate, "000000")
                SetReg(RegPath, "BaseDate", RegWk)
            End If
            RegWk = GetReg(RegPath, "BaseTime")
            If RegWk <> "" Then
                BaseTime = Integer.Parse(RegWk)
            Else
                RegWk = Format(BaseTime, "000000")
                SetReg(RegPath, "BaseTime", RegWk)
            End If
            RegWk = GetReg(RegPath, "BaseSeqNo")
            If RegWk <> "" Then
                BaseSeqNo = Integer.Parse(RegWk)
            Else
                RegWk = Format(BaseSeqNo, "00")
                SetReg(RegPath, "BaseSeqNo", RegWk)
            End If
        Catch ex As Exception
        End Try
    End Sub
    '
    '　ログの出力(ログデータ、処理状況)
    '
    Public Sub InspectLog(ByVal LogData As LogFmt_STR)
        ' Sends one record to dsmAgent through the ClientParameter registry value and waits for
        ' the agent to exit; any failure is swallowed.
        ProceedFlag = True
        ' Type "U" records bypass EndFlag and EndRequest, so they are sent even while the module
        ' is stopping.
        If LogData.L <> "U" Then                        ' 緊急出力以外
            If EndFlag Then                                     ' エンドフラグON
                ProceedFlag = False
            Else
                If GetReg("Software\DriveSensorManagement\Client", "EndRequest") = "1" Then   ' 緊急終了リクエスト
                    ProceedFlag = False
                End If
            End If
        End If
        If ProceedFlag Then
            Try
                ClientParam = LogData.YMD & "," & LogData.HMS & "," & LogData.QQ & "," & _
                    LogData.L & "," & LogData.XXXX & "," & LogData.N9999 & "," & _
                    LogData.FF & "," & LogData.A & "," & LogData.S88888888 & "," & _
                    LogData.BB & "," & LogData.UU & "," & LogData.MM
                SetReg("Software\DriveSensorManagement\Client", "ClientParameter", ClientParam)
                ExeString = ApPath & "\dsmAgent.exe"
                Dim myProcess As Process
                myProcess = Process.Start(ExeString)
                myProcess.WaitForExit()
            Catch ex As Exception
            End Try
        End If
        ProceedFlag = False
    End Sub
    ''''　プロセスの存在チェック
    ''''
    Public Function ProcessAliveCheck(ByRef myName As String, ByVal ExeLength As Integer, ByRef ProcessID As Integer) As Boolean
        Dim MyProc() As Process
        Dim vProc As Process
        'Only the processes of that name: under Mono, reading the name of a process that ended after
        'GetProcesses throws, where GetProcessesByName passes over it.
        MyProc = Process.GetProcessesByName(Mid(myName, 1, ExeLength - 4))
        ProcessAliveCheck = False
        For Each vProc In MyProc
            ' The name is compared without its last four characters, so "dsmStab.exe" matches the
            ' process name "dsmStab". The first match's Id is returned through ProcessID.
            If vProc.ProcessName = Mid(myName, 1, ExeLength - 4) Then
                ProcessID = vProc.Id
                ProcessAliveCheck = True
                Exit For
            End If
        Next
    End Function
    Public Sub ProcessFork(ByVal Fork As Boolean, ByVal Dvn As String, ByVal ExeName As String)
        Dim Res As Boolean
        Dim ProcessID As Integer
        Dim I As Integer
        ' Nothing happens when the process already is in the requested state (running for True,
        ' stopped for False).
        Res = ProcessAliveCheck(ExeName, ExeName.Length, ProcessID)
        If Res = Fork Then
            Exit Sub
        End If
        If Fork Then
            Dim myProcess As Process
            myProcess = Process.Start(Dvn)
        Else
            ' If the lookup or Kill fails, control jumps to the polling loop instead of raising an
            ' error.
            On Error GoTo err1
            Dim myProcess As Process
            myProcess = Process.GetProcessById(ProcessID)
            myProcess.Kill()
        End If
' Polls up to 10 times at 100 ms intervals, about one second in all, for the state to change. The
' method returns either way, so callers get no signal of failure.
err1:
        ' プロセスの状態が切り替わったことを確認する
        For I = 1 To 10
            Res = ProcessAliveCheck(ExeName, ExeName.Length, ProcessID)
            If Res = Fork Then Exit Sub
            System.Threading.Thread.Sleep(100)
        Next
    End Sub
    '　以下２つの関数は、str内の文字列をShift-JIS(日本語文字列)として処理し、
    'byte数の取得や、byte単位でのstr内のデータの取得を行う関数。
    ' マルチバイト関連ユーティリティ

    '==============================================================================
    '   MidB関数
    '   ※Shift-JISにのみ対応しています
    '    「MidB」関数の文字列置換/比較向けバージョン
    '==============================================================================
    Public Function MidB(ByVal str As String,
                        ByVal Start As Integer,
                        Optional ByVal Length As Integer = 0) As String

        ' Returns Length bytes of str starting at byte Start, measured in Shift_JIS; a Length of 0
        ' means the rest of the string.
        Dim bufBt() As Byte
        Dim bufLen As Integer
        Dim rtnLen As Integer
        If str = "" Then Return ""
        ' bufLen is the number of bytes from Start to the end. For example, a 40-byte string with
        ' Start 1 leaves 40, so a Length of 50 is lowered to 40.
        bufLen = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(str) - Start + 1
        If Length = 0 OrElse Length > bufLen Then
            Length = bufLen
        End If
        With System.Text.Encoding.GetEncoding("Shift-JIS")
            Dim bufStr As String
            ReDim bufBt(Length - 1)
            Array.Copy(.GetBytes(str), Start - 1, bufBt, 0, Length)
            bufStr = .GetString(bufBt)
            rtnLen = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(bufStr) - Start + 1
            ' A trailing NUL character from the decode is removed from the result.
            If Asc(Right(bufStr, 1)) = &H0 Then
                Return bufStr.Substring(0, bufStr.Length - 1)
            Else
                ' With Start 1, which every call here passes, rtnLen is the byte size of the
                ' decoded text. If that is one more than requested, the last character is dropped
                ' so the result stays within Length.
                If Length = rtnLen - 1 Then
                    Return bufStr.Substring(0, bufStr.Length - 1)
                Else
                    Return bufStr
                End If
            End If
        End With
    End Function
    '==============================================================================
    '   LenB関数
    '   ※Shift-JISにのみ対応しています
    '    「LenB」関数の比較向けバージョン
    '==============================================================================
    Public Function LenB(ByVal strValue As String) As Integer
        ' Counts Shift_JIS bytes: ASCII characters count 1 and full-width characters count 2,
        ' which is the unit the 32-byte limits above are measured in.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strValue)
    End Function
End Module
