''' <summary>
''' Holds the retriever's shared state as public module globals: a log record layout whose fields
''' are all strings, the Endrequest text constant, a port number, end and proceed flags, a
''' string-array work buffer and a counter.
''' </summary>
Module RetrieverData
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
  '*********************************************************
  'グローバル変数
  '*********************************************************
  Public Const Endrequest As String = "EndRequest"
  Public Port As Integer
  Public EndFlag As Boolean

  Public ProceedFlag As Boolean
  Public LogWk() As String
  Public ProceedCounter As Integer


End Module
