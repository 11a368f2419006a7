Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

Module RegAccess7

  Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias "WritePrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Int32
  Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileStringA" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Int32, ByVal lpFileName As String) As Int32

  ''' <summary>
  ''' Reads one value from an INI-style file into a buffer of 255 spaces; the API writes the text
  ''' followed by a null char, so the result is everything before the first null, and longer values
  ''' come back cut to fit the buffer.
  ''' </summary>
  Private Function GetIni(ByVal ApName As String, ByVal KeyName As String, ByVal Defaults As String, ByVal Filename As String) As String
    Dim Result As String = ""
    Dim wk As String

    Try
      wk = Space(255)
      GetPrivateProfileString(ApName, KeyName, Defaults, wk, Len(wk), Filename)
      ' An exception here leaves Result empty, so a failed read looks the same as a missing key.
      Result = Left(wk, InStr(wk, vbNullChar) - 1)
    Catch ex As Exception
    End Try

    Return Result
  End Function
  ''' <summary>
  ''' Reports success through Rslt: the API returns nonzero on success, and an exception also yields
  ''' False.
  ''' </summary>
  Private Sub PutIni(ByVal ApName As String, ByVal KeyName As String, ByVal Param As String, ByVal Filename As String, ByRef Rslt As Boolean)
    Rslt = True
    Try
      Rslt = WritePrivateProfileString(ApName, KeyName, Param, Filename) <> 0
    Catch ex As Exception
      Rslt = False
    End Try
  End Sub
  ''' <summary>
  ''' Reads nm from section REG of the file key.sreg in the common application data folder; with the
  ''' key "Software\DriveSensorManagement\Server", the backslashes in the key become subfolders.
  ''' </summary>
  Public Function GetReg(ByRef key As String, ByRef nm As String) As String
    Dim Result As String = ""
    Dim Fl As String
    Fl = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & key & ".sreg"

    ' A missing file returns the same empty string as a missing value.
    If Not (System.IO.File.Exists(Fl)) Then
      Return ""
    End If
    Result = GetIni("REG", nm, "", Fl)
    Return Result
  End Function
  ''' <summary>
  ''' Reads value nm from HKEY_CURRENT_USER\key, opened read-only; a missing key or value gives an
  ''' empty string.
  ''' </summary>
  Public Function GetRegX(ByRef key As String, ByRef nm As String) As String
    Dim regkey As Microsoft.Win32.RegistryKey
    Dim wk As String
    regkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key, False)
    Dim rt As String = ""
    If (regkey Is Nothing) Then Return rt
    ' GetValue returns Object, which Option Strict Off converts to String; an absent value is
    ' Nothing and equals vbNullString.
    wk = regkey.GetValue(nm)
    If wk <> vbNullString Then rt = wk
    regkey.Close()
    Return rt
  End Function
  ''' <summary>
  ''' Writes nm=data into the .sreg file that GetReg reads; if the file is new, it first creates the
  ''' folder chain and an empty file with wider access rights.
  ''' </summary>
  Public Function SetReg(ByRef key As String, ByRef nm As String, ByRef data As String) As Boolean
    Dim Result As Boolean
    Dim Fl As String
    Fl = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & key & ".sreg"

    If Not (System.IO.File.Exists(Fl)) Then
      'フォルダがない場合は作成
      If Not (System.IO.Directory.Exists(System.IO.Directory.GetParent(Fl).ToString)) Then
        System.IO.Directory.CreateDirectory(System.IO.Directory.GetParent(Fl).ToString)
      End If


      Using fs As System.IO.FileStream = System.IO.File.Create(Fl)
        AccessRightChange(Fl)
      End Using
      System.Windows.Forms.Application.DoEvents()

    End If
    PutIni("REG", nm, data, Fl, Result)
    Return Result
  End Function

  ''' <summary>
  ''' Adds an Allow rule that grants Everyone Read and Write on the file, so other accounts can
  ''' update it; errors only show a message box, so SetReg goes on.
  ''' </summary>
  Public Sub AccessRightChange(ByVal Path As String)
    'アクセス権を取得するファイルとディレクトリ情報
    Dim dirInfo As New System.IO.FileInfo(Path)
    Try
      Dim rule As System.Security.AccessControl.FileSystemAccessRule
      'アクセス権を取得する
      Dim dirSecurity As System.Security.AccessControl.FileSecurity = dirInfo.GetAccessControl
      'アクセス規則を作成する
      rule = New System.Security.AccessControl.FileSystemAccessRule( _
          "Everyone", _
          System.Security.AccessControl.FileSystemRights.Read Or System.Security.AccessControl.FileSystemRights.Write, _
          System.Security.AccessControl.AccessControlType.Allow)
      'アクセス規則を追加する
      dirSecurity.AddAccessRule(rule)
      'アクセス権を設定する
      dirInfo.SetAccessControl(dirSecurity)
    Catch ex As Exception
      MessageBox.Show(ex.Message)
    End Try

    dirInfo = Nothing
  End Sub

  ''' <summary>
  ''' Creates or opens HKEY_CURRENT_USER\key and stores data as value nm.
  ''' </summary>
  Public Function SetRegX(ByRef key As String, ByRef nm As String, ByRef data As String) As Boolean
    Dim regkey As Microsoft.Win32.RegistryKey
    regkey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key)
    regkey.SetValue(nm, data)
    Dim rt As Boolean = True
    regkey.Close()
    Return rt
  End Function

  ''' <summary>
  ''' Blanks the value instead of removing it; GetReg reports an empty value the same as an absent
  ''' one, and an already-empty value skips the write.
  ''' </summary>
  Public Function DeleteReg(ByRef key As String, ByRef nm As String) As Boolean
    Dim rt As Boolean = True
    If GetReg(key, nm) = "" Then Return rt
    rt = SetReg(key, nm, "")
    Return rt
  End Function
  ''' <summary>
  ''' Removes both a value and a subkey named nm; with False, each call does nothing if the item is
  ''' absent, and a missing key also counts as success.
  ''' </summary>
  Public Function DeleteRegX(ByRef key As String, ByRef nm As String) As Boolean
    Dim regkey As Microsoft.Win32.RegistryKey
    regkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key, True)
    If (regkey Is Nothing) Then Return True
    regkey.DeleteValue(nm, False)
    regkey.DeleteSubKey(nm, False)
    Dim rt As Boolean = True
    regkey.Close()
    Return rt
  End Function
End Module
