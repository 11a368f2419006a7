Imports System.IO
Imports Xunit

''' <summary>
''' dsmWatcher (006), run as a client machine runs it: setup, dsmRetriever.exe running, then
''' dsmWatcher.exe from the install folder. Urgency=Urgency skips the 60-second replay at start
''' where a test does not need it.
''' </summary>
Public Class WatcherTests
    Implements IDisposable

    Private ReadOnly Tomorrow As String = Now.AddDays(1).ToString("yyMMdd")

    Public Sub New()
        Reset()
        SetReg(Client, "DriveSensorPath", Path.Combine(Folder, "missing", "DriveSensor.exe"))
        StartRetriever()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopAll()
    End Sub

    ''' <summary>
    ''' A line of the sensor's log: the fixed-width first field (date, time, sequence, kind, two
    ''' codes, one skipped character, FF), then A, S88888888, BB and the user.
    ''' </summary>
    Private Shared Function LogLine(ByVal YMDHMS As String, ByVal QQ As String, ByVal L As String, ByVal FF As String,
                                    ByVal A As String, ByVal S As String, ByVal BB As String, ByVal UU As String) As String
        Return YMDHMS & QQ & L & "0001" & "0002" & " " & FF & "," & A & "," & S & "," & BB & "," & UU
    End Function

    Private Shared Function Stored(ByVal Where As String) As List(Of String)
        Return Rows("SELECT YMD, HMS, QQ, L, FF, A, S88888888, BB, UU FROM AccessInfo WHERE " & Where & " ORDER BY YMDHMS, QQ")
    End Function

    Private Sub StartWatcher(ByVal Urgent As Boolean)
        SetReg(Client, "Urgency", If(Urgent, "Urgency", ""))
        Start("dsmWatcher").Dispose()
        Assert.True(WaitFor(Function() Running("dsmStab"), 20), "dsmStab was not started")
        Threading.Thread.Sleep(3000)
    End Sub

    <Fact>
    Public Sub AtStartAMissingSensorIsRecordedAndOnlyEntriesAfterTheWatermarkAreReplayed()
        SetReg(User, "BaseDate", "261216")
        SetReg(User, "BaseTime", "100000")
        SetReg(User, "BaseSeqNo", "05")
        File.WriteAllLines(LogFile, {LogLine("261216095959", "09", "L", "IN", "A1", "S1", "old", UserName),
                                     LogLine("261216100000", "05", "L", "IN", "A2", "S2", "seen", UserName),
                                     LogLine("261216100000", "06", "L", "OT", "A3", "S3", "new1", UserName),
                                     LogLine("261216100001", "01", "L", "AD", "A4", "S4", "new2", UserName)})

        StartWatcher(False)

        Assert.True(WaitFor(Function() Stored("L = 'W'").Count = 1, 10), "no W entry")
        Assert.True(WaitFor(Function() Stored("L = 'L'").Count = 2, 90), "the replay did not come")
        Assert.Equal({"261216|100000|6|L|OT|A3|S3|new1|" & UserName, "261216|100001|1|L|AD|A4|S4|new2|" & UserName}, Stored("L = 'L'"))
        Assert.EndsWith("logLI." & UserName, GetReg(Client, "LastLogoffTarget"))
        Assert.Equal("Software\DriveSensorManagement\Client\" & UserName, GetReg(Client, "LastRegPath"))
    End Sub

    <Fact>
    Public Sub EachNewEntryIsSentOnceCutAndFoldedAndFromLogoffOnHeldForTheNextStart()
        Dim LongText As String = New String("名"c, 20)
        File.WriteAllText(LogFile, "")
        StartWatcher(True)

        File.AppendAllLines(LogFile, {LogLine(Tomorrow & "120000", "01", "L", "IN", "A1", "S1", "BB1", UserName),
                                      LogLine(Tomorrow & "120001", "01", "E", "XY", "p2", "p3", "p4", UserName),
                                      LogLine(Tomorrow & "120002", "01", "D", "ZZ", "q2", "q3", LongText, LongText),
                                      LogLine(Tomorrow & "120003", "01", "L", "LO", "A4", "S4", "BB4", UserName),
                                      LogLine(Tomorrow & "120004", "01", "L", "IN", "A5", "S5", "BB5", UserName)})

        Dim Sent As String() = {Tomorrow & "|120000|1|L|IN|A1|S1|BB1|" & UserName,
                                Tomorrow & "|120001|1|E||||XYp2p3p4|" & UserName,
                                Tomorrow & "|120002|1|D||||ZZq2q3" & New String("名"c, 13) & "|" & New String("名"c, 16)}
        Assert.True(WaitFor(Function() Stored("L <> 'W'").Count >= 3, 30), "the new entries did not come")
        Threading.Thread.Sleep(5000)
        Assert.Equal(Sent, Stored("L <> 'W'"))

        For Each Name As String In {"dsmStab", "dsmWatcher"}
            Process.GetProcessesByName(Name)(0).Kill()
            Assert.True(WaitFor(Function() Not Running(Name), 10))
        Next
        StartWatcher(False)

        Assert.True(WaitFor(Function() Stored("L <> 'W'").Count = 5, 90), "the held entries were not replayed")
        Assert.Equal(Sent.Concat({Tomorrow & "|120003|1|L|LO|A4|S4|BB4|" & UserName, Tomorrow & "|120004|1|L|IN|A5|S5|BB5|" & UserName}),
                     Stored("L <> 'W'"))
    End Sub

    <Fact>
    Public Sub ABadOrEmptyLineIsPassedOverAndTheEntriesAfterItAreSent()
        File.WriteAllText(LogFile, "")
        StartWatcher(True)

        File.AppendAllLines(LogFile, {"a line that is no entry",
                                      LogLine(Tomorrow & "120000", "01", "L", "IN", "A1", "S1", "BB1", UserName) & ",a sixth field",
                                      "",
                                      LogLine(Tomorrow & "120001", "01", "L", "OT", "A2", "S2", "BB2", UserName)})

        Assert.True(WaitFor(Function() Stored("L = 'L'").Count = 2, 30), "the entries after the bad lines did not come")
        Assert.Equal({Tomorrow & "|120000|1|L|IN|A1|S1|BB1|" & UserName, Tomorrow & "|120001|1|L|OT|A2|S2|BB2|" & UserName}, Stored("L = 'L'"))
    End Sub

    <Fact>
    Public Sub EndRequestRecordsTheUninstallAndEndsTheWatcher()
        StartWatcher(True)

        SetReg(Client, "EndRequest", "1")

        Assert.True(WaitFor(Function() Stored("L = 'U'").Count = 1, 20), "no U entry")
        Assert.True(WaitFor(Function() Not Running("dsmWatcher"), 10))
        Assert.Equal("0", GetReg(Client, "EndRequest"))
    End Sub

    <Fact>
    Public Sub AStoppedSensorIsRecordedAndStartedAgain()
        SetReg(Client, "DriveSensorPath", Path.Combine(Folder, "DriveSensor.exe"))
        Dim Sensor As Process = Start("DriveSensor")
        StartWatcher(True)

        Sensor.Kill()

        Assert.True(WaitFor(Function() Stored("L = 'X'").Count = 1, 60), "no X entry")
        Assert.True(WaitFor(Function() Running("DriveSensor"), 10), "DriveSensor.exe was not started again")
        Assert.Empty(Stored("L = 'W'"))
    End Sub

    <Fact>
    Public Sub AStoppedStabIsRecordedAndStartedAgain()
        StartWatcher(True)
        Dim Stab As Process = Process.GetProcessesByName("dsmStab")(0)

        Stab.Kill()

        Assert.True(WaitFor(Function() Stored("L = 'Z'").Count = 1, 60), "no Z entry")
        Assert.True(WaitFor(Function() Process.GetProcessesByName("dsmStab").Any(Function(Again) Again.Id <> Stab.Id), 10), "dsmStab.exe was not started again")
    End Sub
End Class
