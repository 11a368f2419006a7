''' <summary>
''' Module-level globals shared by the rest of the agent: a registry subkey path, value-name
''' constants, and mutable state for paths, flags, counters, timestamps and log records. Being
''' module members, every field is visible project-wide without qualification and lives for the
''' whole process, so any assignment is seen by all later readers.
''' </summary>
Module DataArea
    ''' <summary>
    ''' The only constant here holding a registry path; the other Reg-prefixed constants are bare
    ''' value names with no path.
    ''' </summary>
    Public Const RegKey As String = "Software\DriveSensorManagement\Client"
    Public Const EndRequest As String = "EndRequest"
    Public Const RegBaseDate As String = "BaseDate"
    Public Const RegBaseTime As String = "BaseTime"
    Public Const RegBaseSeqNo As String = "BaseSeqNo"
    ''' <summary>
    ''' The V-suffixed names are distinct values from their unsuffixed partners, so each pair is
    ''' read and written separately.
    ''' </summary>
    Public Const RegBaseDateV As String = "BaseDateV"
    Public Const RegBaseTimeV As String = "BaseTimeV"
    Public Const RegBaseSeqNoV As String = "BaseSeqNoV"
    Public Const RegUrgency As String = "Urgency"
    Public Const RegDSPath As String = "DriveSensorPath"
    Public Const RegClientParam As String = "ClientParameter"
    Public RegWk As String
    Public RegPath As String
    Public RegPathV As String
    Public ClientParam As String
    Public Const RegMode As String = "Mode"
    Public Const RegIP As String = "IPAddress"
    Public Const RegPort As String = "PortNo"
    Public IP As String
    Public Port As String
    Public Const RegLastLogoffTarget As String = "LastLogoffTarget"
    Public Const RegLastLogoffTargetV As String = "LastLogoffTargetV"
    Public LastLogoffTarget As String
    Public LastLogoffTargetV As String
    Public Const RegLastRegPath As String = "LastRegPath"
    Public LastRegPath As String
    Public Const RegLastRegPathV As String = "LastRegPathV"
    Public LastRegPathV As String
    ''' <summary>
    ''' These Boolean flags start False until some code sets them.
    ''' </summary>
    Public EndFlag As Boolean
    Public ProceedFlag As Boolean
    Public WkFlag As Boolean
    Public SendErrFlag As Boolean
    Public UserName As String
    Public MachineName As String
    Public TargetFileName As String
    Public TargetFilePath As String
    Public TargetDirectory As String
    ''' <summary>
    ''' The Base and Current date, time and sequence fields are plain Integers and default to 0
    ''' before assignment.
    ''' </summary>
    Public BaseDate As Integer
    Public BaseTime As Integer
    Public BaseSeqNo As Integer
    Public BaseNow As DateTime
    Public CurrentDate As Integer
    Public CurrentTime As Integer
    Public CurrentSeqNo As Integer
    Public ApPath As String
    Public CopyFilePath As String
    Public Urgency As String
    Public UrgencyV As String
    Public StabIntvl As Integer
    Public StabLoopCnt As Integer
    Public Configwk As String
    Public EndIntvl As Integer
    Public KickLoop As Integer
    Public DSEndFlag As Boolean
    Public DSLoopCnt As Integer
    Public DSSLoopCnt As Integer
    Public DSSEndFlag As Boolean
    Public DriveSensorPath As String
    Public DRExistFlag As Boolean
    Public StabPath As String
    ''' <summary>
    ''' Members declared with Dim in a Structure are Public, and all twelve are Strings that default
    ''' to Nothing.
    ''' </summary>
    Structure LogFmt_STR
        Dim YMD As String
        Dim HMS As String
        Dim QQ As String
        Dim L As String
        Dim XXXX As String
        Dim N9999 As String
        Dim FF As String
        Dim A As String
        Dim S88888888 As String
        Dim BB As String
        Dim UU As String
        Dim MM As String
    End Structure
    ''' <summary>
    ''' Three separate instances of the same value type; assigning one to another copies every
    ''' field.
    ''' </summary>
    Public LogFmt As LogFmt_STR
    Public LogWk() As String
    Public LogDSFmt As LogFmt_STR
    Public LogDSSFmt As LogFmt_STR
    Public ExeString As String
    Public WkNow As DateTime
    Public WatchFlag As Boolean
    Public LoFlag As Boolean
End Module
