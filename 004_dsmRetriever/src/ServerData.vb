''' <summary>
''' Holds server-side globals: the registry key and value-name constants, the paths and names of the
''' program and database, and in-memory tables of access, section, user and machine records. Each
''' table sits beside a count and a single work record of the same type, and all of it is reachable
''' from every module.
''' </summary>
Module ServerData
  Public Const Ext As String = "dsm"
  Public Title1 As String
  '既存の登録レジストリキー配下に登録してください
  Public Const RegKey As String = "Software\DriveSensorManagement\Server"
  Public Const RegIP = "IPAddress"
  Public Const RegPort = "PortNo"
  Public Const regMode = "Mode"

  Public RegWk As String
  Public ApPath As String  'exeの場所
  Public DBPath As String 'DBの場所
  Public DBFullPath As String 'DBのフルパス
  Public DBName As String
  Public PortNo As String
  Public Mode As String

  ''' <summary>
  ''' Repeats the field names of LogFmt_STR but holds QQ as an Integer and adds a combined Date and
  ''' extra fields.
  ''' </summary>
  Structure AccessInfo_Str
    Dim YMD As String
    Dim HMS As String
    Dim YMDHMS As Date
    Dim QQ As Integer
    Dim L As String
    Dim XXXX As String
    Dim N9999 As String
    Dim FF As String
    Dim A As String
    Dim S88888888 As String
    Dim BB As String
    Dim UU As String
    Dim MM As String

    Dim IR1 As Integer
    Dim IR2 As Integer
    Dim BR As Boolean
    Dim DR As Date
    Dim SR1 As String
    Dim SR2 As String
    Dim TargetSection As String
  End Structure

  Structure MachineInfo_STR
    Dim MachineID As Integer
    Dim MachineName As String
    Dim SectionCode As Integer
    Dim MachineRealName As String

    Dim IR As Integer
    Dim BR As Boolean
    Dim SR As String
  End Structure

  ''' <summary>
  ''' An array declared without bounds stays Nothing until it is dimensioned, so the tables below
  ''' are empty until code sizes them.
  ''' </summary>
  Public AccessInfoTbl() As AccessInfo_Str
  Public AccessInfoTblCount As Integer
  Public AccessInfoWk As AccessInfo_Str

  Structure SectionInfo_STR
    Dim SectionID As Integer
    Dim SectionName As String
    Dim ParentSectionID As Integer
    Dim IR As Integer
    Dim BR As Boolean
    Dim SR As String
  End Structure
  Public SectionInfoTbl() As SectionInfo_STR
  Public SectionInfoCnt As Integer
  Public SectionInfoWk As SectionInfo_STR

  Structure UserInfo_STR
    Dim UserID As Integer
    Dim UserName As String
    Dim SectionCode As Integer
    Dim UserRealName As String


    Dim IR As Integer
    Dim BR As Boolean
    Dim SR As String

  End Structure
  Public UserInfoTbl() As UserInfo_STR
  Public UserInfoCnt As Integer
  Public UserInfowk As UserInfo_STR

  Public MachineInfoTbl() As MachineInfo_STR
  Public MachineInfoCnt As Integer
  Public MachineInfowk As MachineInfo_STR


  '自動実行時間・回数設定
  Public TimerTime As Integer
  Public TimerDay As Integer
  Public TimerMonth As Integer
  Public Const RegTimerTime As String = "RegTimerTime"
  Public Const RegTimerDay As String = "RegTimerDay"
  Public Const RegTimerMonth As String = "RegTimerMonth"

End Module
