''' <summary>
''' Shared program state kept as module-level globals: constant key names, most of them Reg-prefixed
''' and sitting beside a Public variable with the same name minus the prefix, plus flags, counters,
''' timing values and log-format records. Nothing here is initialized, so until other code assigns
''' them the strings are Nothing, the numbers 0 and the Booleans False. Members of a VB module can
''' be reached project-wide without qualification, so any code may read or overwrite them.
''' </summary>
Module DataArea
    '共通定数

    Public Const RegKey As String = "Software\DriveSensorManagement\Client"
    Public Const EndRequest As String = "EndRequest"
    '変換テーブルキー
    Public Const RegBaseDate As String = "BaseDate"
    Public Const RegBaseTime As String = "BaseTime"
    ''' <summary>
    ''' Several values come as a plain and a V-suffixed pair (BaseSeqNo/BaseSeqNoV,
    ''' LastLogoffTarget/LastLogoffTargetV, LastRegPath/LastRegPathV, Urgency/UrgencyV), so a change
    ''' to one side usually needs its partner.
    ''' </summary>
    Public Const RegBaseSeqNo As String = "BaseSeqNo"   '2012.03.26
    Public Const RegBaseDateV As String = "BaseDateV"
    Public Const RegBaseTimeV As String = "BaseTimeV"
    Public Const RegBaseSeqNoV As String = "BaseSeqNoV" '2012.03.26
    Public Const RegUrgency As String = "Urgency"
    Public Const RegDSPath As String = "DriveSensorPath"
    Public Const RegClientParam As String = "ClientParameter"
    '作業連番付きドライブセンサパス名
    Public RegWk As String
    Public RegPath As String
    Public RegPathV As String
    Public ClientParam As String
    'セッションモード
    Public Const RegMode As String = "Mode"
    'IPアドレス
    Public Const RegIP As String = "IPAddress"
    Public IP As String
    'ポート番号
    Public Const RegPort As String = "PortNo"
    Public Port As String
    '前回最終ローグオフドライブ
    Public Const RegLastLogoffTarget As String = "LastLogoffTarget"
    Public Const RegLastLogoffTargetV As String = "LastLogoffTargetV"
    Public LastLogoffTarget As String
    Public LastLogoffTargetV As String
    '前回動作時のドライブセンサパス（変換済み）
    Public Const RegLastRegPath As String = "LastRegPath"
    Public LastRegPath As String
    Public Const RegLastRegPathV As String = "LastRegPathV"
    Public LastRegPathV As String

    'フラグ値
    Public EndFlag As Boolean   '終了要求
    Public ProceedFlag As Boolean   '処理中
    Public WkFlag As Boolean    '作業中
    Public SendErrFlag As Boolean   'メール送信エラー
    'パラメータ
    Public UserName As String      '利用者ID
    Public MachineName As String      'マシン名
    Public TargetFileName As String    '引数：ドライブセンサファイル名
    Public TargetFilePath As String   '変換： ドライブセンサパス
    Public TargetDirectory As String      'ターゲットディレクトリ
    'ベース時刻
    Public BaseDate As Integer
    Public BaseTime As Integer     'ベース時刻
    Public BaseSeqNo As Integer    'シーケンス番号	'2012.03.26
    Public BaseNow As DateTime  'ベース時刻(Date型)
    '現在時刻
    Public CurrentDate As Integer
    Public CurrentTime As Integer   '現在時刻
    Public CurrentSeqNo As Integer	'シーケンス番号	'2012.03.26
    ' バッチファイルパス
    Public ApPath As String
    ' コピーファイルパス
    Public CopyFilePath As String
    ' 緊急度
    Public Urgency As String
    Public UrgencyV As String
    ' 安定待ち間隔（秒）
    Public StabIntvl As Integer
    ' 安定待ち間隔（S比）
    Public StabLoopCnt As Integer
    ' 作業用変数
    Public Configwk As String
    ' 終了待ち間隔
    Public EndIntvl As Integer
    ' 監視周期
    Public KickLoop As Integer
    Public DSEndFlag As Boolean
    ' DriveSensor再生成リトライカウンタ
    Public DSLoopCnt As Integer
    Public DSSLoopCnt As Integer
    Public DSSEndFlag As Boolean
    'ドライブセンサパス（“DSS”付き）
    Public DriveSensorPath As String
    ' DS存在（Drivereporter待ちへ退避）フラグ
    Public DRExistFlag As Boolean
    '安定待ちドライブセンサパス
    Public StabPath As String
    '	安定待ち実行フォーマット
    Public LogFmt As LogFmt_STR
    Public LogWk() As String

    ''' <summary>
    ''' The record has twelve String fields, and a fresh instance has all of them Nothing. Because a
    ''' Structure copies on assignment, LogFmt, LogDSFmt and LogDSSFmt are independent.
    ''' </summary>
    Structure LogFmt_STR
        ' LOG_時間 １行毎に　"`"で分割、最多２０項目
        Dim YMD As String
        Dim HMS As String
        Dim QQ As String
        Dim L As String
        Dim XXXX As String     ' 安定待ち判断資料
        Dim N9999 As String    ' 実行シーケンス
        Dim FF As String
        Dim A As String        ' DriveReporter実行中ファイル
        Dim S88888888 As String ' drvsensor実行中ファイル
        Dim BB As String        ' dsproxy実行中ファイル
        Dim UU As String         ' Backup
        Dim MM As String        ' Med
    End Structure

    Public LogDSFmt As LogFmt_STR
    Public LogDSSFmt As LogFmt_STR
    Public ExeString As String
    ''' <summary>
    ''' In VB, Date is the same type as DateTime, so WkNow compares directly with BaseNow.
    ''' </summary>
    Public WkNow As Date
    Public WatchFlag As Boolean
    Public LoFlag As Boolean
End Module
