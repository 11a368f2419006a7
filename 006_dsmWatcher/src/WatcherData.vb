''' <summary>
''' The watched log file and its copy, for the common data folder (X) and for the user's
''' VirtualStore (V), and the OS major version that decides whether V is watched too.
''' </summary>
Module WatcherData
    Public TargetDirectoryX As String
    Public TargetFilePathX As String
    Public TargetFileNameX As String
    Public CopyFilePathX As String
    Public TargetDirectoryV As String
    Public TargetFilePathV As String
    Public TargetFileNameV As String
    Public CopyFilePathV As String
    Public OSVersion As Integer
    '前回ログオフ時のファイルを確認する間の退避領域
    Public TempRegPath As String
    Public TempTargetFilePath As String
End Module
