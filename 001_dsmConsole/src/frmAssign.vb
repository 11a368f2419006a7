''' <summary>
''' Designation of the users, or the machines, that a designation tab lists. Kind 1: the chosen
''' entries, with no section; kind 2: the entries of one section; kind 3: every section, section
''' by section. On OK, Kind, the entry table (UserTbl or MachineTbl, 1 to EntryCnt), the section
''' table (SectionTbl, 1 to SectionCnt) and Choice (kind and targets) hold what was chosen.
''' </summary>
Public Class frmAssign
    Private ReadOnly Machines As Boolean
    Friend Kind As Integer
    Friend Choice As String
    Friend UserTbl() As UserInfo_STR
    Friend MachineTbl() As MachineInfo_STR
    Friend EntryCnt As Integer
    Friend SectionTbl() As SectionInfo_STR
    Friend SectionCnt As Integer

    Public Sub New(ByVal Machines As Boolean)
        InitializeComponent()
        Me.Machines = Machines
        lblEntry.Text = If(Machines, "マシン", "ユーザ")
        Me.Text = lblEntry.Text & "指定"
    End Sub

    '指定先の候補（UserInfo または MachineInfo）と部署（SectionInfo）を読み出す
    Private Sub frmAssign_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Table As String = If(Machines, "MachineInfo", "UserInfo")
        Dim RdCnt, j As Integer

        If Not DBOpen(cn1, DBName, DBPath, "080") Then
            End
        End If
        If Not RecordCountGet(cn1, cmd1, dr1, DBName, Table, "", EntryCnt, "081") Then
            End
        End If
        ReDim UserTbl(EntryCnt)
        ReDim MachineTbl(EntryCnt)
        RdCnt = 0
        For j = 1 To EntryCnt
            If Not RecordGet(cn1, cmd1, dr1, DBName, Table, "", RdCnt, "082") Then
                End
            End If
            If Machines Then
                MachineTbl(j).MachineName = dr1("MachineName").ToString
                MachineTbl(j).SectionCode = Val(dr1("SectionCode").ToString)
            Else
                UserTbl(j).UserName = dr1("UserName").ToString
                UserTbl(j).SectionCode = Val(dr1("SectionCode").ToString)
            End If
            clbEntry.Items.Add(dr1(If(Machines, "MachineName", "UserName")).ToString)
        Next

        If Not RecordCountGet(cn1, cmd1, dr1, DBName, "SectionInfo", "", SectionCnt, "083") Then
            End
        End If
        ReDim SectionTbl(SectionCnt)
        RdCnt = 0
        For j = 1 To SectionCnt
            If Not RecordGet(cn1, cmd1, dr1, DBName, "SectionInfo", "", RdCnt, "084") Then
                End
            End If
            SectionTbl(j).SectionID = Val(dr1("SectionID").ToString)
            SectionTbl(j).SectionName = dr1("SectionName").ToString
            lbSection.Items.Add(SectionTbl(j).SectionName)
        Next

        If Not DBClose(cn1, "085") Then
            End
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim Targets As New List(Of String)
        Dim KindName As String

        If rbKind1.Checked Then
            If clbEntry.CheckedIndices.Count = 0 Then
                MsgBox(lblEntry.Text & "を指定してください。", MsgBoxStyle.OkOnly, "dsmConsole")
                Exit Sub
            End If
            '選んだものだけを前に詰める
            Kind = 1
            KindName = rbKind1.Text
            EntryCnt = 0
            For Each i As Integer In clbEntry.CheckedIndices
                EntryCnt = EntryCnt + 1
                UserTbl(EntryCnt) = UserTbl(i + 1)
                MachineTbl(EntryCnt) = MachineTbl(i + 1)
                Targets.Add(clbEntry.Items(i).ToString)
            Next
            SectionCnt = 0
        ElseIf rbKind2.Checked Then
            If lbSection.SelectedIndex < 0 Then
                MsgBox("部署を指定してください。", MsgBoxStyle.OkOnly, "dsmConsole")
                Exit Sub
            End If
            Kind = 2
            KindName = rbKind2.Text
            SectionTbl(1) = SectionTbl(lbSection.SelectedIndex + 1)
            SectionCnt = 1
            Targets.Add(SectionTbl(1).SectionName)
        Else
            Kind = 3
            KindName = rbKind3.Text
            Targets.AddRange(lbSection.Items.Cast(Of String)())
        End If
        Choice = KindName & "<" & String.Join(",", Targets) & ">"
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
