''' <summary>
''' The console's own data: the period shown, the period each tab last listed (slots 1-8), the
''' list switches, and what the designation tabs were given.
''' </summary>
Module ConsoleData
    '表示期間
    Public DispToY As Integer
    Public DispToM As Integer
    Public DispFromY As Integer
    Public DispFromM As Integer
    Public DispIndex As Integer
    'タブ毎の表示期間（1～8）
    Public DispDataS As Integer
    Public DispIndexFp(8) As Integer
    Public DispToYFp(8) As Integer
    Public DispToMFp(8) As Integer
    Public DispFromYFp(8) As Integer
    Public DispFromMFp(8) As Integer

    'カウントスルー
    Public StopSw As Boolean
    Public StopFlag As Boolean
    Public WarningCount As Integer
    'ソート・検索条件
    Public IMSort As Boolean
    Public IUSort As Boolean
    Public SelectSection As String
    Public SQLUser As String
    Public SQLMachine As String

    'タブ毎の表示件数
    Public IchiranDisp As Integer
    Public UserIchiranDisp As Integer
    Public MachineIchiranDisp As Integer
    Public OPIchiranDisp As Integer
    Public OPUserIchiranDisp As Integer
    Public OPMachineIchiranDisp As Integer
    Public LoginIchirandisp As Integer
    Public ProgramIchirandisp As Integer

    '指定種別（0:未指定 1:個別指定 2:部署指定 3:全部署）
    Public UserAssignKind As Integer
    Public MachineAssignKind As Integer
    Public OPUserAssignKind As Integer
    Public OPMachineAssignKind As Integer

    'マシン別操作一覧の部署（ユーザ別操作一覧は UserInfoTbl と SectionInfoTbl）
    Public MSectionInfotbl() As SectionInfo_STR
    Public MSectionInfoCnt As Integer
    'ユーザ×操作別一覧
    Public OPUserInfoTbl() As UserInfo_STR
    Public OPUserInfoCnt As Integer
    Public OPSectionInfoTbl() As SectionInfo_STR
    Public OPSectionInfoCnt As Integer
    'マシン×操作別一覧
    Public OPMachineInfoTbl() As MachineInfo_STR
    Public OPMachineInfoCnt As Integer
    Public OPMSectionInfoTbl() As SectionInfo_STR
    Public OPMSectionInfoCnt As Integer
End Module
