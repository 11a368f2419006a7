/*
 * Keeps a single instance of a supervisor running that restarts dsmWatcher.exe from the program
 * folder whenever it disappears. Main reads its poll interval and wait count from the application
 * config and then loops forever. Each pass checks a stop flag kept in the file store of
 * RegAccess7, looks for the watcher process and sleeps. When the watcher has been missing for
 * KickLoop passes, InspectLog hands a log record to dsmAgent.exe and waits for it, and Main then
 * writes an urgency value and calls ProcessFork to start the watcher again. DataArea holds all the
 * shared static state: value names, timing, flags and the pending log record.
 */
using dsmStab.My;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics;
using System.Threading;
using System.Windows.Forms;

namespace dsmStab
{

    /// <summary>
    /// Static state shared by Main and InspectLog. The const strings are value names inside the
    /// .sreg file built from RegKey.
    /// </summary>
    sealed class DataArea
    {
        public const string RegKey = @"Software\DriveSensorManagement\Client";
        public const string EndRequest = "EndRequest";
        public const string RegBaseDate = "BaseDate";
        public const string RegBaseTime = "BaseTime";
        public const string RegBaseSeqNo = "BaseSeqNo";
        public const string RegBaseDateV = "BaseDateV";
        public const string RegBaseTimeV = "BaseTimeV";
        public const string RegBaseSeqNoV = "BaseSeqNoV";
        public const string RegUrgency = "Urgency";
        public const string RegDSPath = "DriveSensorPath";
        public const string RegClientParam = "ClientParameter";
        public static string RegWk;
        public static string RegPath;
        public static string RegPathV;
        public static string ClientParam;
        public const string RegMode = "Mode";
        public const string RegIP = "IPAddress";
        public const string RegPort = "PortNo";
        public static string IP;
        public static string Port;
        public const string RegLastLogoffTarget = "LastLogoffTarget";
        public const string RegLastLogoffTargetV = "LastLogoffTargetV";
        public static string LastLogoffTarget;
        public static string LastLogoffTargetV;
        public const string RegLastRegPath = "LastRegPath";
        public static string LastRegPath;
        public const string RegLastRegPathV = "LastRegPathV";
        public static string LastRegPathV;

        public static bool EndFlag = false;
        /// <summary>
        /// Set to true by whichever step is about to act and cleared to false after it, so it only
        /// carries a decision within one step.
        /// </summary>
        public static bool ProceedFlag = false;
        public static bool WkFlag = false;
        public static bool SendErrFlag = false;
        public static string UserName;
        public static string MachineName;
        public static string TargetFileName;
        public static string TargetFilePath;
        public static string TargetDirectory;
        public static int BaseDate;
        public static int BaseTime;
        public static int BaseSeqNo;
        public static DateTime BaseNow;
        public static int CurrentDate;
        public static int CurrentTime;
        public static int CurrentSeqNo;
        public static string ApPath;
        public static string CopyFilePath;
        public static string Urgency;
        public static string UrgencyV;
        public static int StabIntvl;
        public static int StabLoopCnt;
        public static string Configwk;
        public static int EndIntvl;
        public static int KickLoop;
        public static bool DSEndFlag;
        public static int DSLoopCnt;
        public static int DSSLoopCnt;
        public static bool DSSEndFlag;
        public static string DriveSensorPath;
        public static bool DRExistFlag;
        public static string StabPath;
        public static LogFmt_STR LogFmt;
        public static string[] LogWk;
        /// <summary>
        /// Filled when the watcher is first seen missing and kept until the restart check passes it
        /// to InspectLog.
        /// </summary>
        public static LogFmt_STR LogDSFmt;
        public static LogFmt_STR LogDSSFmt;
        public static string ExeString;
        public static DateTime WkNow;
        public static bool WatchFlag;
        public static bool LoFlag;
        /// <summary>
        /// Twelve text fields that InspectLog joins in declaration order into one comma-separated
        /// line. The struct is passed to InspectLog by value, so InspectLog works on a copy.
        /// </summary>
        public struct LogFmt_STR
        {
            public string YMD;
            public string HMS;
            public string QQ;
            public string L;
            public string XXXX;
            public string N9999;
            public string FF;
            public string A;
            public string S88888888;
            public string BB;
            public string UU;
            public string MM;
        }
    }


    
    sealed partial class dsmStab
    {
        /// <summary>
        /// This is a static field rather than a const because GetReg and SetReg take it by ref,
        /// which needs a variable.
        /// </summary>
        static string EndRequestStab = "EndRequestStab";

        [System.STAThreadAttribute()]
        public static void Main()
        {


            // Reads the appSettings section of this executable's configuration file.
            System.Configuration.AppSettingsReader ConfigReader = new System.Configuration.AppSettingsReader();
            //二重起動防止
            if (Information.UBound(Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName)) != 0)
            {
                // UBound is the process count minus one, so any result other than 0 means another
                // process with this name exists, and this one ends.
                ProjectData.EndApp();
            }
            //Stab起動間隔・待ち回数取得
            DataArea.EndIntvl = 3;
            DataArea.KickLoop = 10;
            // A missing or non-numeric setting throws into the catch. Values parsed before the
            // throw are kept; for example, a valid EndIntvl is kept together with the default
            // KickLoop.
            try
            {
                DataArea.Configwk = ConfigReader.GetValue("EndIntvl", typeof(string)).ToString();
                DataArea.EndIntvl = int.Parse(DataArea.Configwk);
                DataArea.Configwk = ConfigReader.GetValue("KickLoop", typeof(string)).ToString();
                DataArea.KickLoop = int.Parse(DataArea.Configwk);
            }
            catch (System.Exception ex)
            {
                //エラー時はデフォルト値設定
            }
            // The total wait must be 15 to 60 seconds, or both values return to 3 and 10. For
            // example, EndIntvl 5 and KickLoop 20 give 100, so the defaults are used; 2 and 10
            // give 20, which is kept.
            int wkTime = checked(DataArea.EndIntvl * DataArea.KickLoop);
            if (wkTime < 15 | wkTime > 60)
            {
                DataArea.EndIntvl = 3;
                DataArea.KickLoop = 10;
            }
            string DriveSensorWatcher;
            //Stabプログラム格納場所retrieval
            DataArea.ApPath = Application.StartupPath;

            DriveSensorWatcher = DataArea.ApPath + @"\dsmWatcher.exe";
            //Windowsユーザ名・端末名取得
            DataArea.UserName = System.Environment.UserName;
            DataArea.MachineName = System.Environment.MachineName;
            //更新プログラム監視ループ
            DataArea.DSLoopCnt = 0;
            DataArea.DSEndFlag = false;
            while (true)
            {
                int PID = 0;
                string myName;
                myName = "dsmWatcher.exe";
                // These are local copies of the consts, because the RegAccess7 methods take their
                // arguments by ref.
                string regKey = DataArea.RegKey;
                string regName = DataArea.EndRequest;
                string regData;
                //終了要求検出
                DataArea.RegWk = RegAccess7.GetReg(ref regKey, ref EndRequestStab);
                // A stop request of "1" is reset to "0" before exiting, so the next start is not
                // stopped at once.
                if (Operators.CompareString(DataArea.RegWk, "1", false) == 0)
                {
                    regData = "0";
                    RegAccess7.SetReg(ref regKey, ref EndRequestStab, ref regData);
                    ProjectData.EndApp();
                }
                else if (Operators.CompareString(DataArea.RegWk, "", false) == 0)
                {
                    // An empty read means the .sreg file or the value is absent; writing "0"
                    // creates it.
                    regData = "0";
                    RegAccess7.SetReg(ref regKey, ref EndRequestStab, ref regData);
                }

                // DSEndFlag means the watcher was seen missing; each later pass counts toward
                // KickLoop.
                if (DataArea.DSEndFlag)
                {
                    DataArea.DSLoopCnt = DataArea.DSLoopCnt + 1;
                    // With the defaults, 10 passes of 3 seconds give about 30 seconds of grace
                    // before a restart.
                    if (DataArea.DSLoopCnt >= DataArea.KickLoop)
                    {
                        myName = "dsmWatcher.exe";
                        // If the watcher has come back within the grace period, nothing is started
                        // and only the reset below runs.
                        if (!ProcessAliveCheck(ref myName, Strings.Len("dsmWatcher.exe"), ref PID))
                        {
                            DataArea.DSLoopCnt = 0;
                            // This blocks until dsmAgent.exe exits, so the stop flags are checked
                            // again afterwards.
                            InspectLog(DataArea.LogDSFmt);
                            DataArea.ProceedFlag = true;
                            if (Operators.CompareString(RegAccess7.GetReg(ref regKey, ref EndRequestStab), "1", false) == 0)
                            {
                                DataArea.ProceedFlag = false;
                            }
                            else if (Operators.CompareString(RegAccess7.GetReg(ref regKey, ref regName), "1", false) == 0)
                            {
                                DataArea.ProceedFlag = false;
                            }
                            if (DataArea.ProceedFlag)
                            {
                                string urgencyName = DataArea.RegUrgency;
                                // The value stored under the name Urgency is the string "Urgency"
                                // itself.
                                regData = DataArea.RegUrgency;
                                RegAccess7.SetReg(ref regKey, ref urgencyName, ref regData);
                                ProcessFork(true, DriveSensorWatcher, "dsmWatcher.exe");
                                DataArea.ProceedFlag = false;
                            }
                        }
                        // Both are reset whatever the outcome, so the next detection of a missing
                        // watcher starts a fresh count.
                        DataArea.DSEndFlag = false;
                        DataArea.DSLoopCnt = 0;
                    }
                }
                else
                {
                    // Only the first pass that finds the watcher missing records the time; later
                    // passes take the DSEndFlag branch.
                    if (!ProcessAliveCheck(ref myName, Strings.Len("dsmWatcher.exe"), ref PID))
                    {
                        DataArea.DSEndFlag = true;
                        DataArea.DSLoopCnt = 0;
                        DataArea.WkNow = System.DateTime.Now;
                        // The year minus 2000, the month and the day are each padded to two
                        // digits, giving six digits. HMS follows the same pattern, so 9:05:07
                        // becomes "090507".
                        DataArea.LogDSFmt.YMD = Strings.Format(DataArea.WkNow.Year - 2000, "00") + Strings.Format(DataArea.WkNow.Month, "00") + Strings.Format(DataArea.WkNow.Day, "00");
                        DataArea.LogDSFmt.HMS = Strings.Format(DataArea.WkNow.Hour, "00") + Strings.Format(DataArea.WkNow.Minute, "00") + Strings.Format(DataArea.WkNow.Second, "00");
                        DataArea.LogDSFmt.QQ = "00";
                        DataArea.LogDSFmt.L = "Y";
                        DataArea.LogDSFmt.XXXX = "0000";
                        DataArea.LogDSFmt.N9999 = "0000";
                        DataArea.LogDSFmt.FF = "Y1";
                        DataArea.LogDSFmt.A = "";
                        DataArea.LogDSFmt.S88888888 = "00000000";
                        DataArea.LogDSFmt.BB = "";
                        DataArea.LogDSFmt.UU = DataArea.UserName;
                        DataArea.LogDSFmt.MM = DataArea.MachineName;
                    }
                }
                // EndIntvl is in seconds, so the default pause is 3000 ms.
                Thread.Sleep(DataArea.EndIntvl * 1000);
            }
        }

        /// <summary>
        /// Reports a log record unless a stop was requested under EndRequestStab or EndRequest. The
        /// report is written as ClientParameter in the .sreg file, and then dsmAgent.exe runs to
        /// completion.
        /// </summary>
        public static void InspectLog(DataArea.LogFmt_STR LogData)
        {
            DataArea.ProceedFlag = true;
            string regKey = DataArea.RegKey;
            string regName = DataArea.EndRequest;
            if (Operators.CompareString(RegAccess7.GetReg(ref regKey, ref EndRequestStab), "1", false) == 0)
            {
                DataArea.ProceedFlag = false;
            }
            else if (Operators.CompareString(RegAccess7.GetReg(ref regKey, ref regName), "1", false) == 0)
            {
                DataArea.ProceedFlag = false;
            }
            if (DataArea.ProceedFlag)
            {
                try
                {
                    // Twelve fields are joined with eleven commas; the empty A and BB fields show
                    // up as adjacent commas.
                    DataArea.ClientParam = LogData.YMD + "," + LogData.HMS + "," + LogData.QQ + "," + LogData.L + "," + LogData.XXXX + "," + LogData.N9999 + "," + LogData.FF + "," + LogData.A + "," + LogData.S88888888 + "," + LogData.BB + "," + LogData.UU + "," + LogData.MM;
                    string paramName = DataArea.RegClientParam;
                    RegAccess7.SetReg(ref regKey, ref paramName, ref DataArea.ClientParam);
                    DataArea.ExeString = DataArea.ApPath + @"\dsmAgent.exe";
                    // WaitForExit holds the caller until the agent ends. A failure to start, such
                    // as a missing exe, is swallowed, and the flow continues.
                    Process RDMExeHandle = Process.Start(DataArea.ExeString);
                    RDMExeHandle.WaitForExit();
                }
                catch (System.Exception ex)
                {
                    //error
                }
            }
            // ProceedFlag is cleared on every path, so no decision leaks into Main.
            DataArea.ProceedFlag = false;
        }

        /// <summary>
        /// Strips the last four characters, expected to be ".exe", from myName and reports whether
        /// a process of that name exists. For example, "dsmWatcher.exe" with length 14 is cut to
        /// "dsmWatcher". The first match's ID is stored in ProcessID, and ProcessID is left
        /// unchanged when there is none.
        /// </summary>
        public static bool ProcessAliveCheck(ref string myName, int ExeLength, ref int ProcessID)
        {
            bool stat;
            // Only the processes of that name: under Mono, reading the name of a process that ended
            // after GetProcesses throws, where GetProcessesByName passes over it.
            Process[] processes = Process.GetProcessesByName(Strings.Mid(myName, 1, (ExeLength - 4)));
            stat = false;
            foreach (Process element in processes)
            {
                // The compare is binary, so case must match exactly.
                if (Operators.CompareString(element.ProcessName, Strings.Mid(myName, 1, (ExeLength - 4)), false) == 0)
                {
                    ProcessID = element.Id;
                    stat = true;
                    break;
                }
            }
            return stat;
        }
    }
}
