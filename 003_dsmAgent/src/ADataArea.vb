''' <summary>
''' Program-wide shared state: registry value names alongside variables of like names, plus command
''' data, a work path, a port number and a send buffer of DataArea.LogFmt_STR records tracked by
''' SendArrayCnt. Both arrays are declared unsized, so they stay Nothing until assigned.
''' </summary>
Module ADataArea
    Public Const RegErrTimer As String = "ErrFlag"
    Public Errtimer As Boolean
    Public Const RegErrTime As String = "ErrTime"
    Public ErrTime As DateTime
    Public Const RegIntvl As String = "Intvl"
    Public Intvl As Integer
    Public Mode As String
    Public CmdData() As String
    Public CmdCnt As Integer
    Public WkPath As String
    Public SendArray() As DataArea.LogFmt_STR
    Public SendArrayCnt As Integer
    Public FileExistingFlag As Boolean
    Public PortNo As Integer
End Module
