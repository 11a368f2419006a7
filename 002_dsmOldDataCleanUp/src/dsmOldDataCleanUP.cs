/*
 * Runs as a single-instance background loop that wakes every ten minutes. At a scheduled hour and
 * weekday it deletes AccessInfo rows older than a set number of months from the Jet database and
 * then compacts the database. The schedule and stop requests come from registry values read on
 * every pass, with defaults used when a value is empty. The database is opened through
 * DBFunctionDsmR, which holds a lock file until DBClose, and that close comes before CompactDB
 * because compaction overwrites the database file. A working flag in the registry is set to 1
 * during the cleanup and back to 0 after compaction.
 */
using dsmOldDataCleanUp.My;               
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data.OleDb;
using System.Diagnostics;
using System.IO;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;
using JRO;

namespace dsmOldDataCleanUp
{
    [global::Microsoft.VisualBasic.CompilerServices.StandardModule()]
    internal sealed class dsmOldDataCleanUP
    {
        [STAThread]
        public static void Main()
        {
            // GetProcessesByName includes this process, so an upper bound of 0 means it is the
            // only one running; with two copies running the bound is 1 and this copy exits.
            if (Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName).GetUpperBound(0) != 0)
            {
                ProjectData.EndApp();
            }
            ServerData.ApPath = Application.StartupPath;
            // The database lives in a subfolder of the all-users application data folder.
            ServerData.DBPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\DriveSensorManagement";
            ServerData.DBFullPath = ServerData.DBPath + @"\" + @"dsmDatabase.dsm";
            ServerData.DBName = "dsmDatabase";

            string work;
            // Marks that the cleanup already ran in the current matching hour. With a ten-minute
            // sleep the hour matches on up to six passes; the flag lets only the first pass run
            // the cleanup, and it resets once the day or hour stops matching.
            var DBNonHitFg = false;
            string regKey;
            string regName;
            string regValue;
            while (true)
            {
                regKey = @"Software\DriveSensorManagement\Server";
                regName = CleanUpData.RegCleanUpEndRequest;
                // A stop request of 1 is reset to 0 before exiting, so the next start is not
                // stopped at once.
                if (Operators.CompareString(RegAccess7.GetReg(ref regKey, ref regName), "1", false) == 0)
                {
                    regKey = @"Software\DriveSensorManagement\Server";
                    regName = CleanUpData.RegCleanUpEndRequest;
                    regValue = "0";
                    RegAccess7.SetReg(ref regKey, ref regName, ref regValue);
                    ProjectData.EndApp();
                }
                regKey = @"Software\DriveSensorManagement\Server";
                regName = "RegTimerTime";
                ServerData.RegWk = RegAccess7.GetReg(ref regKey, ref regName);
                if (Operators.CompareString(ServerData.RegWk, "", false) != 0)
                {
                    // Hour of day, 0 to 23, compared with DateTime.Now.Hour; the default is 3.
                    ServerData.TimerTime = int.Parse(ServerData.RegWk);
                }
                else
                {
                    ServerData.TimerTime = 3;
                }
                regKey = @"Software\DriveSensorManagement\Server";
                regName = "RegTimerDay";
                ServerData.RegWk = RegAccess7.GetReg(ref regKey, ref regName);
                if (Operators.CompareString(ServerData.RegWk, "", false) != 0)
                {
                    // Weekday to run: 0 means every day, otherwise DayOfWeek + 1, so 1 is Sunday
                    // and 7 is Saturday; the default 2 is Monday.
                    ServerData.TimerDay = int.Parse(ServerData.RegWk);
                }
                else
                {
                    ServerData.TimerDay = 2;
                }
                regKey = @"Software\DriveSensorManagement\Server";
                regName = "RegTimerMonth";
                ServerData.RegWk = RegAccess7.GetReg(ref regKey, ref regName);
                if (Operators.CompareString(ServerData.RegWk, "", false) != 0)
                {
                    // Number of months of data to keep; the default is 12.
                    ServerData.TimerMonth = int.Parse(ServerData.RegWk);
                }
                else
                {
                    ServerData.TimerMonth = 12;
                }


                // Example: TimerMonth 12 puts the cutoff exactly one year before now, to the
                // second, and rows whose YMDHMS is earlier are deleted.
                var dt = DateTime.Now.AddMonths(checked(0 - ServerData.TimerMonth));
                // Jet reads a #date# literal month first (or year first) whatever the regional
                // format, so the cutoff is written year first.
                work = "YMDHMS < #" + dt.ToString("yyyy/MM/dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#";
                // True on days that are not run days, which resets the flag so the next run day
                // cleans up again; Sunday has DayOfWeek 0, so TimerDay 1 matches it.
                if (!(ServerData.TimerDay == 0 | ServerData.TimerDay == checked((int)DateTime.Now.DayOfWeek + 1)))
                {
                    DBNonHitFg = false;
                }
                else if (DateTime.Now.Hour == ServerData.TimerTime)
                {
                    if (!DBNonHitFg)
                    {
                        if (Operators.CompareString(ServerData.DBPath, "", false) != 0)
                        {
                            regKey = @"Software\DriveSensorManagement\Server";
                            regName = CleanUpData.RegCleanUpEndRequest;
                            // A stop request is honored here as well, before the working flag is
                            // raised.
                            if (Operators.CompareString(RegAccess7.GetReg(ref regKey, ref regName), "1", false) == 0)
                            {
                                regKey = @"Software\DriveSensorManagement\Server";
                                regName = CleanUpData.RegCleanUpEndRequest;
                                regValue = "0";
                                RegAccess7.SetReg(ref regKey, ref regName, ref regValue);
                                ProjectData.EndApp();
                            }
                            regKey = @"Software\DriveSensorManagement\Server";
                            regName = CleanUpData.RegCleanUpworking;
                            regValue = "1";
                            RegAccess7.SetReg(ref regKey, ref regName, ref regValue);
                            // Any failed step from here on ends the process through EndApp.
                            if (!DBFunctionDsmR.DBOpen(ref DBFunctionDsmR.cn1, ServerData.DBName, ServerData.DBPath, "1"))
                            {
                                ProjectData.EndApp();
                            }
                            var recCnt = 0;
                            // Counts the rows older than the cutoff; when there are none the
                            // deletes are skipped, but the database is still closed and compacted.
                            if (!DBFunctionDsmR.RecordCountGet(ref DBFunctionDsmR.cn1, ref DBFunctionDsmR.cmd1, ref DBFunctionDsmR.dr1, ServerData.DBPath, "AccessInfo", work, ref recCnt, "2"))
                            {
                                ProjectData.EndApp();
                            }

                            if (recCnt > 0)
                            {
                                if (!DBFunctionDsmR.RecordDelete(ref DBFunctionDsmR.cn1, ref DBFunctionDsmR.cmd1, ref DBFunctionDsmR.dr1, ServerData.DBPath, "AccessInfo", work, "3"))
                                {
                                    ProjectData.EndApp();
                                }
                                // Counts again after the delete; if rows still match the cutoff,
                                // the same DELETE runs once for each row counted.
                                if (!DBFunctionDsmR.RecordCountGet(ref DBFunctionDsmR.cn1, ref DBFunctionDsmR.cmd1, ref DBFunctionDsmR.dr1, ServerData.DBPath, "AccessInfo", work, ref recCnt, "4"))
                                {
                                    ProjectData.EndApp();
                                }
                                if (recCnt > 0)
                                {
                                    for (int i = 1; i <= recCnt; i++)
                                    {
                                        // 抽出レコード削除（繰り返し回数分）
                                        if (!DBFunctionDsmR.RecordDelete(ref DBFunctionDsmR.cn1, ref DBFunctionDsmR.cmd1, ref DBFunctionDsmR.dr1, ServerData.DBPath, "AccessInfo", work, "5"))
                                        {
                                            ProjectData.EndApp();
                                        }
                                    }
                                }
                            }
                            // The connection and lock file must be closed before CompactDB, which
                            // compacts from the database file and then overwrites it.
                            if (!DBFunctionDsmR.DBClose(ref DBFunctionDsmR.cn1, "6"))
                            {
                                ProjectData.EndApp();
                            }
                            // DBを圧縮
                            CompactDB("6");
                            regKey = @"Software\DriveSensorManagement\Server";
                            regName = CleanUpData.RegCleanUpworking;
                            regValue = "0";
                            RegAccess7.SetReg(ref regKey, ref regName, ref regValue);
                        }
                        DBNonHitFg = true;
                    }
                }
                else
                {
                    DBNonHitFg = false;
                }
                Thread.Sleep(600000); // 10分（10x60x1000ミリ秒）待つ
            }
        }

        // DB圧縮
        // 引数　・・・　Sno
        // 戻り値　・・・　常にTrue
        // 注意　・・・　DBを圧縮するため、排他状態で処理する。
        private static bool CompactDB(string Sno)
        {
            bool returnValue;
            // Create jet engine object
            var Jeto = new JRO.JetEngineClass();
            returnValue = true; // default True
            try
            {
                string SourceDb;
                string CurrentDb;
                string sourceConnection;
                string destConnection;

                // Compacts into Compact_dsmDatabase.dsm in the same folder, copies that file over
                // the original, then deletes the copy.
                SourceDb = ServerData.DBPath + @"\dsmDatabase.dsm";
                CurrentDb = ServerData.DBPath + @"\Compact_dsmDatabase.dsm";
                sourceConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password='DB_PASSWORD_PLACEHOLDER';Data Source=" + SourceDb;
                destConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password='DB_PASSWORD_PLACEHOLDER';Data Source=" + CurrentDb;

                // 作成前にファイル削除
                File.Delete(CurrentDb);
                // CompactDatabase will not write to an existing file, which is why any leftover
                // copy, such as one left when File.Copy failed on an earlier run, is deleted
                // first; it also needs the source to have no open connection.
                Jeto.CompactDatabase(sourceConnection, destConnection);
                // If the copy fails, the original stays as it was and the compacted file is left
                // for the next run to delete.
                File.Copy(CurrentDb, SourceDb, true);    // 上書きあり
                File.Delete(CurrentDb);
            }
            catch (Exception ex)
            {
                // An exception from any step is swallowed here, so a failed compaction goes
                // unreported.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            return returnValue;
        }
    }

}
