Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The entries the console lists, stored by dsmRetriever: per month back from this one, the time,
''' kind, operation, user and machine. The test config sets WarningCount to 5.
''' </summary>
Public Class StoredEntries
    Public Shared ReadOnly Entries(,) As Object = {
        {0, "080000", "L", "LG", "user1", "m1"}, {0, "080100", "L", "IN", "user2", "m2"}, {0, "080200", "L", "OT", "user1", "m2"},
        {0, "080300", "X", "X1", "user2", "m1"}, {0, "080400", "L", "LO", "user3", "m3"}, {0, "080500", "E", "", "user3", "m1"},
        {1, "090000", "L", "AD", "user1", "m1"}, {1, "090100", "Y", "Y1", "user2", "m2"}, {11, "100000", "L", "DL", "user3", "m3"},
        {12, "100000", "W", "W1", "user1", "m1"}, {23, "100000", "Z", "Z1", "user2", "m2"}, {30, "100000", "U", "U1", "user3", "m3"}}

    Public Sub New()
        Reset()
        StartRetriever()
        For i As Integer = 0 To Entries.GetUpperBound(0)
            Dim Day As Date = New Date(Now.Year, Now.Month, 1).AddMonths(-CInt(Entries(i, 0)))
            Assert.Equal("OK", Send(Day.ToString("yyMMdd") & "," & Entries(i, 1) & ",01," & Entries(i, 2) & ",0000,0000," &
                                    Entries(i, 3) & ",A,00000000,BB," & Entries(i, 4) & "," & Entries(i, 5)))
        Next
        StopAll()
        'No screen writes SectionInfo: the sections and the users' and machines' sections are put in directly.
        For Each Sql As String In {"INSERT INTO SectionInfo (SectionID, SectionName) VALUES (1, '総務部'), (2, '開発部')",
                                   "UPDATE UserInfo SET SectionCode = CASE UserName WHEN 'user2' THEN 2 ELSE 1 END",
                                   "UPDATE MachineInfo SET SectionCode = CASE MachineName WHEN 'm1' THEN 1 ELSE 2 END"}
            Rows(Sql)
        Next
    End Sub
End Class

''' <summary>
''' dsmConsole (001): its window, driven through its own controls as its user drives them.
''' </summary>
Public Class ConsoleTests
    Implements IClassFixture(Of StoredEntries), IDisposable

    Private ReadOnly Console As New dsmConsole.frmConsole

    Public Sub New(ByVal Stored As StoredEntries)
        Console.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Console.Dispose()
    End Sub

    Private Function Find(Of T As Control)(ByVal Name As String) As T
        Return CType(Console.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>
    ''' Presses a button and answers each box or dialog it opens in turn: a DialogResult closes it
    ''' with that result, an action works it. Gives how many it opened.
    ''' </summary>
    Private Function Press(ByVal Name As String, ByVal ParamArray Answers() As Object) As Integer
        Dim Pending As New Queue(Of Object)(Answers)
        Dim Shown As New HashSet(Of Form)
        Using Answerer As New Timer With {.Interval = 100}
            AddHandler Answerer.Tick,
                Sub()
                    For Each Box As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If Box Is Console OrElse Not Box.Visible OrElse Not Shown.Add(Box) Then Continue For
                        Dim Answer As Object = Pending.Dequeue()
                        If TypeOf Answer Is DialogResult Then Box.DialogResult = CType(Answer, DialogResult) Else CType(Answer, Action(Of Form))(Box)
                    Next
                End Sub
            Answerer.Start()
            Find(Of Button)(Name).PerformClick()
        End Using
        Application.DoEvents()
        Return Shown.Count
    End Function

    ''' <summary>
    ''' Shows the list of a tab for a period (CB1 entry) and gives its lines.
    ''' </summary>
    Private Function List(ByVal TabIndex As Integer, ByVal Period As Integer, ByVal ListName As String) As String()
        Find(Of TabControl)("Tab").SelectedIndex = TabIndex
        Find(Of ComboBox)("CB1").SelectedIndex = Period
        Press("btnReRead", DialogResult.Yes)
        Return Find(Of ListBox)(ListName).Items.Cast(Of String)().ToArray()
    End Function

    Private Shared Function Columns(ByVal Line As String) As String()
        Return Line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ''' <summary>
    ''' The user and machine of each line (the columns after the date and time).
    ''' </summary>
    Private Shared Function UsersAndMachines(ByVal Lines() As String) As String()
        Return Lines.Select(Function(Line) String.Join(" ", Columns(Line).Skip(2).Take(2))).ToArray()
    End Function

    Private Function Label(ByVal Name As String) As String
        Return Find(Of Label)(Name).Text
    End Function

    <Fact>
    Public Sub OpensWithThePeriodEndingInThisMonth()
        Assert.Equal({Now.Year.ToString(), Now.Month.ToString(), Now.Year.ToString(), Now.Month.ToString()},
                     {Label("lbToY"), Label("lbToM"), Label("lbFromY"), Label("lbFromM")})
        Assert.Equal(0, Find(Of ComboBox)("CB1").SelectedIndex)
    End Sub

    <Fact>
    Public Sub ThePeriodComesFromCB1AndTheToButtons()
        Dim Expected() As Integer = {6, 8, 8, 8, 8, 8, 8, 8, 8, 8, 8, 9, 11, 12}
        For Period As Integer = 0 To 13
            Assert.Equal(Expected(Period), List(0, Period, "lbIchiran").Length)
            If Period < 13 Then
                Dim From As Date = New Date(Now.Year, Now.Month, 1).AddMonths(-If(Period = 12, 23, Period))
                Assert.Equal({From.Year.ToString(), From.Month.ToString()}, {Label("lbFromY"), Label("lbFromM")})
            End If
        Next
        Assert.False(Find(Of Label)("lbFromY").Visible)

        For Month As Integer = 1 To Now.Month
            Press("BtnMDwn")
        Next
        Assert.Equal({(Now.Year - 1).ToString(), "12"}, {Label("lbToY"), Label("lbToM")})
        Press("btnMUp")
        Assert.Equal({Now.Year.ToString(), "1"}, {Label("lbToY"), Label("lbToM")})
        Press("btnYUp")
        Press("btnYDwn")
        Press("btnYDwn")
        Assert.Equal({(Now.Year - 1).ToString(), "1"}, {Label("lbToY"), Label("lbToM")})

        Dim LastMonth As Date = Now.AddMonths(-1)
        For Month As Integer = 2 To LastMonth.Month + 12 * (LastMonth.Year - Now.Year + 1)
            Press("btnMUp")
        Next
        Assert.Equal(2, List(0, 0, "lbIchiran").Length)
        Assert.Equal({LastMonth.Year.ToString(), LastMonth.Month.ToString()}, {Label("lbFromY"), Label("lbFromM")})
    End Sub

    <Fact>
    Public Sub AllOperationsSortedByDateThenByUserOrMachine()
        Assert.Equal({"user1 m1", "user2 m2", "user1 m2", "user2 m1", "user3 m3", "user3 m1"}, UsersAndMachines(List(0, 0, "lbIchiran")))
        Find(Of CheckBox)("chkIUS").Checked = True
        Assert.Equal({"user1 m1", "user1 m2", "user2 m2", "user2 m1", "user3 m3", "user3 m1"}, UsersAndMachines(List(0, 0, "lbIchiran")))
        Find(Of CheckBox)("chkIMS").Checked = True
        Assert.Equal({"user1 m1", "user1 m2", "user2 m1", "user2 m2", "user3 m1", "user3 m3"}, UsersAndMachines(List(0, 0, "lbIchiran")))
        Find(Of CheckBox)("chkIUS").Checked = False
        Assert.Equal({"user1 m1", "user2 m1", "user3 m1", "user2 m2", "user1 m2", "user3 m3"}, UsersAndMachines(List(0, 0, "lbIchiran")))
    End Sub

    <Fact>
    Public Sub AnsweringNoStopsTheListAtWarningCount()
        Assert.Equal(2, Press("btnReRead", DialogResult.No, DialogResult.OK))
        Assert.Equal(5, Find(Of ListBox)("lbIchiran").Items.Count)

        Assert.Equal(1, Press("btnReRead", DialogResult.Yes))
        Assert.Equal(6, Find(Of ListBox)("lbIchiran").Items.Count)
    End Sub

    <Fact>
    Public Sub ByOperation()
        Find(Of ComboBox)("CBOP").Text = "ログオン"
        Assert.Equal({"user1 m1"}, UsersAndMachines(List(3, 13, "lbOP")))
        Find(Of ComboBox)("CBOP").Text = "DriveSensor終了"
        Assert.Equal({"user2 m1"}, UsersAndMachines(List(3, 13, "lbOP")))
        Find(Of ComboBox)("CBOP").Text = "その他"
        Dim Lines() As String = List(3, 13, "lbOP")
        Assert.Equal({"user3 m1"}, UsersAndMachines(Lines))
        Assert.Contains("その他", Lines(0))
    End Sub

    <Fact>
    Public Sub AnOperationNotInTheListIsRefusedAndNothingRead()
        Find(Of ComboBox)("CBOP").Text = "ログオン"
        List(3, 13, "lbOP")
        Find(Of ComboBox)("CBOP").Text = "unknown"

        Assert.Equal(2, Press("btnReRead", DialogResult.Yes, DialogResult.OK))
        Assert.Equal(1, Find(Of ListBox)("lbOP").Items.Count)
    End Sub

    <Fact>
    Public Sub LogonAndLogoffOnly()
        Dim Lines() As String = List(6, 13, "lbLogin")
        Assert.Equal({"user1 m1", "user3 m3"}, UsersAndMachines(Lines))
        Assert.Contains("ログオン", Lines(0))
        Assert.Contains("ログオフ", Lines(1))
    End Sub

    <Fact>
    Public Sub ProgramStopsOnly()
        Dim Lines() As String = List(7, 13, "lbP")
        Assert.Equal({"user2 m2", "user1 m1", "user2 m2", "user2 m1"}, UsersAndMachines(Lines))
        Assert.Equal({"稼動監視プログラム終了", "DriveSensor存在せず", "dsmWatcher終了", "DriveSensor終了"}, Lines.Select(Function(Line) Columns(Line)(4)))
    End Sub

    ''' <summary>
    ''' Works the designation dialog: the kind (1-3), the chosen entries (kind 1) or section
    ''' (kind 2), then OK.
    ''' </summary>
    Private Shared Function Choose(ByVal Kind As Integer, ByVal ParamArray Targets() As String) As Action(Of Form)
        Return Sub(Dialog)
                   CType(Dialog.Controls.Find("rbKind" & Kind, True)(0), RadioButton).Checked = True
                   Dim Entries As CheckedListBox = CType(Dialog.Controls.Find("clbEntry", True)(0), CheckedListBox)
                   For Each Target As String In Targets
                       If Kind = 1 Then Entries.SetItemChecked(Entries.Items.IndexOf(Target), True)
                       If Kind = 2 Then CType(Dialog.Controls.Find("lbSection", True)(0), ListBox).SelectedItem = Target
                   Next
                   CType(Dialog.Controls.Find("btnOK", True)(0), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' The section ("-" where the kind has none), user and machine of each line of a designation tab.
    ''' </summary>
    Private Function Designated(ByVal TabIndex As Integer, ByVal ListName As String) As String()
        Return List(TabIndex, 13, ListName).Select(
            Function(Line)
                Dim Column() As String = Columns(Line)
                Dim Section As String = If(Column(0).Contains("/"), "-", Column(0))
                Dim User As Integer = If(Section = "-", 2, 3)
                Return Section & " " & Column(User) & " " & Column(User + 1)
            End Function).ToArray()
    End Function

    <Fact>
    Public Sub ByDesignatedUsers()
        Find(Of TabControl)("Tab").SelectedIndex = 1
        Press("ButtonUserAssign", Choose(1, "user1", "user3"))
        Assert.Equal({"- user3 m3", "- user1 m1", "- user3 m3", "- user1 m1", "- user1 m1", "- user1 m2", "- user3 m3", "- user3 m1"},
                     Designated(1, "lbUIchiran"))

        Press("ButtonUserAssign", Choose(2, "開発部"))
        Assert.Equal({"開発部 user2 m2", "開発部 user2 m2", "開発部 user2 m2", "開発部 user2 m1"}, Designated(1, "lbUIchiran"))

        Press("ButtonUserAssign", Choose(3))
        Assert.Equal({"総務部 user3 m3", "総務部 user1 m1", "総務部 user3 m3", "総務部 user1 m1", "総務部 user1 m1", "総務部 user1 m2",
                      "総務部 user3 m3", "総務部 user3 m1", "開発部 user2 m2", "開発部 user2 m2", "開発部 user2 m2", "開発部 user2 m1"},
                     Designated(1, "lbUIchiran"))
    End Sub

    <Fact>
    Public Sub ByDesignatedMachines()
        Find(Of TabControl)("Tab").SelectedIndex = 2
        Press("ButtonMachineAssign", Choose(1, "m2"))
        Assert.Equal({"- user2 m2", "- user2 m2", "- user2 m2", "- user1 m2"}, Designated(2, "lbMIchiran"))

        Press("ButtonMachineAssign", Choose(2, "総務部"))
        Assert.Equal({"総務部 user1 m1", "総務部 user1 m1", "総務部 user1 m1", "総務部 user2 m1", "総務部 user3 m1"}, Designated(2, "lbMIchiran"))

        Press("ButtonMachineAssign", Choose(3))
        Assert.Equal({"総務部 user1 m1", "総務部 user1 m1", "総務部 user1 m1", "総務部 user2 m1", "総務部 user3 m1", "開発部 user3 m3", "開発部 user2 m2",
                      "開発部 user3 m3", "開発部 user2 m2", "開発部 user2 m2", "開発部 user1 m2", "開発部 user3 m3"}, Designated(2, "lbMIchiran"))
        Assert.Equal("指定種別<指定先>：全部署<総務部,開発部>", Label("lblMachineAssign"))
    End Sub

    <Fact>
    Public Sub ByDesignatedUsersAndOperation()
        Find(Of TabControl)("Tab").SelectedIndex = 4
        Find(Of ComboBox)("CBOPU").Text = "DriveSensor終了"
        Press("ButtonOPUserAssign", Choose(1, "user2"))
        Assert.Equal({"- user2 m1"}, Designated(4, "lbOPUIchiran"))

        Find(Of ComboBox)("CBOPU").Text = "ログオン"
        Press("ButtonOPUserAssign", Choose(3))
        Assert.Equal({"総務部 user1 m1"}, Designated(4, "lbOPUIchiran"))
        Assert.Equal("指定種別<指定先>：全部署<総務部,開発部>", Label("lblOPUserAssign"))
    End Sub

    <Fact>
    Public Sub ByDesignatedMachinesAndOperation()
        Find(Of TabControl)("Tab").SelectedIndex = 5
        Find(Of ComboBox)("CBOPM").Text = "ログオフ"
        Press("ButtonOPMachineAssign", Choose(2, "開発部"))
        Assert.Equal({"開発部 user3 m3"}, Designated(5, "lbOPMIchiran"))

        Find(Of ComboBox)("CBOPM").Text = "その他"
        Press("ButtonOPMachineAssign", Choose(1, "m1"))
        Assert.Equal({"- user3 m1"}, Designated(5, "lbOPMIchiran"))
        Assert.Equal("指定種別<指定先>：個別指定<m1>", Label("lblOPMachineAssign"))
    End Sub

    <Fact>
    Public Sub TheDesignationIsShownAndCancelKeepsIt()
        Find(Of TabControl)("Tab").SelectedIndex = 1
        Press("ButtonUserAssign", Choose(1, "user1", "user3"))
        Assert.Equal("指定種別<指定先>：個別指定<user1,user3>", Label("lblUserAssign"))
        Press("ButtonUserAssign", Choose(2, "開発部"))
        Assert.Equal("指定種別<指定先>：部署指定<開発部>", Label("lblUserAssign"))

        Press("ButtonUserAssign", DialogResult.Cancel)
        Assert.Equal("指定種別<指定先>：部署指定<開発部>", Label("lblUserAssign"))
        Assert.Equal(4, Designated(1, "lbUIchiran").Length)
    End Sub
End Class

''' <summary>
''' dsmConsole (001) as a program: started from the install folder, ended as its user ends it.
''' </summary>
Public Class ConsoleProgramTests
    <Fact>
    Public Sub TheMenuAndTheButtonEndTheConsole()
        'ファイル(F) - 終了(X), then the 終了 button at the bottom left of the window
        For Each Steps As String() In {({"key --window {0} alt+f", "key --window {0} x"}), ({"mousemove --window {0} 70 443 click 1"})}
            Using Program As Process = Start("dsmConsole")
                Dim Window As String = ""
                Assert.True(WaitFor(Function() XDoTool("search --name ""Drive Sensor Management Console""", Window), 20))
                For Each [Step] As String In Steps
                    Threading.Thread.Sleep(2000)
                    XDoTool(String.Format([Step], Window), Nothing)
                Next
                Assert.True(Program.WaitForExit(10000), Steps.Last())
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Acts on the display as a user does (xdotool); gives whether it succeeded, and what it printed.
    ''' </summary>
    Private Shared Function XDoTool(ByVal Arguments As String, ByRef Output As String) As Boolean
        Using Tool As Process = Process.Start(New ProcessStartInfo("xdotool", Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Output = Tool.StandardOutput.ReadToEnd().Split(ChrW(10))(0)
            Tool.WaitForExit()
            Return Tool.ExitCode = 0
        End Using
    End Function
End Class
