Public Class frmWatcher

    Private TaskIcon As New NotifyIcon
    Private mtx As New System.Threading.Mutex
    Private watcher As System.IO.FileSystemWatcher = Nothing
    Private watcherV As System.IO.FileSystemWatcher = Nothing
    Private FileX As Boolean
    Private FileV As Boolean

    Private Sub frmWatcher_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Visible = False

        FileX = False
        FileV = False

        tmAlive.Interval = EndIntvl * 1000
        tmEndReq.Interval = EndIntvl * 1000

        If OSVersion >= 6 Then
            If System.IO.File.Exists(TargetFilePathX) Then
                FileX = True
                WatchStart()
            End If
            If System.IO.File.Exists(TargetFilePathV) Then
                FileV = True
                WatchStartV()
            End If
        Else
            If System.IO.File.Exists(TargetFilePathX) Then
                FileX = True
                WatchStart()
            End If
        End If

        If FileX = False Or FileV = False Then
            tmFileXV.Enabled = True
        End If

    End Sub

    Private Sub WatchStart()

        '===================================================================
        'For X
        '===================================================================

        '監視を開始する
        watcher = New System.IO.FileSystemWatcher

        watcher.Path = TargetDirectoryX

        '対象ファイル名を指定する
        watcher.NotifyFilter =
            (System.IO.NotifyFilters.FileName Or
            System.IO.NotifyFilters.DirectoryName Or
            System.IO.NotifyFilters.LastWrite Or
            System.IO.NotifyFilters.LastAccess)
        watcher.Filter = TargetFileNameX

        'イベントの発生をフォームに通知する
        watcher.SynchronizingObject = Me

        'イベントハンドラの追加
        AddHandler watcher.Changed, AddressOf watcher_Changed
        AddHandler watcher.Created, AddressOf watcher_Changed
        AddHandler watcher.Deleted, AddressOf watcher_Changed
        AddHandler watcher.Renamed, AddressOf watcher_Renamed

        '変更時にイベントを発生させる
        watcher.EnableRaisingEvents = True

    End Sub

    Private Sub WatchStop()

        '===================================================================
        'For X
        '===================================================================

        watcher.EnableRaisingEvents = False
        watcher.Dispose()
        watcher = Nothing

    End Sub

    Private Sub watcher_Changed(ByVal source As System.Object, ByVal e As System.IO.FileSystemEventArgs)

        System.Windows.Forms.Application.DoEvents()

        Select Case e.ChangeType
            Case System.IO.WatcherChangeTypes.Changed

                mtx.WaitOne()

                TargetFileName = TargetFileNameX
                TargetFilePath = TargetFilePathX
                TargetDirectory = TargetDirectoryX
                CopyFilePath = CopyFilePathX

                Call FileContentsCheck()

                mtx.ReleaseMutex()

                System.Windows.Forms.Application.DoEvents()

            Case System.IO.WatcherChangeTypes.Created

                mtx.WaitOne()

                TargetFileName = TargetFileNameX
                TargetFilePath = TargetFilePathX
                TargetDirectory = TargetDirectoryX
                CopyFilePath = CopyFilePathX

                Call FileContentsCheck()

                mtx.ReleaseMutex()

                System.Windows.Forms.Application.DoEvents()

        End Select

    End Sub

    Private Sub watcher_Renamed(ByVal source As System.Object, _
                            ByVal e As System.IO.RenamedEventArgs)

    End Sub

    Private Sub WatchStartV()

        '===================================================================
        'For V
        '===================================================================

        '監視を開始する
        watcherV = New System.IO.FileSystemWatcher

        watcherV.Path = TargetDirectoryV

        '対象ファイル名を指定する
        watcherV.NotifyFilter =
            (System.IO.NotifyFilters.FileName Or
            System.IO.NotifyFilters.DirectoryName Or
            System.IO.NotifyFilters.LastWrite Or
            System.IO.NotifyFilters.LastAccess)
        watcherV.Filter = TargetFileNameV

        'イベントの発生をフォームに通知する
        watcherV.SynchronizingObject = Me

        'イベントハンドラの追加
        AddHandler watcherV.Changed, AddressOf watcherV_Changed
        AddHandler watcherV.Created, AddressOf watcherV_Changed
        AddHandler watcherV.Deleted, AddressOf watcherV_Changed
        AddHandler watcherV.Renamed, AddressOf watcherV_Renamed

        '変更時にイベントを発生させる
        watcherV.EnableRaisingEvents = True

    End Sub

    Private Sub WatchStopV()

        '===================================================================
        'For V
        '===================================================================

        '監視を停止する
        watcherV.EnableRaisingEvents = False
        watcherV.Dispose()
        watcherV = Nothing

    End Sub

    Private Sub watcherV_Changed(ByVal source As System.Object, ByVal e As System.IO.FileSystemEventArgs)

        System.Windows.Forms.Application.DoEvents()

        Select Case e.ChangeType
            Case System.IO.WatcherChangeTypes.Changed

                mtx.WaitOne()

                TargetFileName = TargetFileNameV
                TargetFilePath = TargetFilePathV
                TargetDirectory = TargetDirectoryV
                CopyFilePath = CopyFilePathV

                Call FileContentsCheck()

                mtx.ReleaseMutex()

                System.Windows.Forms.Application.DoEvents()

            Case System.IO.WatcherChangeTypes.Created

                mtx.WaitOne()

                TargetFileName = TargetFileNameV
                TargetFilePath = TargetFilePathV
                TargetDirectory = TargetDirectoryV
                CopyFilePath = CopyFilePathV

                Call FileContentsCheck()

                mtx.ReleaseMutex()

                System.Windows.Forms.Application.DoEvents()

        End Select

    End Sub

    Private Sub watcherV_Renamed(ByVal source As System.Object, _
                                    ByVal e As System.IO.RenamedEventArgs)

    End Sub

    Private Sub tmEndReq_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmEndReq.Tick

        Dim EndReqFlag As String
        Dim BDtime As Boolean
        Dim BaseDate_i As Integer

        Dim BaseTime_i As Integer
        Dim curNow As Date
        Dim BaseSeqNo_i As Integer

        EndReqFlag = GetReg("Software\DriveSensorManagement\Client", "EndRequest")
        If EndReqFlag = "1" Then
            tmEndReq.Enabled = False

            WkNow = Now
            LogDSFmt.YMD = Format(WkNow.Year - 2000, "00") & Format(WkNow.Month, "00") & Format(WkNow.Day, "00")
            LogDSFmt.HMS = Format(WkNow.Hour, "00") & Format(WkNow.Minute, "00") & Format(WkNow.Second, "00")
            LogDSFmt.QQ = "00"
            LogDSFmt.L = "U"
            LogDSFmt.XXXX = "0000"
            LogDSFmt.N9999 = "0000"
            LogDSFmt.FF = "U1"
            LogDSFmt.A = ""
            LogDSFmt.S88888888 = "00000000"
            LogDSFmt.BB = ""
            LogDSFmt.UU = UserName
            LogDSFmt.MM = MachineName
            Call InspectLog(LogDSFmt)

            EndFlag = True

            SetReg("Software\DriveSensorManagement\Client", "EndRequest", "0")

            tmEnd.Enabled = True
        End If

        '===================
        'BaseTimeの変更
        Call GetBaseTime()

        curNow = Now
        BaseDate_i = curNow.Year * 10000 + curNow.Month * 100 + curNow.Day
        BaseTime_i = curNow.Hour * 10000 + curNow.Minute * 100 + curNow.Second
        BaseSeqNo_i = curNow.Millisecond

        BDtime = False

        If BaseDate > BaseDate_i Then
            BDtime = True
        End If
        If BaseDate = BaseDate_i And BaseTime > BaseTime_i Then
            BDtime = True
        End If
        If BaseDate = BaseDate_i And BaseTime = BaseTime_i And BaseSeqNo > BaseSeqNo_i Then
            BDtime = True
        End If

        If BDtime Then
            BaseDate = BaseDate_i
            BaseTime = BaseTime_i
            BaseSeqNo = BaseSeqNo_i

            RegWk = Format(BaseDate, "00000000")
            SetReg(RegPath, "BaseDate", RegWk)
            SetReg(RegPathV, "BaseDateV", RegWk)

            RegWk = Format(BaseTime, "000000")
            SetReg(RegPath, "BaseTime", RegWk)
            SetReg(RegPathV, "BaseTimeV", RegWk)

            RegWk = Format(BaseSeqNo, "000")
            SetReg(RegPath, "BaseSeqNo", RegWk)
            SetReg(RegPathV, "BaseSeqNoV", RegWk)

        End If

    End Sub

    Private Sub tmEnd_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmEnd.Tick

        If EndFlag = True And ProceedFlag = False Then
            End
        End If

    End Sub

    Private Sub tmAlive_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmAlive.Tick

        Dim ProcessID As Integer

        If EndFlag = True Then Exit Sub

        If DRExistFlag = False Then

        Else
            If DSEndFlag = True Then

                DSLoopCnt = DSLoopCnt + 1

                If DSLoopCnt >= KickLoop Then

                    '===================
                    'DriveSensor.exeの稼働チェック
                    If ProcessAliveCheck("DriveSensor.exe", Len("DriveSensor.exe"), ProcessID) = False Then

                        DSLoopCnt = 0

                        Call InspectLog(LogDSFmt)

                        If EndFlag = False Then
                            Call ProcessFork(True, DriveSensorPath, "DriveSensor.exe")

                        End If

                    End If

                    DSEndFlag = False
                    DSLoopCnt = 0

                End If

            Else

                '===================
                'DriveSensor.exeの稼働チェック
                If ProcessAliveCheck("DriveSensor.exe", Len("DriveSensor.exe"), ProcessID) = False Then

                    DSEndFlag = True
                    DSLoopCnt = 0

                    WkNow = Now
                    LogDSFmt.YMD = Format(WkNow.Year - 2000, "00") & Format(WkNow.Month, "00") & Format(WkNow.Day, "00")
                    LogDSFmt.HMS = Format(WkNow.Hour, "00") & Format(WkNow.Minute, "00") & Format(WkNow.Second, "00")
                    LogDSFmt.QQ = "00"
                    LogDSFmt.L = "X"
                    LogDSFmt.XXXX = "0000"
                    LogDSFmt.N9999 = "0000"
                    LogDSFmt.FF = "X1"
                    LogDSFmt.A = ""
                    LogDSFmt.S88888888 = "00000000"
                    LogDSFmt.BB = ""
                    LogDSFmt.UU = UserName
                    LogDSFmt.MM = MachineName

                End If

            End If

        End If

        If DSSEndFlag = True Then

            DSSLoopCnt = DSSLoopCnt + 1

            If DSSLoopCnt >= KickLoop Then

                '===================
                'dsmStab.exeの稼働チェック
                'つまりCountした時点で既に停止していた場合、dsmStab.exeを起動する。
                'つまりそれまでは起動準備中と見なすということ。
                'また、稼働していた場合、ずっと稼働している前提として、既に起動していることとして処理する
                If ProcessAliveCheck("dsmStab.exe", Len("dsmStab.exe"), ProcessID) = False Then

                    DSLoopCnt = 0

                    Call InspectLog(LogDSSFmt)

                    If EndFlag = False Then
                        Call ProcessFork(True, StabPath, "dsmStab.exe")

                    End If

                End If

                DSSEndFlag = False
                DSSLoopCnt = 0

            End If

        Else

            '===================
            'dsmStab.exeの稼働チェック
            If ProcessAliveCheck("dsmStab.exe", Len("dsmStab.exe"), ProcessID) = False Then

                DSSEndFlag = True
                DSSLoopCnt = 0

                WkNow = Now
                LogDSSFmt.YMD = Format(WkNow.Year - 2000, "00") & Format(WkNow.Month, "00") & Format(WkNow.Day, "00")
                LogDSSFmt.HMS = Format(WkNow.Hour, "00") & Format(WkNow.Minute, "00") & Format(WkNow.Second, "00")
                LogDSSFmt.QQ = "00"
                LogDSSFmt.L = "Z"
                LogDSSFmt.XXXX = "0000"
                LogDSSFmt.N9999 = "0000"
                LogDSSFmt.FF = "Z1"
                LogDSSFmt.A = ""
                LogDSSFmt.S88888888 = "00000000"
                LogDSSFmt.BB = ""
                LogDSSFmt.UU = UserName
                LogDSSFmt.MM = MachineName
            End If

        End If


    End Sub

    Private Sub tmFileXV_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmFileXV.Tick

        If OSVersion >= 6 Then

            If System.IO.File.Exists(TargetFilePathX) Then
                If FileX = False Then
                    FileX = True
                    WatchStart()
                End If
            End If

            If System.IO.File.Exists(TargetFilePathV) Then
                If FileV = False Then
                    FileV = True
                    WatchStartV()
                End If
            End If

        Else

            If System.IO.File.Exists(TargetFilePathX) Then
                If FileX = False Then
                    FileX = True
                    WatchStart()
                End If
            End If

        End If

        If FileX = True And FileV = True Then
            tmFileXV.Enabled = False
        End If

    End Sub
End Class
