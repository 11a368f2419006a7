Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Xunit

''' <summary>
''' dsmAgent (003), run as dsmWatcher runs it: one entry in ClientParameter, then dsmAgent.exe.
''' </summary>
Public Class AgentTests
    Implements IDisposable

    Private Const Entry1 As String = "261216,100000,03,L,0000,0000,LG,A,00000000,BB,user1,m1"
    Private Const Entry2 As String = "261216,100500,01,L,0000,0000,IN,A,00000001,BB,user1,m1"
    Private ReadOnly Received As New List(Of String)
    Private Listener As TcpListener

    Public Sub New()
        Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Listener IsNot Nothing Then Listener.Stop()
        StopAll()
    End Sub

    ''' <summary>
    ''' A server on 127.0.0.1:49200 that keeps each entry it receives and answers it; with no
    ''' answer it keeps the connection open and never answers.
    ''' </summary>
    Private Sub Serve(ByVal Answer As String)
        Listener = New TcpListener(IPAddress.Loopback, 49200)
        Listener.Start()
        Dim Server As New Thread(
            Sub()
                Try
                    Do
                        Using Connection As TcpClient = Listener.AcceptTcpClient(), Stream As NetworkStream = Connection.GetStream()
                            Dim Buffer(4096) As Byte
                            SyncLock Received
                                Received.Add(Text.Encoding.UTF8.GetString(Buffer, 0, Stream.Read(Buffer, 0, Buffer.Length)))
                            End SyncLock
                            If Answer Is Nothing Then Thread.Sleep(Timeout.Infinite)
                            Dim Bytes() As Byte = Text.Encoding.UTF8.GetBytes(Answer)
                            Stream.Write(Bytes, 0, Bytes.Length)
                        End Using
                    Loop
                Catch ex As SocketException
                End Try
            End Sub) With {.IsBackground = True}
        Server.Start()
    End Sub

    <Fact>
    Public Sub OnlineSendsQueuedEntriesThenTheNewOneAndClearsTheQueue()
        Serve("OK")
        File.WriteAllText(WorkFile, Entry1 & vbCrLf)

        Agent(Entry2)

        Assert.Equal({Entry1, Entry2}, Received)
        Assert.False(File.Exists(WorkFile))
        Assert.Equal("", GetReg(Client, "ClientParameter"))
        Assert.Equal({"261216", "100500", "01"}, {GetReg(User, "BaseDate"), GetReg(User, "BaseTime"), GetReg(User, "BaseSeqNo")})
    End Sub

    <Fact>
    Public Sub ProgramStopEntriesLeaveTheWatermark()
        Serve("OK")
        Agent(Entry1)

        Agent("261216,110000,00,Y,0000,0000,Y1,,00000000,,user1,m1")

        Assert.Equal(2, Received.Count)
        Assert.Equal({"261216", "100000", "03"}, {GetReg(User, "BaseDate"), GetReg(User, "BaseTime"), GetReg(User, "BaseSeqNo")})
    End Sub

    <Fact>
    Public Sub WithNoServerTheEntryIsQueuedAndTheClientGoesOffline()
        Agent(Entry1)

        Assert.Equal(Entry1, File.ReadAllText(WorkFile).Trim(ChrW(&HFEFF), ChrW(13), ChrW(10)))
        Assert.Equal("1", GetReg(User, "ErrFlag"))
        Assert.InRange(Date.Parse(GetReg(User, "ErrTime")), Now.AddMinutes(-1), Now)
        Assert.Equal("Offline", GetReg(Client, "Mode"))
    End Sub

    <Theory>
    <InlineData("NG")>
    <InlineData(Nothing)>
    Public Sub AnAnswerOtherThanOKOrNoneQueuesAsWhenTheServerIsAway(ByVal Answer As String)
        Serve(Answer)

        Agent(Entry1)

        Assert.Equal({Entry1}, Received)
        Assert.Contains(Entry1, File.ReadAllText(WorkFile))
        Assert.Equal("Offline", GetReg(Client, "Mode"))
    End Sub

    <Fact>
    Public Sub OfflineQueuesUntilIntvlMinutesAfterErrTimeThenSendsAll()
        Serve("OK")
        SetReg(Client, "Mode", "Offline")
        SetReg(User, "ErrFlag", "1")
        SetReg(User, "ErrTime", Now.ToString())

        Agent(Entry1)
        Assert.Empty(Received)
        Assert.Equal("Offline", GetReg(Client, "Mode"))

        SetReg(User, "ErrTime", Now.AddMinutes(-2).ToString())
        Agent(Entry2)
        Assert.Equal({Entry1, Entry2}, Received)
        Assert.Equal("Online", GetReg(Client, "Mode"))
        Assert.Equal("0", GetReg(User, "ErrFlag"))
        Assert.False(File.Exists(WorkFile))
    End Sub

    <Theory>
    <InlineData("Local")>
    <InlineData("Unknown")>
    Public Sub LocalOrAnUnknownModeOnlyQueues(ByVal Mode As String)
        Serve("OK")
        SetReg(Client, "Mode", Mode)

        Agent(Entry1)
        Agent(Entry2)

        Assert.Empty(Received)
        Assert.Equal({Entry1, Entry2}, File.ReadAllLines(WorkFile).Select(Function(Line) Line.Trim(ChrW(&HFEFF))))
        Assert.Equal("Local", GetReg(Client, "Mode"))
    End Sub
End Class
