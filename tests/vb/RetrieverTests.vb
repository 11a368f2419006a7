Imports System.IO
Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' dsmRetriever (004), run as the server runs it: setup, then dsmRetriever.exe from the install folder.
''' </summary>
Public Class RetrieverTests
    Implements IDisposable

    Public Sub New()
        Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopAll()
    End Sub

    <Fact>
    Public Sub StoresEachEntryAndEachUserAndMachineOnce()
        StartRetriever()

        For Each Entry As String In {"261201,080000,01,L,0000,0000,LG,A,00000000,BB,user1,m1",
                                     "261202,000000,02,L,0000,0000,IN,A,00000000,BB,user2,m2",
                                     "261203,100000,03,L,0000,0000,LO,A,00000000,BB,user1,m1"}
            Agent(Entry)
            Assert.False(File.Exists(WorkFile), "not answered OK: " & Entry)
        Next

        Assert.Equal({"2026-12-01 08:00:00|LG|user1|m1", "2026-12-02 00:00:00|IN|user2|m2", "2026-12-03 10:00:00|LO|user1|m1"},
                     Rows("SELECT YMDHMS, FF, UU, MM FROM AccessInfo ORDER BY YMDHMS"))
        Assert.Equal({"user1", "user2"}, Rows("SELECT UserName FROM UserInfo ORDER BY UserName"))
        Assert.Equal({"m1", "m2"}, Rows("SELECT MachineName FROM MachineInfo ORDER BY MachineName"))
    End Sub

    <Fact>
    Public Sub QuotesAreKeptAndNamesCutTo32ShiftJisBytes()
        StartRetriever()
        Dim LongName As String = New String("名"c, 20)

        Assert.Equal("OK", Send("261201,080000,01,L,0000,0000,LG,A,00000000," & LongName & ",o'neil,m'1"))
        Assert.Equal("OK", Send("261201,080001,02,L,0000,0000,LO,A,00000000,BB,o'neil,m'1"))

        Assert.Equal({New String("名"c, 16) & "|o'neil|m'1", "BB|o'neil|m'1"}, Rows("SELECT BB, UU, MM FROM AccessInfo ORDER BY QQ"))
        Assert.Equal({"o'neil"}, Rows("SELECT UserName FROM UserInfo"))
        Assert.Equal({"m'1"}, Rows("SELECT MachineName FROM MachineInfo"))
    End Sub

    <Fact>
    Public Sub ConnectionsCloseTogetherAreEachAnsweredAndClosed()
        StartRetriever()
        Dim Clients() As TcpClient = Enumerable.Range(0, 10).Select(
            Function(i) New TcpClient("127.0.0.1", 49200) With {.ReceiveTimeout = 10000}).ToArray()

        For i As Integer = 0 To 9
            Dim Bytes() As Byte = Text.Encoding.UTF8.GetBytes("261216,1000" & i.ToString("00") & ",01,L,0000,0000,LG,A,00000000,BB,user1,m1")
            Clients(i).GetStream().Write(Bytes, 0, Bytes.Length)
        Next

        For Each Connection As TcpClient In Clients
            Dim Answer(4096) As Byte
            Assert.Equal("OK", Text.Encoding.UTF8.GetString(Answer, 0, Connection.GetStream().Read(Answer, 0, Answer.Length)))
            Assert.Equal(0, Connection.GetStream().Read(Answer, 0, Answer.Length))
            Connection.Close()
        Next
        Assert.Equal(10, Rows("SELECT YMD FROM AccessInfo").Count)
    End Sub

    <Fact>
    Public Sub AnEntrySentInPiecesIsStoredWhole()
        StartRetriever()

        Using Connection As New TcpClient("127.0.0.1", 49200) With {.ReceiveTimeout = 10000}, Stream As NetworkStream = Connection.GetStream()
            For Each Piece As String In {"261216,110000,05,L,0000,0000,", "LG,A,00000000,BB,user1,m1"}
                Dim Bytes() As Byte = Text.Encoding.UTF8.GetBytes(Piece)
                Stream.Write(Bytes, 0, Bytes.Length)
                Threading.Thread.Sleep(300)
            Next
            Dim Answer(4096) As Byte
            Assert.Equal("OK", Text.Encoding.UTF8.GetString(Answer, 0, Stream.Read(Answer, 0, Answer.Length)))
        End Using

        Assert.Equal({"LG|BB|user1|m1"}, Rows("SELECT FF, BB, UU, MM FROM AccessInfo"))
    End Sub

    <Fact>
    Public Sub AnEntryThatCannotBeStoredIsNotAnsweredOK()
        StartRetriever()
        Const Entry As String = "261216,110000,05,L,0000,0000,LG,A,00000000,BB,user1,m1"

        File.Delete(DatabaseFile)
        Assert.Equal("NG", Send(Entry))

        Directory.Delete(Path.GetDirectoryName(DatabaseFile), True)
        Assert.Equal("NG", Send(Entry))
    End Sub

    <Fact>
    Public Sub AnEntryOfFewerThan12FieldsIsStoredWithEmptyFields()
        StartRetriever()

        Assert.Equal("OK", Send("261216,110000,05,X"))

        Assert.Equal({"2026-12-16 11:00:00|5|X|||"}, Rows("SELECT YMDHMS, QQ, L, FF, UU, MM FROM AccessInfo"))
    End Sub

    <Fact>
    Public Sub TheCleanUpRunsBesideTheServer()
        StartRetriever()

        Assert.True(WaitFor(Function() Running("dsmOldDataCleanUp"), 10))
    End Sub

    <Fact>
    Public Sub EndRequestStopsTheCleanUpAndTheServer()
        StartRetriever()
        Assert.True(WaitFor(Function() Running("dsmOldDataCleanUp"), 10))

        SetReg(Server, "EndRequest", "1")

        Assert.True(WaitFor(Function() Not Running("dsmRetriever"), 20))
        Assert.False(Running("dsmOldDataCleanUp"))
        Assert.Equal({"0", "0"}, {GetReg(Server, "EndRequest"), GetReg(Server, "CleanUpEndRequerst")})
    End Sub

    <Fact>
    Public Sub ThePortComesFromPortNo()
        SetReg(Server, "PortNo", "49321")

        StartRetriever(49321)

        Assert.Equal("OK", Send("261216,110000,05,L,0000,0000,LG,A,00000000,BB,user1,m1", 49321))
        Assert.False(Listening(49200))
    End Sub

    <Fact>
    Public Sub APortNoOutOfRangeGives49200()
        SetReg(Server, "PortNo", "65536")

        StartRetriever(49200)
    End Sub
End Class
