using Microsoft.VisualBasic;

namespace dsmOldDataCleanUp
{
    /// <summary>
    /// The server's paths and clean-up schedule, as ServerData.vb holds them for dsmRetriever.
    /// </summary>
    [global::Microsoft.VisualBasic.CompilerServices.StandardModule()]
    internal sealed class ServerData
    {
        public static string RegWk;
        public static string ApPath;      // exeの場所
        public static string DBPath;      // DBの場所
        public static string DBFullPath;  // DBのフルパス
        public static string DBName;

        // 自動実行時間・回数設定
        public static int TimerTime;
        public static int TimerDay;
        public static int TimerMonth;
    }
}
