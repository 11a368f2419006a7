Imports System
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.IO
Imports System.Windows.Forms


''' <summary>
''' Stores string settings per key, either in an INI-format file named after the key with a .sreg
''' extension under the common application data folder (GetReg, SetReg, DeleteReg) or under
''' HKEY_CURRENT_USER (the X variants); dsmAgent calls the file-based trio.
''' </summary>
Module RegAccess7
    ''' <summary>
    ''' Win32 ANSI profile writer; it returns nonzero when the value was written, which PutIni turns
    ''' into its Boolean result.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" ( _
    ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal lpString As String, _
    ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Copies the value, or lpDefault when it is absent, into the caller's preallocated buffer and
    ''' ends it with Chr(0).
    ''' </summary>
    Public Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" ( _
    ByVal lpAppName As String, _
    ByVal lpKeyName As String, _
    ByVal lpDefault As String, _
    ByVal lpReturnedString As String, _
    ByVal nSize As Integer, _
    ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Any exception, including a bad path, yields "" rather than an error.
    ''' </summary>
    Private Function GetIni(ByVal ApName As String, ByVal KeyName As String, _
      ByVal Defaults As String, ByVal Filename As String) As String
        Dim Wk As String = ""

        Try
            Dim WkParam As String
            ' A 255-character buffer, so a value is returned truncated to fit it.
            WkParam = Space(255)
            GetPrivateProfileString(ApName, KeyName, Defaults, WkParam, Len(WkParam), Filename)
            ' Keeps the text before the terminator: "abc" fills the buffer as "abc" & Chr(0) &
            ' spaces, InStr gives 4 and Left keeps 3 characters; if no Chr(0) were found, Left(-1)
            ' throws and the Catch leaves "".
            WkParam = Left(WkParam, InStr(WkParam, Chr(0)) - 1)
            Wk = WkParam
        Catch ex As Exception
        End Try
        Return Wk
    End Function

    ''' <summary>
    ''' The result goes back through Rslt instead of a return value; it is False on an API failure
    ''' or an exception.
    ''' </summary>
    Private Sub PutIni(ByVal ApName As String, ByVal KeyName As String, _
      ByVal Param As String, ByVal Filename As String, ByRef Rslt As Boolean)

        Rslt = True
        Try
            Rslt = WritePrivateProfileString(ApName, KeyName, Param, Filename) <> 0
        Catch ex As Exception
            Rslt = False
        End Try
    End Sub

    ''' <summary>
    ''' Section is always "REG"; when the file does not exist it returns "" without creating it.
    ''' </summary>
    Public Function GetReg(ByRef key As String, ByRef nm As String) As String
        Dim Wk As String = ""
        Dim IniFile As String

        ' Backslashes in key become subfolders: key "A\B" maps to the common application data
        ' folder & "\A\B.sreg".
        IniFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & key & ".sreg"
        If System.IO.File.Exists(IniFile) = False Then
        Else
            Wk = GetIni("REG", nm, "", IniFile)
        End If

        Return Wk
    End Function

    ''' <summary>
    ''' Returns "" when the HKCU key or the value is missing.
    ''' </summary>
    Public Function GetRegX(ByRef key As String, ByRef nm As String) As String
        Dim rg As RegistryKey
        Dim Wk As String

        rg = Registry.CurrentUser.OpenSubKey(key, False)
        GetRegX = ""
        If rg Is Nothing Then
        Else
            Wk = rg.GetValue(nm)
            ' Comparing with Nothing also treats an empty string as missing, so both give "".
            If Wk <> Nothing Then
                GetRegX = Wk
            End If
            rg.Close()
        End If
    End Function

    ''' <summary>
    ''' Creates the file, and its parent folders, on first use, then writes nm=data under section
    ''' "REG"; the return value is the result from PutIni.
    ''' </summary>
    Public Function SetReg(ByRef key As String, ByRef nm As String, ByRef data As String) As Boolean
        Dim IniFile As String
        Dim SetRslt As Boolean

        IniFile = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & key & ".sreg"
        If System.IO.File.Exists(IniFile) = False Then
            Dim myFolder As String
            Dim File1 As FileStream = Nothing

            ' The parent may be several folders deep because key can contain backslashes.
            myFolder = System.IO.Directory.GetParent(IniFile).ToString

            If System.IO.Directory.Exists(myFolder) = False Then
                System.IO.Directory.CreateDirectory(myFolder)
            End If

            Try
                File1 = System.IO.File.Create(IniFile)     '初期ファイル作成

                ' Permissions are widened while the file is new, before any value is written, so
                ' other users' processes can read and write it.
                AccessRightChange(IniFile)

            Finally
                ' The handle is released before PutIni reopens the file through the API.
                If Not (File1 Is Nothing) Then
                    File1.Close()
                    Dim d As System.IDisposable
                    d = File1
                    d.Dispose()
                End If
            End Try
            Application.DoEvents()
        Else
        End If
        PutIni("REG", nm, data, IniFile, SetRslt)
        Return SetRslt
    End Function

    ''' <summary>
    ''' Adds an Allow rule for Everyone with Read and Write to the file's ACL; a failure is shown in
    ''' a message box and not rethrown, so SetReg still goes on to write.
    ''' </summary>
    Public Sub AccessRightChange(ByVal Path As String)

        Dim myFileInfo As System.IO.FileInfo = New System.IO.FileInfo(Path)
        Try
            Dim file_sec As System.Security.AccessControl.FileSecurity = myFileInfo.GetAccessControl()
            Dim rule As System.Security.AccessControl.FileSystemAccessRule
            rule = New System.Security.AccessControl.FileSystemAccessRule( _
                "Everyone", _
                System.Security.AccessControl.FileSystemRights.Read Or System.Security.AccessControl.FileSystemRights.Write, _
                System.Security.AccessControl.AccessControlType.Allow)
            file_sec.AddAccessRule(rule)
            myFileInfo.SetAccessControl(file_sec)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        'オブジェクトを解放
        myFileInfo = Nothing
    End Sub

    ''' <summary>
    ''' Creates the key if it is missing and returns True; exceptions are not caught.
    ''' </summary>
    Public Function SetRegX(ByRef key As String, ByRef nm As String, ByRef data As String) As Boolean
        Dim rg As RegistryKey

        rg = Registry.CurrentUser.CreateSubKey(key)
        rg.SetValue(nm, data)
        SetRegX = True
        rg.Close()
    End Function

    ''' <summary>
    ''' Clears the entry by writing an empty string, which GetReg then reads as ""; the write is
    ''' skipped when the value is already empty or the file is missing, and True is returned.
    ''' </summary>
    Public Function DeleteReg(ByRef key As String, ByRef nm As String) As Boolean
        DeleteReg = True
        If GetReg(key, nm) = "" Then
        Else
            DeleteReg = SetReg(key, nm, "")
        End If
    End Function

    ''' <summary>
    ''' A missing key counts as success; both deletes pass False, so an absent value or absent
    ''' subkey named nm raises no error.
    ''' </summary>
    Public Function DeleteRegX(ByRef key As String, ByRef nm As String) As Boolean
        Dim rg As RegistryKey

        rg = Registry.CurrentUser.OpenSubKey(key, True)
        If rg Is Nothing Then Return True

        rg.DeleteValue(nm, False)
        rg.DeleteSubKey(nm, False)
        DeleteRegX = True
        rg.Close()
    End Function
End Module
