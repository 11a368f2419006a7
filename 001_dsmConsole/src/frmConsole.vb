' Lists rows of the AccessInfo table for a chosen month range, with one tab per kind of listing:
' all rows, rows per designated user or machine, rows of one operation kind overall or per user or
' machine, logons and logoffs, and rows whose L is W, X, Y or Z. btnReRead_Click builds a WHERE
' condition from DateSQL plus the tab's own terms and passes it to DataEdit, which counts the
' matching rows and reads them into the shared AccessInfoTbl. On the designation tabs DataEdit is
' called once per user or machine, and each call appends to the same table. DataDisp then sorts
' the rows with TBLSort and writes one DispEdit line per row into the tab's list, and TermSave
' records the period for that tab. The period ends at the year and month moved by the arrow
' buttons, and CB1Edit derives its start from CB1's index. AccessInfoTblCount must be reset to 0
' before the first DataEdit of a listing, and StopSw, IMSort, IUSort and SelectSection must be set
' before the reads they steer.
Option Strict Off
Option Explicit On
Partial Public Class frmConsole
	Inherits System.Windows.Forms.Form

    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' DateSQL reads the from year and month as the text of lbFromY and lbFromM, and while they are
    ''' hidden it leaves out the lower date bound.
    ''' </summary>
    Friend WithEvents lbFromM As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbFromY As System.Windows.Forms.Label
    ''' <summary>
    ''' The index picks the period length: an index n below 12 spans n+1 months ending at the to
    ''' month, 12 spans 24 months, and 13 has no start.
    ''' </summary>
    Friend WithEvents CB1 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' SelectedIndex 0 to 7 picks the branch in btnReRead_Click and the SortSw given to DataDisp,
    ''' and index plus 1 is the slot TermSave writes.
    ''' </summary>
    Friend WithEvents Tab As System.Windows.Forms.TabControl
    Friend WithEvents lbIchiran As System.Windows.Forms.ListBox
    Friend WithEvents lbUIchiran As System.Windows.Forms.ListBox
    Friend WithEvents lbMIchiran As System.Windows.Forms.ListBox
    ''' <summary>
    ''' Each tab has a machine-sort (…MS) and user-sort (…US) check box, copied into IMSort and
    ''' IUSort before its listing is read; TBLSort then orders by MM and UU accordingly.
    ''' </summary>
    Friend WithEvents chkIMS As System.Windows.Forms.CheckBox
    Friend WithEvents chkIUS As System.Windows.Forms.CheckBox
    Friend WithEvents chkUIUS As System.Windows.Forms.CheckBox
    Friend WithEvents chkUIMS As System.Windows.Forms.CheckBox
    Friend WithEvents chkMIUS As System.Windows.Forms.CheckBox
    Friend WithEvents chkMIMS As System.Windows.Forms.CheckBox
    Friend WithEvents lbOP As System.Windows.Forms.ListBox
    ''' <summary>
    ''' CBOP, CBOPU and CBOPM give the operation kind as display text, and btnReRead_Click matches
    ''' that text exactly, so any other text stops the read with a message.
    ''' </summary>
    Friend WithEvents CBOP As System.Windows.Forms.ComboBox
    Friend WithEvents chkUOP As System.Windows.Forms.CheckBox
    Friend WithEvents chkMOP As System.Windows.Forms.CheckBox
    Friend WithEvents chkOPUIUS As System.Windows.Forms.CheckBox
    Friend WithEvents chkOPUIMS As System.Windows.Forms.CheckBox
    Friend WithEvents lbOPUIchiran As System.Windows.Forms.ListBox
    Friend WithEvents CBOPU As System.Windows.Forms.ComboBox
    Friend WithEvents CBOPM As System.Windows.Forms.ComboBox
    Friend WithEvents chkOPMIUS As System.Windows.Forms.CheckBox
    Friend WithEvents chkOPMIMS As System.Windows.Forms.CheckBox
    Friend WithEvents lbOPMIchiran As System.Windows.Forms.ListBox
    Friend WithEvents chkLUS As System.Windows.Forms.CheckBox
    Friend WithEvents chkLMS As System.Windows.Forms.CheckBox
    Friend WithEvents lbLogin As System.Windows.Forms.ListBox
    Friend WithEvents chkPUS As System.Windows.Forms.CheckBox
    Friend WithEvents chkPMS As System.Windows.Forms.CheckBox
    Friend WithEvents lbP As System.Windows.Forms.ListBox

	'項目: メニュー
	Private Sub 終了XToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 終了XToolStripMenuItem.Click, Button1.Click
		End
	End Sub
	
	''' <summary>
	''' Derives DispFromY and DispFromM from DispToY, DispToM and CB1's index, and shows them. It
	''' must run after any change of the to month, as the load and arrow handlers do.
	''' </summary>
	Private Sub CB1Edit()
		' Index 13 is the open-ended period: the from labels are hidden so DateSQL omits the lower
		' bound, and the from fields are set to 1900/1.
		If CB1.SelectedIndex = 13 Then
			lbFromY.Visible = False
			Label2.Visible = False
			lbFromM.Visible = False
			Label3.Text = "　～"
			DispFromY = 1900
			DispFromM = 1
		Else
			lbFromY.Visible = True
			Label2.Visible = True
			lbFromM.Visible = True
            Label3.Text = "月～"
            If CB1.SelectedIndex <> 12 Then
                ' Index n steps back n months: with 2024/3 and index 5, 3 − 5 = −2 wraps to month
                ' 10 of 2023, giving 2023/10 to 2024/3, six months. Indexes 0 to 11 step back at
                ' most 11 months, so one wrap of 12 is enough.
                DispFromM = DispToM - CB1.SelectedIndex
                DispFromY = DispToY
                If DispFromM < 1 Then
                    DispFromM = DispFromM + 12
                    DispFromY = DispFromY - 1
                End If
                lbFromY.Text = DispFromY.ToString
                lbFromM.Text = DispFromM.ToString
            Else
                ' Index 12 gives 24 months ending at the to month: for 2024/3, 3 − 23 + 24 = 4 in
                ' year 2022, so 2022/4 to 2024/3. For 2024/12 the same sum would be 13, so that
                ' case takes the branch giving 2023/1.
                DispFromM = DispToM - 23
                If DispToM <> 12 Then
                    DispFromM = DispFromM + 24
                    DispFromY = DispToY - 2
                Else
                    DispFromM = 1
                    DispFromY = DispToY - 1
                End If
                lbFromY.Text = DispFromY.ToString
                lbFromM.Text = DispFromM.ToString
            End If
        End If
    End Sub

	
	''' <summary>
	''' Re-reads the listing of the selected tab. Each branch that reads asks OverWarning and keeps
	''' the answer in StopSw. It then resets AccessInfoTblCount to 0 so DataEdit starts a fresh
	''' table, displays the result, and records the period with TermSave.
	''' </summary>
	Private Sub btnReRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReRead.Click
        Dim jSno, EntryNo, Wcnt As Integer
		Dim I_Sw As Boolean
		Dim Sno As String
        Dim SQLWork As String = ""

        'カウントスルーのスイッチオフ
        StopSw = False
		Select Case Tab.SelectedIndex
			Case 0
				'SQL作成
				'取得したカウントの属する、月までの検索を行う                
                StopSw = OverWarning()

                DateSQL(SQLWork)

				' Sno is only passed through to DBOpen, RecordCountGet, RecordGet and DBClose, and
				' its value is set per tab.
				Sno = "010"
				'レコードNoを0にする
				AccessInfoTblCount = 0
				IMSort = chkIMS.Checked
                IUSort = chkIUS.Checked
                SelectSection = ""
                ' IchiranDisp receives the final row count through DataEdit's ByRef parameter.
                DataEdit(SQLWork, Sno, IchiranDisp)
                DataDisp(lbIchiran, 0)
                'tabの配列にコピーする
                TermSave(Tab.SelectedIndex + 1)
            Case 1
                'ユーザが1つも登録されていない場合は実行中止
                If UserAssignKind <> 0 Then
                    StopSw = OverWarning()

                    IMSort = chkUIMS.Checked
                    IUSort = chkUIUS.Checked

                    AccessInfoTblCount = 0
                    SelectSection = ""
                    ' jSno is the number of section passes: one, unless the kind is 3, when it is
                    ' the number of sections held. With kind 3 and no sections nothing is read and
                    ' the list comes out empty.
                    jSno = 1
                    If UserAssignKind = 3 Then jSno = SectionInfoCnt
                    If jSno > 0 Then
                        For Wcnt = 1 To jSno
                            If UserInfoCnt > 0 Then

                                For EntryNo = 1 To UserInfoCnt
                                    I_Sw = False
                                    ' With kind 2 or 3 a user is read only in the pass of the
                                    ' section whose SectionID equals its SectionCode, which for
                                    ' kind 2 is only SectionInfoTbl(1). Kind 1 reads every user
                                    ' once, with no section.
                                    If UserAssignKind >= 2 Then
                                        If UserInfoTbl(EntryNo).SectionCode = SectionInfoTbl(Wcnt).SectionID Then
                                            I_Sw = True
                                        End If
                                    Else
                                        I_Sw = True
                                    End If

                                    If I_Sw = True Then
                                        SQLUser = UserInfoTbl(EntryNo).UserName
                                        ' Users with an empty name are passed over.
                                        If SQLUser <> "" Then
                                            'SQL作成
                                            Sno = "020"
                                            ' DateSQL resets SQLWork each time, so the user
                                            ' condition of the previous pass does not carry over.
                                            DateSQL(SQLWork)
                                            ' Doubling each single quote keeps a name that holds
                                            ' an apostrophe inside the string literal.
                                            SQLWork = SQLWork & " AND UU = '" & SQLUser.Replace("'", "''") & "'"
                                            If UserAssignKind >= 2 Then
                                                SelectSection = SectionInfoTbl(Wcnt).SectionName
                                            End If
                                            ' Each call appends this user's rows after those
                                            ' already in AccessInfoTbl and tags them with
                                            ' SelectSection, which stays empty for kind 1.
                                            DataEdit(SQLWork, Sno, UserIchiranDisp)
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                    ' DataDisp runs once after all passes, so the rows of every user and section
                    ' are sorted and shown together.
                    DataDisp(lbUIchiran, 1)
                    'tabの配列にコピーする
                    TermSave(Tab.SelectedIndex + 1)
                Else
                    MsgBox("ユーザを指定してください。", MsgBoxStyle.OkOnly, "dsmConsole")
                End If

            Case 2
                'マシンが1つも登録されていない場合は実行中止
                If MachineAssignKind <> 0 Then
                    StopSw = OverWarning()

                    IMSort = chkMIMS.Checked
                    IUSort = chkMIUS.Checked

                    AccessInfoTblCount = 0
                    SelectSection = ""
                    jSno = 1
                    ' Same scheme as the user tab, with MSectionInfotbl as the section list and
                    ' MachineInfoTbl as the machines. The inner pass is guarded by
                    ' MachineInfoCnt, as the user tab's is by UserInfoCnt.
                    If MachineAssignKind = 3 Then jSno = MSectionInfoCnt
                    If jSno > 0 Then
                        For Wcnt = 1 To jSno
                            If MachineInfoCnt > 0 Then
                                For EntryNo = 1 To MachineInfoCnt
                                    I_Sw = False
                                    If MachineAssignKind >= 2 Then
                                        If MachineInfoTbl(EntryNo).SectionCode = MSectionInfotbl(Wcnt).SectionID Then
                                            I_Sw = True
                                        End If
                                    Else
                                        I_Sw = True
                                    End If

                                    If I_Sw = True Then
                                        SQLMachine = MachineInfoTbl(EntryNo).MachineName
                                        If SQLMachine <> "" Then
                                            'SQL作成
                                            Sno = "030"
                                            DateSQL(SQLWork)
                                            SQLWork = SQLWork & " AND MM = '" & SQLMachine.Replace("'", "''") & "'"
                                            If MachineAssignKind >= 2 Then
                                                SelectSection = MSectionInfotbl(Wcnt).SectionName
                                            End If
                                            DataEdit(SQLWork, Sno, MachineIchiranDisp)
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                    DataDisp(lbMIchiran, 2)
                    'tabの配列にコピーする
                    TermSave(Tab.SelectedIndex + 1)
                Else
                    MsgBox("マシンを指定してください。", MsgBoxStyle.OkOnly, "dsmConsole")
                End If

            Case 3

                StopSw = OverWarning()

                ' SQL作成
                DateSQL(SQLWork)

                '操作種別検索項目の追加
                Select Case CBOP.Text
                    ' Logon, logoff, insert, take-out, add and delete are matched on the FF
                    ' column; the other entries are matched on L, and その他 takes both E and D. 全て
                    ' adds no condition.
                    Case "全て"
                        '全て
                    Case "ログオン"
                        SQLWork = SQLWork & " AND FF = 'LG'"
                    Case "ログオフ"
                        SQLWork = SQLWork & " AND FF = 'LO'"
                    Case "挿入"
                        SQLWork = SQLWork & " AND FF = 'IN'"
                    Case "取り出し"
                        SQLWork = SQLWork & " AND FF = 'OT'"
                    Case "追加"
                        SQLWork = SQLWork & " AND FF = 'AD'"
                    Case "削除"
                        SQLWork = SQLWork & " AND FF = 'DL'"
                    Case "DriveSensor存在せず"
                        SQLWork = SQLWork & " AND L = 'W'"
                    Case "DriveSensor終了"
                        SQLWork = SQLWork & " AND L = 'X'"
                    Case "dsmWatcher終了"
                        SQLWork = SQLWork & " AND L = 'Y'"
                    Case "稼動監視プログラム終了"
                        SQLWork = SQLWork & " AND L = 'Z'"
                    Case "dsmWatcher Uninstall"
                        SQLWork = SQLWork & " AND L = 'U'"
                    Case "その他"
                        SQLWork = SQLWork & " AND (L = 'E' OR L = 'D')"
                    Case Else
                        ' An unknown text leaves the list and the saved period as they were,
                        ' because the exit comes before DataEdit, DataDisp and TermSave.
                        MsgBox("操作種別の指定が正しくありません。", MsgBoxStyle.OkOnly, "dsmConsole")
                        Exit Sub
                End Select

                Sno = "040"
                AccessInfoTblCount = 0
                IMSort = chkMOP.Checked
                IUSort = chkUOP.Checked
                SelectSection = ""
                DataEdit(SQLWork, Sno, OPIchiranDisp)
                DataDisp(lbOP, 3)
                'tabの配列にコピーする
                TermSave(Tab.SelectedIndex + 1)

            ' This works like the user tab, but the designation comes from the OP… tables and the
            ' operation condition from CBOPU is added for each user.
            Case 4
                'ユーザが1つも登録されていない場合は実行中止
                If OPUserAssignKind <> 0 Then
                    StopSw = OverWarning()

                    IMSort = chkOPUIMS.Checked
                    IUSort = chkOPUIUS.Checked

                    AccessInfoTblCount = 0
                    SelectSection = ""
                    jSno = 1
                    If OPUserAssignKind = 3 Then jSno = OPSectionInfoCnt
                    If jSno > 0 Then
                        For Wcnt = 1 To jSno
                            If OPUserInfoCnt > 0 Then

                                For EntryNo = 1 To OPUserInfoCnt
                                    I_Sw = False
                                    If OPUserAssignKind >= 2 Then
                                        If OPUserInfoTbl(EntryNo).SectionCode = OPSectionInfoTbl(Wcnt).SectionID Then
                                            I_Sw = True
                                        End If
                                    Else
                                        I_Sw = True
                                    End If

                                    If I_Sw = True Then
                                        SQLUser = OPUserInfoTbl(EntryNo).UserName
                                        If SQLUser <> "" Then
                                            'SQL作成
                                            Sno = "040"
                                            DateSQL(SQLWork)
                                            SQLWork = SQLWork & " AND UU = '" & SQLUser.Replace("'", "''") & "'"

                                            ' SQL作成
                                            ' 操作種別検索項目の追加
                                            Select Case CBOPU.Text
                                                Case "全て"
                                                    '全て
                                                Case "ログオン"
                                                    SQLWork = SQLWork & " AND FF = 'LG'"
                                                Case "ログオフ"
                                                    SQLWork = SQLWork & " AND FF = 'LO'"
                                                Case "挿入"
                                                    SQLWork = SQLWork & " AND FF = 'IN'"
                                                Case "取り出し"
                                                    SQLWork = SQLWork & " AND FF = 'OT'"
                                                Case "追加"
                                                    SQLWork = SQLWork & " AND FF = 'AD'"
                                                Case "削除"
                                                    SQLWork = SQLWork & " AND FF = 'DL'"
                                                Case "DriveSensor存在せず"
                                                    SQLWork = SQLWork & " AND L = 'W'"
                                                Case "DriveSensor終了"
                                                    SQLWork = SQLWork & " AND L = 'X'"
                                                Case "dsmWatcher終了"
                                                    SQLWork = SQLWork & " AND L = 'Y'"
                                                Case "稼動監視プログラム終了"
                                                    SQLWork = SQLWork & " AND L = 'Z'"
                                                Case "dsmWatcher Uninstall"
                                                    SQLWork = SQLWork & " AND L = 'U'"
                                                Case "その他"
                                                    SQLWork = SQLWork & " AND (L = 'E' OR L = 'D')"
                                                ' The check sits inside the loop, so an unknown text
                                                ' exits at the first user with a name, before any
                                                ' DataEdit call of this listing, and lbOPUIchiran
                                                ' keeps its old lines.
                                                Case Else
                                                    MsgBox("操作種別の指定が正しくありません。", MsgBoxStyle.OkOnly, "dsmConsole")
                                                    Exit Sub
                                            End Select

                                            If OPUserAssignKind >= 2 Then
                                                SelectSection = OPSectionInfoTbl(Wcnt).SectionName
                                            End If
                                            DataEdit(SQLWork, Sno, OPUserIchiranDisp)
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                    DataDisp(lbOPUIchiran, 4)
                    'tabの配列にコピーする
                    TermSave(Tab.SelectedIndex + 1)
                Else
                    MsgBox("ユーザを指定してください。", MsgBoxStyle.OkOnly, "dsmConsole")
                End If

            ' This is the machine counterpart of tab 4, with CBOPM giving the operation condition
            ' for each machine.
            Case 5
                'マシンが1つも登録されていない場合は実行中止
                If OPMachineAssignKind <> 0 Then
                    StopSw = OverWarning()

                    IMSort = chkOPMIMS.Checked
                    IUSort = chkOPMIUS.Checked

                    AccessInfoTblCount = 0
                    SelectSection = ""
                    jSno = 1
                    If OPMachineAssignKind = 3 Then jSno = OPMSectionInfoCnt
                    If jSno > 0 Then
                        For Wcnt = 1 To jSno
                            If OPMachineInfoCnt > 0 Then

                                For EntryNo = 1 To OPMachineInfoCnt
                                    I_Sw = False
                                    If OPMachineAssignKind >= 2 Then
                                        If OPMachineInfoTbl(EntryNo).SectionCode = OPMSectionInfoTbl(Wcnt).SectionID Then
                                            I_Sw = True
                                        End If
                                    Else
                                        I_Sw = True
                                    End If

                                    If I_Sw = True Then
                                        SQLMachine = OPMachineInfoTbl(EntryNo).MachineName
                                        If SQLMachine <> "" Then
                                            'SQL作成
                                            Sno = "050"
                                            DateSQL(SQLWork)
                                            SQLWork = SQLWork & " AND MM = '" & SQLMachine.Replace("'", "''") & "'"

                                            ' SQL作成
                                            ' 操作種別検索項目の追加
                                            Select Case CBOPM.Text
                                                Case "全て"
                                                    '全て
                                                Case "ログオン"
                                                    SQLWork = SQLWork & " AND FF = 'LG'"
                                                Case "ログオフ"
                                                    SQLWork = SQLWork & " AND FF = 'LO'"
                                                Case "挿入"
                                                    SQLWork = SQLWork & " AND FF = 'IN'"
                                                Case "取り出し"
                                                    SQLWork = SQLWork & " AND FF = 'OT'"
                                                Case "追加"
                                                    SQLWork = SQLWork & " AND FF = 'AD'"
                                                Case "削除"
                                                    SQLWork = SQLWork & " AND FF = 'DL'"
                                                Case "DriveSensor存在せず"
                                                    SQLWork = SQLWork & " AND L = 'W'"
                                                Case "DriveSensor終了"
                                                    SQLWork = SQLWork & " AND L = 'X'"
                                                Case "dsmWatcher終了"
                                                    SQLWork = SQLWork & " AND L = 'Y'"
                                                Case "稼動監視プログラム終了"
                                                    SQLWork = SQLWork & " AND L = 'Z'"
                                                Case "dsmWatcher Uninstall"
                                                    SQLWork = SQLWork & " AND L = 'U'"
                                                Case "その他"
                                                    SQLWork = SQLWork & " AND (L = 'E' OR L = 'D')"
                                                Case Else
                                                    MsgBox("操作種別の指定が正しくありません。", MsgBoxStyle.OkOnly, "dsmConsole")
                                                    Exit Sub
                                            End Select


                                            If OPMachineAssignKind >= 2 Then
                                                SelectSection = OPMSectionInfoTbl(Wcnt).SectionName
                                            End If
                                            DataEdit(SQLWork, Sno, OPMachineIchiranDisp)
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                    DataDisp(lbOPMIchiran, 5)
                    'tabの配列にコピーする
                    TermSave(Tab.SelectedIndex + 1)
                Else
                    MsgBox("マシンを指定してください。", MsgBoxStyle.OkOnly, "dsmConsole")
                End If

            Case 6
                StopSw = OverWarning()

                ' SQL作成
                DateSQL(SQLWork)
                ' Only logon and logoff rows are taken.
                SQLWork = SQLWork & " AND (FF = 'LG' OR FF = 'LO')"
                Sno = "060"
                AccessInfoTblCount = 0
                IMSort = chkLMS.Checked
                IUSort = chkLUS.Checked
                SelectSection = ""
                DataEdit(SQLWork, Sno, LoginIchirandisp)
                DataDisp(lbLogin, 6)
                'tabの配列にコピーする
                TermSave(Tab.SelectedIndex + 1)

            Case 7
                ' Tab 7 takes the rows whose L is W, X, Y or Z; rows with U, E or D are not
                ' included.
                StopSw = OverWarning()

                ' SQL作成
                DateSQL(SQLWork)
                ' 操作種別検索項目の追加
                SQLWork = SQLWork & " AND (L = 'W' OR L = 'X' OR L = 'Y' OR L = 'Z')"
                Sno = "070"
                AccessInfoTblCount = 0
                IMSort = chkPMS.Checked
                IUSort = chkPUS.Checked
                SelectSection = ""
                DataEdit(SQLWork, Sno, ProgramIchirandisp)
                DataDisp(lbP, 7)
                'tabの配列にコピーする
                TermSave(Tab.SelectedIndex + 1)

        End Select
	End Sub
	
	''' <summary>
	''' Stores the current period and DispIndex under slot i, which callers pass as the tab index
	''' plus 1, and makes i the current DispDataS. Only a listing that was read calls it.
	''' </summary>
	Private Sub TermSave(ByVal i As Integer)
		DispDataS = i
		DispIndexFp(i) = DispIndex
		DispToYFp(i) = DispToY
		DispToMFp(i) = DispToM
		DispFromYFp(i) = DispFromY
		DispFromMFp(i) = DispFromM
	End Sub
	
	''' <summary>
	''' It is asked before each read, whatever the row count. Yes returns True, which in StopSw
	''' lifts DataEdit's cap at WarningCount; No keeps the cap.
	''' </summary>
	Private Function OverWarning() As Boolean
		OverWarning = False
		If MsgBox("データ数が警告表示数を上回る場合、システムがオーバーフローする危険性があります。" & vbNewLine & "その場合でも、処理を継続しますか？", MsgBoxStyle.YesNo, "dsmConsole") = MsgBoxResult.Yes Then
			OverWarning = True
		End If
	End Function
	
	''' <summary>
	''' Appends the rows matching SQL to AccessInfoTbl at indexes after AccessInfoTblCount, and
	''' returns the new total in ICnt. Callers set AccessInfoTblCount to 0 before the first call of
	''' a listing. Any failure of the database helpers ends the program through End.
	''' </summary>
	Private Sub DataEdit(ByVal SQL As String, ByVal SNo As String, ByRef ICnt As Integer)
		Dim j As Integer
		Dim jSno, RdCnt As Integer
        Dim Rcnt As Integer

        ' StopFlag is reset by the first call of a listing, while no rows are held, so a cut in any
        ' call of the listing is still warned of.
        Rcnt = 0

        'カウントスルーのスイッチオフ
        If AccessInfoTblCount = 0 Then StopFlag = False

        'DBオープン
        If Not DBOpen(cn1, DBName, DBPath, SNo) Then
            End
        End If


        ''Cnt:データーのPointer =1スタート
		'レコード数の読みだし
		If RecordCountGet(cn1, cmd1, dr1, DBName, "AccessInfo", SQL, Rcnt, SNo) = False Then
			End
		End If
		
		'取り込み予定のデータが有る場合は配列の再設定
        If (Not StopSw) And (AccessInfoTblCount + Rcnt > WarningCount) Then
            ' Without StopSw the table is capped at WarningCount. With a cap of 1000, 950 rows
            ' held and 80 matching, only 50 are read, the total becomes 1000 and StopFlag is set,
            ' so later calls of the listing read 0.
            Rcnt = WarningCount - AccessInfoTblCount
            AccessInfoTblCount = WarningCount
            StopFlag = True
        Else
            AccessInfoTblCount = AccessInfoTblCount + Rcnt
        End If

        If AccessInfoTblCount > 0 Then

            ' Rcnt equals the total only when nothing was held before, so a plain ReDim is enough;
            ' otherwise Preserve keeps the earlier rows. Slot 0 is never filled.
            If Rcnt = AccessInfoTblCount Then
                ReDim AccessInfoTbl(AccessInfoTblCount)
            Else
                ReDim Preserve AccessInfoTbl(AccessInfoTblCount)
            End If

            RdCnt = 0
            '読み込み開始
            If Rcnt > 0 Then
                For j = 1 To Rcnt
                    ' jSno counts on from the old total: an old total of 950 and an Rcnt of 50
                    ' give slots 951 to 1000. RecordGet is called Rcnt times, so a capped query
                    ' stops after that many rows.
                    jSno = AccessInfoTblCount - Rcnt + j
                    If jSno > AccessInfoTblCount Then Exit For

                    If RecordGet(cn1, cmd1, dr1, DBName, "AccessInfo", SQL, RdCnt, SNo) = False Then
                        End
                    End If
                    'レコードのセット
                    AccessInfoSet(jSno)

                Next j
            End If
        End If

        'DBのクローズ
        If DBClose(cn1, SNo) = False Then
            End
        End If

        ' The total includes the rows of earlier calls in the same listing, not only the rows of
        ' this call.
        ICnt = AccessInfoTblCount

    End Sub
	
	''' <summary>
	''' Replaces LBox's lines with one line per table row, sorted first. LBox is typed Object, so
	''' Items is reached through late binding, which Option Strict Off allows. SortSw is the tab
	''' index, and it decides the section key in TBLSort and DispEdit.
	''' </summary>
	Private Sub DataDisp(ByRef LBox As Object, ByVal SortSw As Integer)
        Dim OSET As String = ""
		Dim j As Integer
		
		'Lboxへの書き込み
		LBox.Items.Clear()
		
		If AccessInfoTblCount > 0 Then
			
			'テーブルの並び替え
			If AccessInfoTblCount > 1 Then
				Call TBLSort(SortSw)
			End If
			
			For j = 1 To AccessInfoTblCount
				'表示文字列の作成
				Call DispEdit(j, OSET, SortSw)

				LBox.Items.Add(OSET)
			Next j
		End If
		
		' The cut warning comes after the lines are shown, so the user sees the rows that were
		' kept before the cut.
		If StopFlag = True Then
			MsgBox("データ数が警告表示数を上回りましたので処理をそこで中止しました。", MsgBoxStyle.OkOnly, "dsmConsole")
		End If
	End Sub
	
	''' <summary>
	''' Counts the rows matching SQL into Rcnt, opening and closing the database around the count.
	''' It returns True only when the count exceeds WarningCount and the user answers Yes, so a
	''' count within the limit also returns False.
	''' </summary>
	Private Function CountCheck(ByVal SQL As String, ByRef Rcnt As Integer, ByVal Sno As String) As Boolean
		CountCheck = False
		If DBOpen(cn1, DBName, DBPath, Sno) = False Then
			End
		End If
		
		If RecordCountGet(cn1, cmd1, dr1, DBName, "AccessInfo", SQL, Rcnt, Sno) = False Then
			End
		End If
		
		If DBClose(cn1, Sno) = False Then
			End
		End If
		
		If Rcnt > WarningCount Then
			If MsgBox("データ数が警告表示数を上回りました。" & vbNewLine & "システムがオーバーフローする危険性があります。" & vbNewLine & "継続しますか？", MsgBoxStyle.YesNo, "dsmConsole") = MsgBoxResult.Yes Then
				CountCheck = True
			End If
		End If
	End Function

	
	''' <summary>
	''' Writes into DSS a condition on YMDHMS, in # date literals, from the first day of the from
	''' month up to but not including the first day of the month after the to month.
	''' </summary>
	Private Sub DateSQL(ByRef DSS As String)
		DSS = ""
        ' The lower bound comes from the label text, so it relies on CB1Edit having updated the
        ' labels; hidden labels mean there is no lower bound.
        If lbFromY.Visible = True Then DSS = "YMDHMS >= #" & lbFromY.Text & "/" & lbFromM.Text & "/1# AND "
		DSS = DSS & "YMDHMS < #"
		' For 2024/10 to 2024/12 this gives YMDHMS >= #2024/10/1# AND YMDHMS < #2025/1/1#, because
		' December moves the end bound to January of the next year.
		If DispToM = 12 Then
			DSS = DSS & (DispToY + 1).ToString & "/1/1#"
		Else
			DSS = DSS & DispToY.ToString & "/" & (DispToM + 1).ToString & "/1#"
		End If
	End Sub
	
	''' <summary>
	''' Opens with the period ending in the current month, on CB1's first entry.
	''' </summary>
	Private Sub frmConsole_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim ReadAppSetting As New System.Configuration.AppSettingsReader

		DBPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\DriveSensorManagement"
		DBName = "dsmDatabase"
		'警告表示数を取り出し
		WarningCount = 1000
		Try
			WarningCount = Integer.Parse(ReadAppSetting.GetValue("WarningCount", GetType(String)).ToString)
		Catch ex As Exception
		End Try

		'一覧は条件パネルの下、タブいっぱいに表示する
		For Each LBox As ListBox In New ListBox() {lbIchiran, lbUIchiran, lbMIchiran, lbOP, lbOPUIchiran, lbOPMIchiran, lbLogin, lbP}
			' Each list is made as wide as its parent and reaches from its own top down to the
			' parent's bottom edge.
			LBox.Size = New System.Drawing.Size(LBox.Parent.ClientSize.Width, LBox.Parent.ClientSize.Height - LBox.Top)
		Next

		' The to fields must be set before CB1Edit runs, because it derives the from month from
		' them.
		DispToY = Now.Year
		DispToM = Now.Month
		lbToY.Text = DispToY.ToString
		lbToM.Text = DispToM.ToString
		' Setting the index raises SelectedIndexChanged, which also runs CB1Edit, but only when
		' the index actually changes; the explicit call covers an index that is already 0.
		CB1.SelectedIndex = 0
		CB1Edit()
	End Sub

	Private Sub CB1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CB1.SelectedIndexChanged
		' This keeps the from month in step with the chosen period length.
		CB1Edit()
	End Sub

	''' <summary>
	''' The ▲▼ buttons move the "to" year or month by one; a month past 12 or before 1 moves the
	''' year. The "from" month follows through CB1Edit.
	''' </summary>
	Private Sub btnToMove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnYUp.Click, btnYDwn.Click, btnMUp.Click, BtnMDwn.Click
		Dim Months As Integer

		' Months counts months from year 0, so a step of ±1 or ±12 carries into the year: 2024/1
		' down one month gives 24288 − 1 = 24287, which splits into year 2023 and month 11 + 1 =
		' 12.
		Months = DispToY * 12 + DispToM - 1
		If sender Is btnYUp Then Months = Months + 12
		If sender Is btnYDwn Then Months = Months - 12
		If sender Is btnMUp Then Months = Months + 1
		If sender Is BtnMDwn Then Months = Months - 1
		DispToY = Months \ 12
		DispToM = Months Mod 12 + 1
		lbToY.Text = DispToY.ToString
		lbToM.Text = DispToM.ToString
		CB1Edit()
	End Sub

	''' <summary>
	''' ユーザ指定 / マシン指定 of the designation tabs: on OK in the designation dialog, that tab's
	''' kind, entry and section tables, and its label, take the choice; Cancel changes nothing.
	''' </summary>
	Private Sub ButtonAssign_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUserAssign.Click, ButtonMachineAssign.Click, ButtonOPUserAssign.Click, ButtonOPMachineAssign.Click
		' The Boolean argument is True only for the two machine buttons, and the Using block
		' disposes the dialog after its values are taken.
		Using Assign As New frmAssign(sender Is ButtonMachineAssign Or sender Is ButtonOPMachineAssign)
			If Assign.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
			With Assign
				If sender Is ButtonUserAssign Then
					UserAssignKind = .Kind
					' The count fields bound the loops in btnReRead_Click over these tables, so
					' each table and its count are taken together from the same dialog.
					UserInfoTbl = .UserTbl
					UserInfoCnt = .EntryCnt
					SectionInfoTbl = .SectionTbl
					SectionInfoCnt = .SectionCnt
					lblUserAssign.Text = "指定種別<指定先>：" & .Choice
				ElseIf sender Is ButtonMachineAssign Then
					MachineAssignKind = .Kind
					MachineInfoTbl = .MachineTbl
					MachineInfoCnt = .EntryCnt
					MSectionInfotbl = .SectionTbl
					MSectionInfoCnt = .SectionCnt
					lblMachineAssign.Text = "指定種別<指定先>：" & .Choice
				ElseIf sender Is ButtonOPUserAssign Then
					OPUserAssignKind = .Kind
					OPUserInfoTbl = .UserTbl
					OPUserInfoCnt = .EntryCnt
					OPSectionInfoTbl = .SectionTbl
					OPSectionInfoCnt = .SectionCnt
					lblOPUserAssign.Text = "指定種別<指定先>：" & .Choice
				Else
					OPMachineAssignKind = .Kind
					OPMachineInfoTbl = .MachineTbl
					OPMachineInfoCnt = .EntryCnt
					OPMSectionInfoTbl = .SectionTbl
					OPMSectionInfoCnt = .SectionCnt
					lblOPMachineAssign.Text = "指定種別<指定先>：" & .Choice
				End If
			End With
		End Using
	End Sub

	''' <summary>
	''' Copies dr1's current AccessInfo row into AccessInfoTbl(j), a NULL column as an empty value,
	''' and marks it with the section being read.
	''' </summary>
	Private Sub AccessInfoSet(ByVal j As Integer)
		' DataEdit calls this right after each RecordGet, with j as the next free slot.
		With AccessInfoTbl(j)
			.YMD = dr1("YMD").ToString
			.HMS = dr1("HMS").ToString
			' YMDHMS, QQ, IR1, IR2, BR and DR go through DrValue and become Nothing when NULL; the
			' other columns go through ToString, which turns NULL into an empty string.
			.YMDHMS = DrValue("YMDHMS")
			.QQ = DrValue("QQ")
			.L = dr1("L").ToString
			.XXXX = dr1("XXXX").ToString
			.N9999 = dr1("N9999").ToString
			.FF = dr1("FF").ToString
			.A = dr1("A").ToString
			.S88888888 = dr1("S88888888").ToString
			.BB = dr1("BB").ToString
			.UU = dr1("UU").ToString
			.MM = dr1("MM").ToString
			.IR1 = DrValue("IR1")
			.IR2 = DrValue("IR2")
			.BR = DrValue("BR")
			.DR = DrValue("DR")
			.SR1 = dr1("SR1").ToString
			.SR2 = dr1("SR2").ToString
			' TargetSection records the section of the current pass, which is the key TBLSort
			' groups by and the text DispEdit puts first on the designation tabs.
			.TargetSection = SelectSection
		End With
	End Sub

	Private Function DrValue(ByVal Name As String) As Object
		' Returns the column's value, with DBNull turned into Nothing so that the fields never
		' hold DBNull.
		DrValue = dr1(Name)
		If IsDBNull(DrValue) Then DrValue = Nothing
	End Function

	''' <summary>
	''' Tabs 1, 2, 4 and 5 list the designated users or machines, section by section.
	''' </summary>
	Private Function DesignationTab(ByVal SortSw As Integer) As Boolean
		' SortSw is the tab index that DataDisp was given.
		Return SortSw = 1 Or SortSw = 2 Or SortSw = 4 Or SortSw = 5
	End Function

	''' <summary>
	''' Orders rows 1 to AccessInfoTblCount: by section on the designation tabs, then by user where
	''' IUSort, by machine where IMSort, then by date and time. Equal rows keep their order.
	''' </summary>
	Private Sub TBLSort(ByVal SortSw As Integer)
		Dim Sorted() As AccessInfo_Str

		' Skip(1) passes over the unused slot 0, and Take limits the sort to the filled rows. A
		' disabled key maps every row to the empty string, so it leaves the order to the next key.
		Sorted = AccessInfoTbl.Skip(1).Take(AccessInfoTblCount) _
			.OrderBy(Function(r) If(DesignationTab(SortSw), r.TargetSection, ""), StringComparer.Ordinal) _
			.ThenBy(Function(r) If(IUSort, r.UU, ""), StringComparer.Ordinal) _
			.ThenBy(Function(r) If(IMSort, r.MM, ""), StringComparer.Ordinal) _
			.ThenBy(Function(r) r.YMDHMS).ToArray()
		' The sorted rows are copied back over slots 1 to AccessInfoTblCount, and the slots past
		' that are left as they were.
		Array.Copy(Sorted, 0, AccessInfoTbl, 1, AccessInfoTblCount)
	End Sub

	''' <summary>
	''' The list line of row j: date and time, user, machine, the operation as CBOP names it, then
	''' A, S88888888 and BB; on the designation tabs the section comes first.
	''' </summary>
	Private Sub DispEdit(ByVal j As Integer, ByRef OSET As String, ByVal SortSw As Integer)
		Dim OPName As String

		With AccessInfoTbl(j)
			' L is tested before FF, so a row whose L is X shows DriveSensor終了 whatever its FF is.
			' With any other L, an FF of LG shows ログオン, and an unknown FF is shown as its code.
			Select Case .L
				Case "W" : OPName = "DriveSensor存在せず"
				Case "X" : OPName = "DriveSensor終了"
				Case "Y" : OPName = "dsmWatcher終了"
				Case "Z" : OPName = "稼動監視プログラム終了"
				Case "U" : OPName = "dsmWatcher Uninstall"
				Case "E", "D" : OPName = "その他"
				Case Else
					Select Case .FF
						Case "LG" : OPName = "ログオン"
						Case "LO" : OPName = "ログオフ"
						Case "IN" : OPName = "挿入"
						Case "OT" : OPName = "取り出し"
						Case "AD" : OPName = "追加"
						Case "DL" : OPName = "削除"
						Case Else : OPName = .FF
					End Select
			End Select
			' User and machine are padded to 16 characters and the operation to 12 so the columns
			' line up, but longer values are not cut and push the rest of the line to the right.
			OSET = Format(.YMDHMS, "yyyy/MM/dd HH:mm:ss") & "  " & .UU.PadRight(16) & "  " & .MM.PadRight(16) & "  " & _
				OPName.PadRight(12) & "  " & .A & "  " & .S88888888 & "  " & .BB
			If DesignationTab(SortSw) Then OSET = .TargetSection & "  " & OSET
		End With
	End Sub

End Class
