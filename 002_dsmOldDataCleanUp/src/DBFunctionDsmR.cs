/*
 * Wraps a password-protected Jet database behind static helpers that return true or false instead
 * of throwing. DBOpen first takes an exclusive handle on a .lck file beside the database through
 * DBLock, then opens the connection. DBClose closes the connection and then releases that handle,
 * so the two calls are meant to pair. The static cn, cmd and dr fields are shared slots that
 * callers pass by ref. The record helpers build SQL text by joining the table name with the
 * caller's WHERE, SET and VALUES fragments as written. The last two methods clear read-only flags
 * through a folder tree and then delete it.
 */
using dsmOldDataCleanUp.My;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.ComponentModel;
using System.Data.OleDb;
using System.IO;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;
using JRO;

namespace dsmOldDataCleanUp
{
    [global::Microsoft.VisualBasic.CompilerServices.StandardModule]
    internal sealed class DBFunctionDsmR
    {
        /// <summary>
        /// Command and reader slots whose numbers match cn1 to cn4 and cn22; callers pass them by
        /// ref so each helper can replace the command it creates.
        /// </summary>
        public static OleDbCommand cmd1;
        public static OleDbDataReader dr1;
        public static OleDbCommand cmd2;
        public static OleDbDataReader dr2;
        public static OleDbCommand cmd3;
        public static OleDbDataReader dr3;
        public static OleDbCommand cmd4;
        public static OleDbDataReader dr4;
        public static OleDbCommand cmd22;
        public static OleDbDataReader dr22;
        /// <summary>
        /// File number of the lock file opened by DBLock's Open branch; the Close branch closes
        /// whatever number this holds, so only one lock is tracked at a time.
        /// </summary>
        public static int FileNum;
        private static string MsgDB200 = "MsgDB200 データベースを開けませんでした。";
        private static string MsgDB201 = "MsgDB201 データベースをクローズ出来ませんでした。";
        private static string MsgDB202 = "MsgDB202 データベースにアクセス出来ませんでした。";
        /// <summary>
        /// Connections start without a connection string; DBOpen sets one before each open.
        /// </summary>
        public static OleDbConnection cn1 = new OleDbConnection();
        public static OleDbConnection cn2 = new OleDbConnection();
        public static OleDbConnection cn3 = new OleDbConnection();
        public static OleDbConnection cn4 = new OleDbConnection();
        public static OleDbConnection cn22 = new OleDbConnection();
        
        /// <summary>
        /// Sw "Open" takes the lock and any other value releases it; the comparison is binary and
        /// case-sensitive, so "open" counts as a release.
        /// </summary>
        public static void DBLock(string DBPath, string DBName, string Sw)
        {
            string FileName;
            // Example: a path and the name dsmDatabase give path\dsmDatabase.lck, next to the
            // path\dsmDatabase.dsm that DBOpen opens.
            FileName = DBPath + @"\" + DBName + ".lck";
            // Retries every 30 ms with no limit until the open or close succeeds, so a process
            // that keeps the lock file open blocks this call indefinitely. A missing folder or a
            // refused access is not retried: the exception goes to the caller.
            while (true)
            {
                try
                {
                    if (Operators.CompareString(Sw, "Open", false) == 0)
                    {
                        FileNum = FileSystem.FreeFile();
                        // Append creates the file if it is missing without truncating it, and
                        // LockReadWrite refuses every other open, so a second caller of DBLock
                        // Open keeps retrying below until this handle is closed.
                        FileSystem.FileOpen(FileNum, FileName, Microsoft.VisualBasic.OpenMode.Append, Microsoft.VisualBasic.OpenAccess.Default, Microsoft.VisualBasic.OpenShare.LockReadWrite, -1);
                    }
                    else
                    {

                        // Closes the handle recorded by the last Open, so Close is meant to follow
                        // one.
                        FileSystem.FileClose(new int[] { FileNum });
                    }
                    break;
                }
                catch (Exception ex) when (!(ex is DirectoryNotFoundException || ex is UnauthorizedAccessException))
                {
                    ProjectData.SetProjectError(ex);
                    Thread.Sleep(30);
                    ProjectData.ClearProjectError();
                }
            }
        }

        public static bool DBOpen(ref OleDbConnection cn, string DataBaseName, string DataBasePath, string Sno)
        {
            bool functionReturnValue;

            functionReturnValue = false;
            try
            {

                // Data Source is DataBasePath\DataBaseName.dsm; the same path and name are used to
                // locate the .lck file.
                cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password='DB_PASSWORD_PLACEHOLDER';Data Source=" + DataBasePath + @"\" + DataBaseName + ".dsm";
                // The lock is taken before Open, so a second process waits here instead of opening
                // the database at the same time.
                DBLock(DataBasePath, DataBaseName, "Open");
                cn.Open();
                functionReturnValue = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                functionReturnValue = false;
                // Releases the lock taken above when the connection fails to open.
                DBLock(DataBasePath, DataBaseName, "Close");
                ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Closes the connection first, then releases the lock; the lock file is located from
        /// ServerData.DBPath and DBName, not from the connection.
        /// </summary>
        public static bool DBClose(ref OleDbConnection cn, string Sno)
        {
            bool functionReturnValue;

            //  DB Close
            functionReturnValue = false;
            try
            {
                cn.Close();
                functionReturnValue = true;
                // Runs only after Close succeeded; if Close throws, the lock stays held and false
                // is returned.
                DBLock(ServerData.DBPath, ServerData.DBName, "Close");
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                functionReturnValue = false;
                ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Runs SELECT COUNT(*) FROM TableName, adding WHERE plus the Where text when it is not
        /// empty. Example: TableName AccessInfo with Where "YMDHMS &lt; #...#" counts only rows
        /// older than that moment. RecordCount changes only on success; on failure it keeps its
        /// earlier value and false is returned.
        /// </summary>
        public static bool RecordCountGet(ref OleDbConnection cn, ref OleDbCommand cmd, ref OleDbDataReader dr, string DBName, string TableName, string Where, ref int RecordCount, string Sno)
        {
            bool functionReturnValue;
            string Sql;


            // SQL文を作成する。
            functionReturnValue = false;
            try
            {
                Sql = "SELECT COUNT(*) FROM ";
                Sql = Sql + TableName;
                // VB string comparison treats a null string as equal to "", so a null Where also
                // gives an unfiltered count.
                if (Operators.CompareString(Where, "", false) != 0)
                {
                    Sql = Sql + " WHERE " + Where;
                }
                cmd = new OleDbCommand(Sql, cn);
                // ExecuteScalar returns the single count value, which Conversions.ToInteger turns
                // into an int.
                RecordCount = Conversions.ToInteger(cmd.ExecuteScalar());
                functionReturnValue = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                functionReturnValue = false;
                ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }



        // テーブルの初期化
        public static bool TableInit(ref OleDbConnection cn, ref OleDbCommand cmd, ref OleDbDataReader dr, string DBName, string TableName, string Sno)
        {
            bool functionReturnValue;

            // SQL文を作成する。
            functionReturnValue = false;
            try
            {
                cmd = new OleDbCommand("DELETE FROM " + TableName, cn);
                cmd.ExecuteNonQuery();
                functionReturnValue = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                functionReturnValue = false;
                ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }

        /// <summary>
        /// An empty Where deletes every row, the same as TableInit; otherwise only matching rows
        /// are removed. True means the statement ran, even when it matched no rows.
        /// </summary>
        public static bool RecordDelete(ref OleDbConnection cn, ref OleDbCommand cmd, ref OleDbDataReader dr, string DBName, string TableName, string Where, string Sno)
        {
            bool functionReturnValue;

            // レコード削除
            functionReturnValue = false;
            try
            {
                if (Operators.CompareString(Where, "", false) != 0)
                {
                    cmd = new OleDbCommand("DELETE FROM " + TableName + " WHERE " + Where, cn);
                }
                else
                {
                    cmd = new OleDbCommand("DELETE FROM " + TableName, cn);
                }
                cmd.ExecuteNonQuery();
                functionReturnValue = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                functionReturnValue = false;
                ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }

        /// <summary>
        /// With Fields empty, Values must give one value per column in table order; otherwise
        /// Fields and Values pair up by position. Values go into the SQL as written, so string
        /// values need their own quotes.
        /// </summary>
        public static bool RecordInsert(ref OleDbConnection cn, ref OleDbCommand cmd, ref OleDbDataReader dr, string DBName, string TableName, string Fields, string Values, string Sno)
        {
            bool functionReturnValue;

            // レコード追加
            functionReturnValue = false;
            try
            {
                if (Operators.CompareString(Fields, "", false) == 0)
                {
                    cmd = new OleDbCommand("INSERT INTO " + TableName + " values(" + Values + ")", cn);
                }
                else
                {
                    cmd = new OleDbCommand("INSERT INTO " + TableName + " (" + Fields + ") values(" + Values + ")", cn);
                }
                cmd.ExecuteNonQuery();
                functionReturnValue = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                functionReturnValue = false;
                ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }

        /// <summary>
        /// With Where empty, the table is emptied and a single row built from Values is inserted,
        /// and SetValues is not read. Otherwise an UPDATE applies SetValues to the matching rows,
        /// and Values is not read. The delete and the insert are separate statements, so if the
        /// insert fails the table stays empty and false is returned.
        /// </summary>
        public static bool RecordUpdate(ref OleDbConnection cn, ref OleDbCommand cmd, ref OleDbDataReader dr, string DBName, string TableName, string Where, string SetValues, string Values, string Sno)
        {
            bool functionReturnValue;

            // レコード更新
            functionReturnValue = false;
            try
            {
                if (Operators.CompareString(Where, "", false) == 0)
                {
                    // AccessInfo : 全てクリアし、新規登録
                    cmd = new OleDbCommand("DELETE FROM " + TableName, cn);
                    cmd.ExecuteNonQuery();
                    cmd = new OleDbCommand("INSERT INTO " + TableName + " values(" + Values + ")", cn);
                    cmd.ExecuteNonQuery();
                }
                else
                {
                    cmd = new OleDbCommand("UPDATE " + TableName + " SET " + SetValues + " WHERE " + Where, cn);
                    cmd.ExecuteNonQuery();
                }
                functionReturnValue = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                functionReturnValue = false;
                ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }

        /// <summary>
        /// Works like a cursor. With RecCnt 0 it runs the query and keeps the reader in dr; with
        /// RecCnt above 0 it only advances the dr left by earlier calls. Each true result means one
        /// row is current in dr for the caller to read, and RecCnt counts the rows read so far.
        /// Example: three matching rows give true with RecCnt 1, 2 and 3, then false on the fourth
        /// call.
        /// </summary>
        public static bool RecordGet(ref OleDbConnection cn, ref OleDbCommand cmd, ref OleDbDataReader dr, string DBName, string TableName, string Where, ref int RecCnt, string Sno)
        {
            bool functionReturnValue;

            // 抽出
            functionReturnValue = false;
            try
            {
                if (RecCnt == 0)
                {
                    if (Operators.CompareString(Where, "", false) == 0)
                    {
                        cmd = new OleDbCommand("SELECT * FROM " + TableName, cn);
                    }
                    else
                    {
                        cmd = new OleDbCommand("SELECT * FROM " + TableName + " WHERE " + Where, cn);
                    }
                    dr = cmd.ExecuteReader();
                }
                // Past the last row there is no row to read: false is returned and RecCnt kept.
                if (dr.Read())
                {
                    RecCnt = checked(RecCnt + 1);
                    functionReturnValue = true;
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                functionReturnValue = false;
                ProjectData.ClearProjectError();
            }

            return functionReturnValue;
        }
        // フォルダ＆サブフォルダの削除
        public static void DeleteDirectory(string dir)
        {
            // A missing folder is not an error: the method returns without doing anything.
            if (!Directory.Exists(dir))
            {
                return;
            }
            var di = new DirectoryInfo(dir);
            // A recursive Delete fails on read-only entries, so the whole tree is cleared first.
            RemoveReadonlyAttribute(di);
            di.Delete(true);
        }
        public static void RemoveReadonlyAttribute(DirectoryInfo dirInfo)
        {
            ////カレントディレクトリの属性を削除
            if ((dirInfo.Attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
            {
                // Assigning Normal clears every other attribute as well, such as Hidden, not only
                // ReadOnly.
                dirInfo.Attributes = FileAttributes.Normal;
            }

            ////ファイルの属性を削除
            foreach (var fi in dirInfo.GetFiles())
            {
                if ((fi.Attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
                {
                    fi.Attributes = FileAttributes.Normal;
                }
            }
            ////ディレクトリに対して再帰的に呼び出す
            foreach (var di in dirInfo.GetDirectories())
            {
                RemoveReadonlyAttribute(di);
            }
        }
    }

}
