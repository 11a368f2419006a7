Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Mono.Data.Sqlite
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the programs of the install folder, started as their users start them,
''' and the settings files and database that setup.sh makes.
''' </summary>
Public Module Install
    Public ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."))
    Public ReadOnly Folder As String = Path.Combine(Root, "install")
    Public ReadOnly Data As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    Public ReadOnly UserName As String = Environment.UserName
    Public ReadOnly LogFile As String = Path.Combine(Data, "DriveSensor", "logLI." & UserName)
    Public ReadOnly WorkFile As String = Path.Combine(Data, "DriveSensorManagement", "Client", "Work_SendData_" & UserName)
    Public ReadOnly DatabaseFile As String = Path.Combine(Data, "DriveSensorManagement", "dsmDatabase.dsm")
    'Settings keys
    Public Const Client As String = "Software/DriveSensorManagement/Client"
    Public ReadOnly User As String = Client & "/" & UserName
    Public Const Server As String = "Software/DriveSensorManagement/Server"
    Private ReadOnly Programs() As String = {"dsmWatcher", "dsmStab", "dsmAgent", "dsmRetriever", "dsmOldDataCleanUp", "dsmConsole", "DriveSensor"}

    ''' <summary>
    ''' Ends the programs, then makes the data folders, settings and database afresh with setup.sh.
    ''' </summary>
    Public Sub Reset()
        StopAll()
        For Each Dir As String In {"Software/DriveSensorManagement", "DriveSensorManagement", "DriveSensor"}
            If Directory.Exists(Path.Combine(Data, Dir)) Then Directory.Delete(Path.Combine(Data, Dir), True)
        Next
        Using Setup As Process = Process.Start(New ProcessStartInfo(Path.Combine(Root, "setup.sh")) With {.UseShellExecute = False})
            Setup.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' Ends every program of the product that runs, the ones the programs started included.
    ''' </summary>
    Public Sub StopAll()
        For Each Name As String In Programs
            For Each Running As Process In Process.GetProcessesByName(Name)
                Try
                    Running.Kill()
                    Running.WaitForExit()
                Catch ex As InvalidOperationException
                End Try
            Next
        Next
        'A killed program whose parent was killed too stays listed until the system reaps it.
        Assert.True(WaitFor(Function() Not Programs.Any(AddressOf Running), 30), "a program did not end")
    End Sub

    ''' <summary>
    ''' Starts a program from the install folder, as its start command does.
    ''' </summary>
    Public Function Start(ByVal Name As String) As Process
        Dim Info As New ProcessStartInfo(Path.Combine(Folder, Name & ".exe")) With {.WorkingDirectory = Folder, .UseShellExecute = False}
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        Info.EnvironmentVariables("MONO_MANAGED_WATCHER") = "1"
        Return Process.Start(Info)
    End Function

    ''' <summary>
    ''' Runs a program from the install folder to its end.
    ''' </summary>
    Public Sub Run(ByVal Name As String)
        Using Program As Process = Start(Name)
            Assert.True(Program.WaitForExit(60000), Name & " did not end")
        End Using
    End Sub

    Public Function Running(ByVal Name As String) As Boolean
        Return Process.GetProcessesByName(Name).Length > 0
    End Function

    Public Function WaitFor(ByVal Condition As Func(Of Boolean), ByVal Seconds As Integer) As Boolean
        Dim Limit As Date = Now.AddSeconds(Seconds)
        Do Until Condition()
            If Now > Limit Then Return False
            Thread.Sleep(250)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Reads a value of a settings file ([REG] section of key.sreg).
    ''' </summary>
    Public Function GetReg(ByVal Key As String, ByVal Name As String) As String
        Dim File As String = Path.Combine(Data, Key & ".sreg")
        If Not IO.File.Exists(File) Then Return ""
        For Each Line As String In IO.File.ReadAllLines(File)
            Dim Pair() As String = Line.Split(New Char() {"="c}, 2)
            If Pair.Length = 2 AndAlso Pair(0).Trim().Equals(Name, StringComparison.OrdinalIgnoreCase) Then Return Pair(1).Trim()
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Sets a value of a settings file; the new file replaces the old one at once, so that a
    ''' program reading it meanwhile sees the one or the other.
    ''' </summary>
    Public Sub SetReg(ByVal Key As String, ByVal Name As String, ByVal Value As String)
        Dim File As String = Path.Combine(Data, Key & ".sreg")
        Dim Lines As List(Of String) = IO.File.ReadAllLines(File).Where(
            Function(Line) Not Line.Split("="c)(0).Trim().Equals(Name, StringComparison.OrdinalIgnoreCase)).ToList()
        If Not Lines.Contains("[REG]") Then Lines.Insert(0, "[REG]")
        Lines.Add(Name & "=" & Value)
        IO.File.WriteAllLines(File & ".new", Lines)
        IO.File.Replace(File & ".new", File, Nothing)
    End Sub

    ''' <summary>
    ''' The rows of a query on the server's database, each as its columns joined by "|"; a date
    ''' column as yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    Public Function Rows(ByVal Sql As String) As List(Of String)
        Dim Result As New List(Of String)
        Using Connection As New SqliteConnection("Data Source=" & DatabaseFile & ";Default Timeout=30")
            Connection.Open()
            Using Command As New SqliteCommand(Sql, Connection), Reader As SqliteDataReader = Command.ExecuteReader()
                While Reader.Read()
                    Result.Add(String.Join("|", Enumerable.Range(0, Reader.FieldCount).Select(
                        Function(i) If(TypeOf Reader.GetValue(i) Is Date, CDate(Reader.GetValue(i)).ToString("yyyy-MM-dd HH:mm:ss"), Reader.GetValue(i).ToString()))))
                End While
            End Using
        End Using
        Return Result
    End Function

    ''' <summary>
    ''' Starts the server and waits until it takes entries.
    ''' </summary>
    Public Sub StartRetriever(Optional ByVal Port As Integer = 49200)
        Start("dsmRetriever").Dispose()
        Assert.True(WaitFor(Function() Listening(Port) And Running("dsmOldDataCleanUp"), 20), "dsmRetriever does not listen on " & Port)
    End Sub

    Public Function Listening(ByVal Port As Integer) As Boolean
        Try
            Using Probe As New TcpClient("127.0.0.1", Port)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends one entry to the server as a plain TCP client, as dsmAgent does, and returns the answer.
    ''' </summary>
    Public Function Send(ByVal Entry As String, Optional ByVal Port As Integer = 49200) As String
        Using Connection As New TcpClient("127.0.0.1", Port) With {.ReceiveTimeout = 30000}, Stream As NetworkStream = Connection.GetStream()
            Dim Bytes() As Byte = Text.Encoding.UTF8.GetBytes(Entry)
            Stream.Write(Bytes, 0, Bytes.Length)
            Dim Answer(4096) As Byte
            Return Text.Encoding.UTF8.GetString(Answer, 0, Stream.Read(Answer, 0, Answer.Length))
        End Using
    End Function

    ''' <summary>
    ''' Hands one entry to dsmAgent through ClientParameter, as dsmWatcher does, and runs it.
    ''' </summary>
    Public Sub Agent(ByVal Entry As String)
        SetReg(Client, "ClientParameter", Entry)
        Run("dsmAgent")
    End Sub
End Module
