Imports System.IO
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
    Public Sub R1_StoresEachEntryAndEachUserAndMachineOnce()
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
    Public Sub R1_QuotesAreKeptAndNamesCutTo32ShiftJisBytes()
        StartRetriever()
        Dim LongName As String = New String("名"c, 20)

        Assert.Equal("OK", Send("261201,080000,01,L,0000,0000,LG,A,00000000," & LongName & ",o'neil,m'1"))
        Assert.Equal("OK", Send("261201,080001,02,L,0000,0000,LO,A,00000000,BB,o'neil,m'1"))

        Assert.Equal({New String("名"c, 16) & "|o'neil|m'1", "BB|o'neil|m'1"}, Rows("SELECT BB, UU, MM FROM AccessInfo ORDER BY QQ"))
        Assert.Equal({"o'neil"}, Rows("SELECT UserName FROM UserInfo"))
        Assert.Equal({"m'1"}, Rows("SELECT MachineName FROM MachineInfo"))
    End Sub

    <Fact>
    Public Sub R2_AnEntryOfFewerThan12FieldsIsStoredWithEmptyFields()
        StartRetriever()

        Assert.Equal("OK", Send("261216,110000,05,X"))

        Assert.Equal({"2026-12-16 11:00:00|5|X|||"}, Rows("SELECT YMDHMS, QQ, L, FF, UU, MM FROM AccessInfo"))
    End Sub

    <Fact>
    Public Sub R3_TheCleanUpRunsBesideTheServer()
        StartRetriever()

        Assert.True(WaitFor(Function() Running("dsmOldDataCleanUp"), 10))
    End Sub

    <Fact>
    Public Sub R4_EndRequestStopsTheCleanUpAndTheServer()
        StartRetriever()
        Assert.True(WaitFor(Function() Running("dsmOldDataCleanUp"), 10))

        SetReg(Server, "EndRequest", "1")

        Assert.True(WaitFor(Function() Not Running("dsmRetriever"), 20))
        Assert.False(Running("dsmOldDataCleanUp"))
        Assert.Equal({"0", "0"}, {GetReg(Server, "EndRequest"), GetReg(Server, "CleanUpEndRequerst")})
    End Sub

    <Fact>
    Public Sub R5_ThePortComesFromPortNo()
        SetReg(Server, "PortNo", "49321")

        StartRetriever(49321)

        Assert.Equal("OK", Send("261216,110000,05,L,0000,0000,LG,A,00000000,BB,user1,m1", 49321))
        Assert.False(Listening(49200))
    End Sub

    <Fact>
    Public Sub R5_APortNoOutOfRangeGives49200()
        SetReg(Server, "PortNo", "65536")

        StartRetriever(49200)
    End Sub
End Class
