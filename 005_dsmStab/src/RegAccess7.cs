/*
 * Stores named string values in per-key INI-style files with a .sreg extension under the common
 * application data folder. It does this through the Win32 private profile API, always inside a
 * section called REG. GetReg and SetReg turn a key into a file path and delegate to GetIni and
 * PutIni. SetReg creates the file and its folder on first write and grants Everyone read and write
 * through AccessRightChange. DeleteReg blanks a value by writing an empty string. SetRegX, GetRegX
 * and DeleteRegX work on the current user's registry instead and share no state with the
 * file-based methods.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Security.AccessControl;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32;

namespace dsmStab
{

    sealed class RegAccess7
    {
        // [ API ]
        // □WriteSectionString
        [DllImport("KERNEL32.DLL", EntryPoint = "WritePrivateProfileStringA", SetLastError = true, CharSet = CharSet.Ansi, ExactSpelling = true)]
        public static extern int WritePrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpAppName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpString, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);

        // □ReadSectionString
        [DllImport("KERNEL32.DLL", EntryPoint = "GetPrivateProfileStringA", SetLastError = true, CharSet = CharSet.Ansi, ExactSpelling = true)]
        public static extern int GetPrivateProfileString([MarshalAs(UnmanagedType.VBByRefStr)] ref string lpAppName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpKeyName, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpDefault, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpReturnedString, int nSize, [MarshalAs(UnmanagedType.VBByRefStr)] ref string lpFileName);

        // [ INIファイル読み出し ]
        private static string GetIni(string ApName, string KeyName, string Defaults, string Filename)
        {
            // The result stays empty if the API call or the trimming throws.
            string GetIni = "";
            try
            {
                // 255 spaces give the API a writable buffer, and Len passes 255 as its size;
                // VBByRefStr lets the native call write back into strbuf.
                string strbuf = Strings.Space(255);
                GetPrivateProfileString(ref ApName, ref KeyName, ref Defaults, ref strbuf, Strings.Len(strbuf), ref Filename);
                // The text ends at the first NUL, so Left keeps what comes before it. If no NUL is
                // found, InStr gives 0, Left receives -1 and throws, and the catch leaves the
                // empty result.
                GetIni = Strings.Left(strbuf, (Strings.InStr(strbuf, "\0", Microsoft.VisualBasic.CompareMethod.Binary) - 1));

            }
            catch (System.Exception ex)
            {
                // エラー時）
            }
            return GetIni;
        }

        // [ INIファイル書き込み ]
        private static void PutIni(string ApName, string KeyName, string Param, string Filename, ref bool Rslt)
        {
            // This is replaced by the API result, where non-zero means success, or by false when
            // the call throws.
            Rslt = true;
            try
            {
                Rslt = WritePrivateProfileString(ref ApName, ref KeyName, ref Param, ref Filename) != 0;    // ファイル書き込み
            }
            catch (System.Exception ex)
            {
                // エラー時）
                Rslt = false;
            }
        }

        public static string GetReg(ref string key, ref string nm)
        {
            string GetReg = "";
            string filename;
            // A key of Software\DriveSensorManagement\Client becomes the file
            // ...\Software\DriveSensorManagement\Client.sreg under CommonApplicationData. A
            // missing file yields an empty string without calling the API.
            filename = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + key + ".sreg";
            if (File.Exists(filename))
            {
                GetReg = GetIni("REG", nm, "", filename);
            }
            return GetReg;
        }

        // [ 設定 ]
        public static bool SetReg(ref string key, ref string nm, ref string data)
        {
            string filename;
            bool stat = false;
            filename = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\" + key + ".sreg";
            // On first write, the parent folder is created if needed and an empty file is made.
            // The permission change happens while the create stream is still open, and the using
            // block closes that handle before PutIni writes.
            if (!File.Exists(filename))
            {
                if (!Directory.Exists(Directory.GetParent(filename).ToString()))
                    Directory.CreateDirectory(Directory.GetParent(filename).ToString());

                using (System.IO.FileStream fs = System.IO.File.Create(filename))
                {
                    AccessRightChange(filename);
                }
                Application.DoEvents();
            }
            // The return value is only what PutIni reports; a failed permission change does not
            // change it.
            PutIni("REG", nm, data, filename, ref stat);
            return stat;
        }

        /// <summary>
        /// Adds an allow rule for Everyone with Read and Write to the file's existing ACL. Any
        /// failure is shown in a message box and the caller continues.
        /// </summary>
        public static void AccessRightChange(string Path)
        {
            System.IO.FileInfo fileInfo = new System.IO.FileInfo(Path);
            try
            {
                //現在のセキュリティを取得する
                FileSecurity fSecurity = fileInfo.GetAccessControl();
                //アクセスルールを作成する
                FileSystemAccessRule rule = new FileSystemAccessRule("Everyone", FileSystemRights.Read | FileSystemRights.Write, AccessControlType.Allow);
                //アクセスルールを追加する
                fSecurity.AddAccessRule(rule);
                //変更したセキュリティを設定する
                fileInfo.SetAccessControl(fSecurity);
            }
            catch (System.Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
            fileInfo = null;
        }

        public static bool SetRegX(ref string key, ref string nm, ref string data)
        {
            bool SetReg;
            RegistryKey hkn;
            // CreateSubKey opens the key under HKEY_CURRENT_USER, or creates it if it is missing.
            hkn = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(key);
            hkn.SetValue(nm, data);
            SetReg = true;
            hkn.Close();
            return SetReg;
        }
        // [ 削除 ]
        public static bool DeleteReg(ref string key, ref string nm)
        {
            bool DeleteReg = true;
            // The value is only written when it currently reads as non-empty, and it is written as
            // an empty string. A missing file or an empty value returns true with no write.
            if (Operators.CompareString(GetReg(ref key, ref nm), "", false) != 0)
            {
                string data = "";
                DeleteReg = SetReg(ref key, ref nm, ref data);
            }
            return DeleteReg;
        }
        // [ 廃止 ]
        public static bool DeleteRegX(ref string key, ref string nm)
        {
            bool DeleteReg = false;
            RegistryKey hkn;
            // A missing key counts as success, and nothing else is touched.
            hkn = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key, true);
            if (hkn == null)
                return true;
            // The second argument false means an absent value or subkey does not throw.
            hkn.DeleteValue(nm, false);
            hkn.DeleteSubKey(nm, false);
            DeleteReg = true;
            hkn.Close();
            return DeleteReg;
        }
        // [廃止]
        public static string GetRegX(ref string key, ref string nm)
        {
            string GetReg;
            string data;
            RegistryKey hkn;

            hkn = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(key, false);
            GetReg = "";
            if (hkn == null)
            {
            }
            else
            {
                // A missing key yields an empty string; otherwise the stored value is converted to
                // a string.
                data = Conversions.ToString(hkn.GetValue(nm));
                if (string.Compare(data, null) != 0)
                    GetReg = data;
                hkn.Close();
            }
            return GetReg;
        }
    }
}
