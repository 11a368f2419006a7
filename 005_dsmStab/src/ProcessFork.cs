using System.Diagnostics;
using System.Threading;

namespace dsmStab
{
    sealed partial class dsmStab
    {
        // Fork true makes sure the program runs, and false kills it; nothing is done when it is
        // already in the wanted state.
        public static void ProcessFork(bool Fork, string Dvn, string ExeName)
        {
            int ProcessID = 0;
            if (ProcessAliveCheck(ref ExeName, ExeName.Length, ref ProcessID) == Fork)
            {
                return;
            }
            if (Fork)
            {
                Process.Start(Dvn);
            }
            else
            {
                // A failed lookup or kill goes straight to the state check.
                try
                {
                    Process.GetProcessById(ProcessID).Kill();
                }
                catch (System.Exception)
                {
                }
            }
            // プロセスの状態が切り替わったことを確認する
            for (int I = 1; I <= 10; I++)
            {
                if (ProcessAliveCheck(ref ExeName, ExeName.Length, ref ProcessID) == Fork)
                {
                    return;
                }
                Thread.Sleep(100);
            }
        }
    }
}
