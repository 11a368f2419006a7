using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using Xunit;
using static VbTests.Install;

namespace CsTests
{
    /// <summary>
    /// dsmStab (005), run as a client machine runs it: started by dsmWatcher, or alone.
    /// </summary>
    public class StabTests : IDisposable
    {
        public StabTests()
        {
            Reset();
            SetReg(Client, "DriveSensorPath", Path.Combine(Folder, "missing", "DriveSensor.exe"));
            StartRetriever();
        }

        public void Dispose()
        {
            StopAll();
        }

        private static int Stored(string kind)
        {
            return Rows("SELECT L FROM AccessInfo WHERE L = '" + kind + "'").Count;
        }

        [Fact]
        public void AStoppedWatcherIsRecordedAndStartedAgainWithoutTheReplay()
        {
            SetReg(Client, "Urgency", "Urgency");
            Process watcher = Start("dsmWatcher");
            Assert.True(WaitFor(() => Running("dsmStab"), 20));
            // Only a start that skips the replay leaves LastLogoffTarget unset; one that replays
            // sets it, 60 seconds after its start.
            SetReg(Client, "LastLogoffTarget", "before");

            watcher.Kill();

            Assert.True(WaitFor(() => Stored("Y") == 1, 60), "no Y entry");
            Assert.True(WaitFor(() => Process.GetProcessesByName("dsmWatcher").Any(again => again.Id != watcher.Id), 10), "dsmWatcher.exe was not started again");
            Assert.True(WaitFor(() => GetReg(Client, "LastLogoffTarget") == "" && GetReg(Client, "Urgency") == "", 10), "the replay was not skipped");
        }

        [Fact]
        public void EndRequestStabEndsItAndIsSetBack()
        {
            SetReg(Client, "EndRequestStab", "1");

            using (var stab = Start("dsmStab"))
            {
                Assert.True(stab.WaitForExit(20000));
            }
            Assert.Equal("0", GetReg(Client, "EndRequestStab"));
        }

        [Fact]
        public void UnderEndRequestAStoppedWatcherIsNeitherRecordedNorStarted()
        {
            SetReg(Client, "EndRequest", "1");

            Start("dsmStab").Dispose();

            System.Threading.Thread.Sleep(40000);
            Assert.True(Running("dsmStab"));
            Assert.False(Running("dsmWatcher"));
            Assert.Equal(0, Stored("Y"));
        }
    }
}
