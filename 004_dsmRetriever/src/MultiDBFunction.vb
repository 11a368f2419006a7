Option Strict On
Module MultiDBFunction

    ''' <summary>
    ''' Serialises database access through a lock file named DBName.lck in DBPath, opened in append
    ''' mode with OpenShare.LockReadWrite. With Sw "Open", it retries every 30 ms until the open
    ''' succeeds, so a second holder blocks until the first closes. The handle goes out through
    ''' FileNum1 and must be passed back for the close. Any other Sw closes the handle in FileNum1.
    ''' </summary>
    Public Sub DBLock1(ByVal DBPath As String, ByVal DBName As String, _
                            ByVal Sw As String, ByRef FileNum1 As Integer)

        Dim DBLockFileName As String

        DBLockFileName = DBPath & "\" & DBName & ".lck"
        Do While 1 = 1
            Try
                If Sw = "Open" Then
                    FileNum1 = FreeFile()
                    FileOpen(FileNum1, DBLockFileName, OpenMode.Append, , OpenShare.LockReadWrite, -1)
                    Exit Do
                Else
                    FileClose(FileNum1)
                End If
            Catch ex As Exception When Not (TypeOf ex Is System.IO.DirectoryNotFoundException OrElse TypeOf ex Is UnauthorizedAccessException)
                'only a lock held by another is waited for; a missing folder or a refused access fails the open
                System.Threading.Thread.Sleep(30)
                Continue Do
            End Try
            ' Reached after the close branch, so a close is tried once and never retried.
            Exit Do
        Loop

    End Sub

    ''' <summary>
    ''' Points the Jet OLE DB connection at DataBasePath\DataBaseName.dsm and takes the lock file
    ''' before opening. The lock is then held for as long as the connection stays open. Returns
    ''' False, with the lock released, if any step throws.
    ''' </summary>
    Public Function DBOpen1(ByRef cn As System.Data.OleDb.OleDbConnection, _
                                      ByVal DataBaseName As String, _
                                      ByVal DataBasePath As String, _
                                      ByVal Sno As String, _
                                      ByRef FileNum1 As Integer _
                                      ) As Boolean
        Try
            cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password='<DB_PASSWORD>';" & _
                        "Data Source=" & DataBasePath & "\" & _
                        DataBaseName & ".dsm"
            '-- DBLock
            DBLock1(DataBasePath, DataBaseName, "Open", FileNum1)
            '-- DBOpen
            cn.Open()
        Catch ex As Exception
            ' Releases the lock taken just before, so a failed cn.Open does not leave other
            ' callers waiting forever.
            DBLock1(DataBasePath, DataBaseName, "Close", FileNum1)
            Return False
        End Try
        Return True
    End Function

    Public Function DBClose1(ByRef cn As System.Data.OleDb.OleDbConnection, _
                                    ByVal Sno As String, _
                                    ByRef FileNum1 As Integer _
                                    ) As Boolean
        Try
            cn.Close()
            ' Uses the module-level DBPath and DBName, so it frees the lock only when DBOpen1 was
            ' given those same values. If cn.Close throws, this step is skipped and False is
            ' returned.
            Call DBLock1(DBPath, DBName, "Close", FileNum1)
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function
End Module
