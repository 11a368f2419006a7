Option Strict On
Imports Microsoft.VisualBasic
Imports System
Imports System.Diagnostics
Imports System.Threading
Imports System.Text
Imports System.IO
Imports System.Net.Sockets
Imports System.Data
Imports System.Data.OleDb

Module dsmRetriever
    ''' <summary>
    ''' Holds the most recently accepted socket; each one is handed to its own Receive thread as an
    ''' argument.
    ''' </summary>
    Private mySock As Socket
    Private tcpL As System.Net.Sockets.TcpListener
    Private tMain As System.Threading.Thread
    ''' <summary>
    ''' Guards ProceedFlag and ProceedCounter, and also serialises DBStore so only one record is
    ''' written at a time within this process.
    ''' </summary>
    Private Receivemtx As New Mutex
    '------------------------------------------------------------|
    'Main                                                        |
    '------------------------------------------------------------|
    Public Sub main()
        ' Startup runs in a fixed order: refuse a second instance, record the start time, read the
        ' port, set the paths, start the cleanup program, then listen. The main thread then polls
        ' the registry for a shutdown request.
        Dim Com As String
        Dim dvn As String
        Dim dT As System.Threading.Thread
        Dim cpid As Integer
        Dim p As Diagnostics.Process

        '-- No duplicate start
        If UBound(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)) <> 0 Then
            End
        End If
        ' Format with an empty pattern gives the general date and time form of the current moment.
        SetReg("Software\DriveSensorManagement\Server", "LatestKickTime", Format(Now, ""))
        ' Must run before the listener is created, because it sets Port.
        NetParamGet()
        ApPath = Application.StartupPath
        DBPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\DriveSensorManagement"
        DBFullPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\DriveSensorManagement\" & "dsmDatabase.dsm"
        DBName = "dsmDatabase"
        EndFlag = False
        ProceedFlag = False
        ProceedCounter = 0
        dvn = ApPath & "\dsmOldDataCleanUp.exe"
        ' Starts the cleanup executable from the program folder, unless a process of that name is
        ' already running.
        ProcessFork(True, dvn, "dsmOldDataCleanUp.exe")
        '------------------------------------------------------------
        'listen on the configured port
        '------------------------------------------------------------
        tcpL = New System.Net.Sockets.TcpListener(Port)
        tcpL.Start()

        ' The accept loop runs on a separate foreground thread, which leaves this thread free to
        ' watch for EndRequest.
        tMain = New System.Threading.Thread(AddressOf waitConnect)
        tMain.Start()
        '------------------------------------------------------------
        'OldDataCleanup lookup thread
        '------------------------------------------------------------
        dT = New System.Threading.Thread(AddressOf OldDataCleanUpWatchThread)
        ' Made a background thread so it never keeps the process alive on its own.
        dT.IsBackground = True
        dT.Start()
        '------------------------------------------------------------
        'check end request loop
        '------------------------------------------------------------
        Do
            ' EndRequest is polled every 3 seconds; the value "1" starts shutdown and is reset to
            ' "0" at once.
            Com = GetReg("Software\DriveSensorManagement\Server", "EndRequest")
            If Com = "1" Then
                EndFlag = True
                SetReg("Software\DriveSensorManagement\Server", "EndRequest", "0")
                ' Asks the cleanup program to stop before this process ends.
                SetReg("Software\DriveSensorManagement\Server", "CleanUpEndRequerst", "1")
                Do
                    ' Shutdown proceeds only once no Receive is in progress and the cleanup
                    ' program no longer reports CleanUpworking as "1". This condition is rechecked
                    ' every second.
                    If (EndFlag = True) And (ProceedFlag = False) And (GetReg("Software\DriveSensorManagement\Server", "CleanUpworking") <> "1") Then
                        If ProcessAliveCheck("dsmOldDataCleanUp.exe", "dsmOldDataCleanUp.exe".Length, cpid) Then
                            p = Process.GetProcessById(cpid)
                            p.Kill()
                            p.WaitForExit()
                        End If
                        SetReg("Software\DriveSensorManagement\Server", "CleanUpEndRequerst", "0")
                        ' The accept thread is aborted before the listener is stopped, and End
                        ' then terminates the whole process.
                        tMain.Abort()
                        tcpL.Stop()
                        End
                    End If
                    System.Threading.Thread.Sleep(1000)
                Loop
            End If
            System.Threading.Thread.Sleep(3000)
        Loop

    End Sub
    '------------------------------------------------------------
    'receive Idle thread
    '------------------------------------------------------------
    Private Sub waitConnect()

        Do
            ' Blocks until a client connects. Once EndFlag is set, new sockets are no longer
            ' handed to a thread.
            mySock = tcpL.AcceptSocket
            If (mySock.Connected) AndAlso (EndFlag = False) Then
                Dim rT As System.Threading.Thread
                rT = New System.Threading.Thread(AddressOf Receive)
                rT.IsBackground = True
                rT.Start(mySock)
            End If
        Loop

    End Sub
    '------------------------------------------------------------
    'receive thread
    '------------------------------------------------------------
    Private Sub Receive(ByVal Sock As Object)
        ' Reads one comma-separated record from a connection, stores it, and answers with the
        ' bytes of "OK" or "NG". ProceedCounter counts connections in progress, and main waits for
        ' it to drop before shutting down.
        Dim endFlg As Boolean = False
        ' The True argument makes the stream own the socket, so closing mStream at the end also
        ' closes the connection.
        Dim mStream As NetworkStream = New NetworkStream(CType(Sock, Socket), True)
        Dim resHead As MemoryStream = New MemoryStream()
        ' Declared with upper bound 4096, so the buffer holds 4097 bytes.
        Dim resBuff(4096) As Byte
        Dim enc As Text.Encoding
        Dim readSize As Integer

        enc = Text.Encoding.UTF8
        If EndFlag = False Then
            Receivemtx.WaitOne()
            ProceedFlag = True
            ProceedCounter += 1
            Receivemtx.ReleaseMutex()
            Try
                Do
                    readSize = mStream.Read(resBuff, 0, resBuff.Length)
                    If readSize = 0 Then
                        ' A zero-byte read with nothing buffered means the peer closed without
                        ' sending; endFlg then skips both the store and the reply.
                        endFlg = (resHead.Length = 0)
                        Exit Do
                    End If
                    resHead.Write(resBuff, 0, readSize)
                    'a record of fewer than 12 fields may still be on its way: wait up to a second for the rest
                Loop While mStream.DataAvailable OrElse (Split(enc.GetString(resHead.ToArray()), ",").Length < 12 AndAlso CType(Sock, Socket).Poll(1000000, SelectMode.SelectRead))
                If endFlg = False Then
                    Dim Rbody As String
                    Dim rcode As String
                    Dim sendMsg As Byte()

                    ' Decoding runs on the whole accumulated buffer, so a UTF-8 character split
                    ' across two reads still decodes correctly.
                    Rbody = enc.GetString(resHead.ToArray())
                    rcode = "OK"
                    '------------------------------------------------------------
                    'DB store
                    '------------------------------------------------------------
                    Receivemtx.WaitOne()
                    Try
                        ' The Finally releases the mutex even if DBStore throws, so other
                        ' connections are not blocked.
                        DBStore(Rbody, rcode)
                    Finally
                        Receivemtx.ReleaseMutex()
                    End Try

                    ' DBStore sets "NG" only when the open or the AccessInfo insert fails; its
                    ' other early exits leave the initial "OK" in place.
                    sendMsg = enc.GetBytes(rcode)
                    mStream.Write(sendMsg, 0, sendMsg.Length)
                    mStream.Flush()
                End If
            Catch ex As Exception
            End Try
            ' Reached after both success and an exception, because the Catch above swallows every
            ' error.
            resHead.Close()
            mStream.Close()
            Receivemtx.WaitOne()
            ProceedCounter -= 1
            ' When the last active connection finishes, ProceedFlag is cleared, which lets a
            ' pending shutdown in main go ahead.
            If ProceedCounter <= 0 Then
                ProceedFlag = False
            End If
            Receivemtx.ReleaseMutex()
        End If
    End Sub
    '------------------------------------------------------------
    'DB Store
    '------------------------------------------------------------
    Private Sub DBStore(ByVal resMsg As String, ByRef Rcode As String)
        ' Splits the record into 12 fields, adds one AccessInfo row, and adds UserInfo and
        ' MachineInfo rows only for names not yet present. All of this happens between DBOpen1 and
        ' DBClose1, so the lock file is held for the whole sequence.
        Dim strSplit() As String
        Dim cn As New OleDbConnection
        Dim Fields As String
        Dim ErrNo As Integer
        Dim Cmd As OleDbCommand
        Dim DR As OleDbDataReader
        Dim Values As String
        Dim Value As String
        Dim RecCount As Integer
        Dim Where As String
        Dim x As Integer
        Dim Wk As LogFmt_STR
        '------------------------------------------------------------
        'parameter process
        '------------------------------------------------------------
        strSplit = Split(resMsg, ",")
        ' Pads short records with empty fields. For example, "a,b" gives length 2, ReDim makes
        ' indexes 0 to 11, and indexes 2 to 11 become "". Extra fields past the twelfth are
        ' ignored.
        If strSplit.Length < 12 Then
            Dim FieldCount As Integer = strSplit.Length
            ReDim Preserve strSplit(11)
            For x = FieldCount To 11
                strSplit(x) = ""
            Next
        End If
        Wk.YMD = strSplit(0)
        Wk.HMS = strSplit(1)
        Wk.QQ = strSplit(2)
        Wk.L = strSplit(3)
        Wk.XXXX = strSplit(4)
        Wk.N9999 = strSplit(5)
        Wk.FF = strSplit(6)
        Wk.A = strSplit(7)
        Wk.S88888888 = strSplit(8)
        Wk.BB = strSplit(9)
        ' Cut to 32 Shift_JIS bytes before quotes are doubled, so the escaped text can end up
        ' longer than 32 bytes.
        If LenB(Wk.BB) > 32 Then Wk.BB = MidB(Wk.BB, 1, 32)
        Wk.BB = Wk.BB.Replace("'", "''")
        Wk.UU = strSplit(10)
        If LenB(Wk.UU) > 32 Then Wk.UU = MidB(Wk.UU, 1, 32)
        Wk.UU = Wk.UU.Replace("'", "''")
        Wk.MM = strSplit(11)
        If LenB(Wk.MM) > 32 Then Wk.MM = MidB(Wk.MM, 1, 32)
        Wk.MM = Wk.MM.Replace("'", "''")
        '------------------------------------------------------------
        'DBOpen
        '------------------------------------------------------------
        If DBOpen1(cn, DBName, DBPath, "601", ErrNo) = False Then
            Rcode = "NG"
            Exit Sub
        End If
        '------------------------------------------------------------
        'insert AccessInfo
        '------------------------------------------------------------
        Fields = ""
        Values = ""
        Try
            ' Throws when YMD or HMS do not form a parseable date; the connection is then closed
            ' without setting Rcode.
            AccessInfoSQL(Wk, Fields, Values)
        Catch ex As Exception
            DBClose1(cn, "619", ErrNo)
            Exit Sub
        End Try
        If RecordInsert(cn, Cmd, DR, DBName, "AccessInfo", Fields, Values, "602") = False Then
            DBClose1(cn, "603", ErrNo)
            Rcode = "NG"
            Exit Sub
        End If
        '------------------------------------------------------------
        'check UserInfo
        '------------------------------------------------------------
        Value = Wk.UU
        ' A user name is inserted only when a count on UserName finds no existing row, so repeated
        ' records add one UserInfo row per name.
        If Value <> "" Then
            Where = "UserName = '" & Value & "'"
            If RecordCountGet(cn, Cmd, DR, DBName, "UserInfo", Where, RecCount, "604") = False Then
                DBClose1(cn, "605", ErrNo)
                Exit Sub
            End If
            '------------------------------------------------------------
            'insert UserInfo
            '------------------------------------------------------------
            If RecCount = 0 Then
                Fields = ""
                Values = ""
                UserInfoSQL(Wk, Fields, Values)
                If RecordInsert(cn, Cmd, DR, DBName, "UserInfo", Fields, Values, "606") = False Then
                    DBClose1(cn, "607", ErrNo)
                    Exit Sub
                End If
            End If
        End If
        '------------------------------------------------------------
        'check MachineInfo
        '------------------------------------------------------------
        Value = Wk.MM
        ' Same check-then-insert as for UserInfo, keyed on MachineName.
        If Value <> "" Then
            Where = "MachineName = '" & Value & "'"
            If RecordCountGet(cn, Cmd, DR, DBName, "MachineInfo", Where, RecCount, "608") = False Then
                DBClose1(cn, "609", ErrNo)
                Exit Sub
            End If
            '------------------------------------------------------------
            'insert MachineInfo
            '------------------------------------------------------------
            If RecCount = 0 Then
                Fields = ""
                Values = ""
                MachineInfoSQL(Wk, Fields, Values)
                If RecordInsert(cn, Cmd, DR, DBName, "MachineInfo", Fields, Values, "610") = False Then
                    DBClose1(cn, "611", ErrNo)
                    Exit Sub
                End If
            End If
        End If
        '------------------------------------------------------------
        'DBClose
        '------------------------------------------------------------
        DBClose1(cn, "612", ErrNo)

        ' Reached only when every step succeeded.
        Rcode = "OK"

    End Sub
    '------------------------------------------------------------
    'UserInfoSQL
    '------------------------------------------------------------
    Private Sub UserInfoSQL(ByVal LogFmt As LogFmt_STR, _
            ByRef Field As String, ByRef Value As String)

        ' Appends to Value rather than replacing it, so callers clear Value first. UU arrives
        ' already quote-doubled from DBStore and is inserted as it stands.
        Field = "UserName, " & _
                "SectionCode, " & _
                "UserRealName, " & _
                "IR, " & _
                "BR, " & _
                "SR"
        '-- UserName
        If LogFmt.UU <> "" Then
            Value = Value & "'" & LogFmt.UU & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- SectionCode
        Value = Value & "0, "
        '-- UserRealName
        If LogFmt.UU <> "" Then
            Value = Value & "'" & LogFmt.UU & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- IR, BR, SR
        Value = Value & "0, " & _
                "FALSE, " & _
                "NULL"
    End Sub
    '------------------------------------------------------------
    'MachineInfoSQL
    '------------------------------------------------------------
    Private Sub MachineInfoSQL(ByVal LogFmt As LogFmt_STR, _
            ByRef Field As String, ByRef Value As String)

        ' Mirrors UserInfoSQL with MM in place of UU; the values must stay in the same order as
        ' the six columns listed.
        Field = "MachineName, " & _
                "SectionCode, " & _
                "MachineRealName, " & _
                "IR, " & _
                "BR, " & _
                "SR"
        '-- MachineName
        If LogFmt.MM <> "" Then
            Value = Value & "'" & LogFmt.MM & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- SectionCode
        Value = Value & "0, "
        '-- MachineRealName
        If LogFmt.MM <> "" Then
            Value = Value & "'" & LogFmt.MM & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- IR, BR, SR
        Value = Value & "0, " & _
                "FALSE, " & _
                "NULL"
    End Sub
    '------------------------------------------------------------
    'AccessInfoSQL
    '------------------------------------------------------------
    Private Sub AccessInfoSQL(ByVal LogFmt As LogFmt_STR, _
                                ByRef Field As String, ByRef Value As String)

        ' Lists 19 columns, and every branch below appends exactly one value, in column order.
        Field = "YMD, " & _
                "HMS, " & _
                "YMDHMS, " & _
                "QQ, " & _
                "L, " & _
                "XXXX, " & _
                "N9999, " & _
                "FF, " & _
                "A, " & _
                "S88888888, " & _
                "BB, " & _
                "UU, " & _
                "MM, " & _
                "IR1, " & _
                "IR2, " & _
                "BR, " & _
                "DR, " & _
                "SR1, " & _
                "SR2"
        '-- YMD
        If LogFmt.YMD <> "" Then
            Value = Value & "'" & LogFmt.YMD.Replace("'", "''") & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- HMS
        If LogFmt.HMS <> "" Then
            Value = Value & "'" & LogFmt.HMS.Replace("'", "''") & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- YMDHMS
        Dim str As String = "20" & Mid(LogFmt.YMD, 1, 2) & "/" & _
                                    Mid(LogFmt.YMD, 3, 2) & "/" & _
                                    Mid(LogFmt.YMD, 5, 2) & " " & _
                                    Mid(LogFmt.HMS, 1, 2) & ":" & _
                                    Mid(LogFmt.HMS, 3, 2) & ":" & _
                                    Mid(LogFmt.HMS, 5, 2)
        ' Date.Parse uses the current culture and throws on malformed input; the caller catches
        ' this.
        Dim wkDate As Date = Date.Parse(str)
        Value = Value & "'" & Format(wkDate, "") & "', "
        '-- QQ
        If IsNumeric(LogFmt.QQ) Then
            ' Inserted unquoted, as a number; anything IsNumeric rejects becomes NULL.
            Value = Value & LogFmt.QQ.ToString & ", "
        Else
            Value = Value & "NULL, "
        End If
        '-- L
        If LogFmt.L <> "" Then
            Value = Value & "'" & LogFmt.L.Replace("'", "''") & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- XXXX
        If LogFmt.XXXX <> "" Then
            Value = Value & "'" & LogFmt.XXXX.Replace("'", "''") & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- 9999
        If LogFmt.N9999 <> "" Then
            Value = Value & "'" & LogFmt.N9999.Replace("'", "''") & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- FF
        If LogFmt.FF <> "" Then
            Value = Value & "'" & LogFmt.FF.Replace("'", "''") & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- A
        If LogFmt.A <> "" Then
            Value = Value & "'" & LogFmt.A.Replace("'", "''") & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- 88888888
        If LogFmt.S88888888 <> "" Then
            Value = Value & "'" & LogFmt.S88888888.Replace("'", "''") & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- BB
        If LogFmt.BB <> "" Then
            ' BB, UU and MM were already quote-doubled in DBStore, so they are not escaped again
            ' here.
            Value = Value & "'" & LogFmt.BB & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- UU
        If LogFmt.UU <> "" Then
            Value = Value & "'" & LogFmt.UU & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- MM
        If LogFmt.MM <> "" Then
            Value = Value & "'" & LogFmt.MM & "', "
        Else
            Value = Value & "NULL, "
        End If
        '-- IR1, IR2, BR, DR, SR1, SR2
        Value = Value & "0, 0, FALSE, "

        ' The preceding 0, 0, FALSE fill IR1, IR2 and BR; the current time fills DR, and SR1 and
        ' SR2 get NULL.
        Value = Value & "'" & Format(Now, "") & "', " & _
                        "NULL, NULL"

    End Sub
    '------------------------------------------------------------
    'Oldest Data CleanUp terminated watch thread
    '------------------------------------------------------------
    Private Sub OldDataCleanUpWatchThread()
        Dim dvn As String
        Dim cpid As Integer

        ' Checks every 600000 ms (10 minutes) and restarts the cleanup program if it has exited
        ' and no shutdown is under way.
        Do
            If (ProcessAliveCheck("dsmOldDataCleanUp.exe", "dsmOldDataCleanUp.exe".Length, cpid) = False) AndAlso (EndFlag = False) Then
                dvn = ApPath & "\dsmOldDataCleanUp.exe"
                ProcessFork(True, dvn, "dsmOldDataCleanUp.exe")
            End If
            System.Threading.Thread.Sleep(600000)
        Loop
    End Sub
    '------------------------------------------------------------
    'NetParamGet  |
    '------------------------------------------------------------
    Public Sub NetParamGet()
        Dim wkValue As Integer

        ' The default port 49200 is replaced by the registry value only when that value is numeric
        ' and between 1 and 65535.
        PortNo = "49200"
        RegWk = GetReg("Software\DriveSensorManagement\Server", "PortNo")
        If (RegWk <> "") AndAlso (IsNumeric(RegWk) = True) Then
            wkValue = Integer.Parse(RegWk)
            If (wkValue >= 1) And (wkValue <= 65535) Then
                PortNo = RegWk
            End If
        End If
        Port = Integer.Parse(PortNo)

    End Sub
    '------------------------------------------------------------
    'ProcessAliveCheck
    '------------------------------------------------------------
    Public Function ProcessAliveCheck(ByRef myName As String, ByVal ExeLength As Integer, ByRef ProcessID As Integer) As Boolean

        Dim SelfProcessList As Process()
        Dim proc As Process

        'Only the processes of that name: under Mono, reading the name of a process that ended after
        'GetProcesses throws, where GetProcessesByName passes over it.
        SelfProcessList = System.Diagnostics.Process.GetProcessesByName(Mid(myName, 1, ExeLength - 4))
        ProcessAliveCheck = False
        For Each proc In SelfProcessList
            If proc.ProcessName = Mid(myName, 1, ExeLength - 4) Then
                ProcessID = proc.Id
                ProcessAliveCheck = True
                Exit Function
            End If
        Next proc
        Exit Function

    End Function
    '------------------------------------------------------------
    'ProcessFork
    '------------------------------------------------------------
    Public Sub ProcessFork(ByVal Fork As Boolean, ByVal Dvn As String, ByVal ExeName As String)

        Dim p As Process
        Dim cpid As Integer
        Dim i As Integer

        ' With Fork True, starts Dvn if the program is not running; with Fork False, kills it if
        ' it is. An early exit happens when the state is already the one wanted.
        If ProcessAliveCheck(ExeName, ExeName.Length, cpid) = Fork Then Exit Sub
        If Fork Then
            p = Process.Start(Dvn)
        Else
            ' If the process has ended between the check and here, the error jumps straight to the
            ' polling loop.
            On Error GoTo L0
            p = Process.GetProcessById(cpid)
            p.Kill()
        End If
L0:
        ' Waits up to about 1 second (10 checks, 100 ms apart) for the process to reach the wanted
        ' state, then returns whether or not it has.
        For i = 1 To 10
            If ProcessAliveCheck(ExeName, ExeName.Length, cpid) = Fork Then Exit Sub
            System.Threading.Thread.Sleep(100)
        Next i

    End Sub
    '-- Continuous Encording MidB -----------------------------------------------------
    Public Function MidB(ByVal str As String, _
                         ByVal Start As Integer, _
                         Optional ByVal Length As Integer = 0 _
                         ) As String

        ' Cuts a substring by Shift_JIS byte positions: Start is a 1-based byte offset, and Length
        ' 0 means the rest. For example, a 40-byte string with Start 1 and Length 32 copies bytes
        ' 0 to 31.
        Dim strLen As Integer
        Dim wkResult() As Byte

        If str = "" Then
            Return ""
        End If
        ' strLen is the number of bytes from Start to the end; a larger or zero Length is clipped
        ' to it.
        strLen = System.Text.Encoding.GetEncoding("Shift_JIS"). _
                                GetByteCount(str) - Start + 1
        If Length = 0 OrElse Length > strLen Then
            Length = strLen
        End If
        Dim bytearray() As Byte
        bytearray = System.Text.Encoding. _
                            GetEncoding("Shift-JIS").GetBytes(str)
        wkResult = CType(Array.CreateInstance(GetType(Byte), _
                            Length), Byte())
        System.Array.Copy(bytearray, Start - 1, wkResult, _
                            0, Length)
        Dim wresultString As String
        Dim wCount As Integer
        wresultString = System.Text.Encoding.GetEncoding("Shift_JIS"). _
                                GetString(wkResult)
        wCount = System.Text.Encoding.GetEncoding("Shift_JIS"). _
                                GetByteCount(wresultString) - Start + 1
        ' Drops the last decoded character when it is NUL, or when re-encoding shows the result is
        ' one byte longer than Length. This keeps a partly copied double-byte character out of the
        ' result.
        If Asc(Right(wresultString, 1)) = 0 Then
            Return wresultString.Substring(0, wresultString.Length - 1)
        Else
            If Length = wCount - 1 Then
                Return wresultString.Substring(0, wresultString.Length - 1)
            Else
                Return wresultString
            End If
        End If
    End Function
    '========================================================================
    ' LenB function
    '========================================================================
    Function LenB(ByVal strValue As String) As Integer

        ' Counts Shift_JIS bytes: ASCII characters take one byte each, and most full-width
        ' characters take two.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(strValue)

    End Function

End Module
