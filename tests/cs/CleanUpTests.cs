using System;
using System.Linq;
using Xunit;
using static VbTests.Install;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CsTests
{
    /// <summary>
    /// dsmOldDataCleanUp (002), run as the server runs it, over entries that dsmRetriever stored.
    /// </summary>
    public class CleanUpTests : IDisposable
    {
        private readonly string old = DateTime.Now.AddMonths(-2).ToString("yyMMdd");
        private readonly string recent = DateTime.Now.AddDays(-1).ToString("yyMMdd");

        public CleanUpTests()
        {
            Reset();
            // The clean-up that dsmRetriever starts finds another hour and waits.
            SetReg(Server, "RegTimerTime", ((DateTime.Now.Hour + 1) % 24).ToString());
            StartRetriever();
            for (int i = 0; i < 200; i++)
            {
                Assert.Equal("OK", Send(old + ",100000," + i + ",L,0000,0000,IN,A,00000000,an old entry,user1,m1"));
            }
            Assert.Equal("OK", Send(recent + ",100000,01,L,0000,0000,LG,A,00000000,BB,user1,m1"));
            SetReg(Server, "EndRequest", "1");
            Assert.True(WaitFor(() => !Running("dsmRetriever") && !Running("dsmOldDataCleanUp"), 20));
            SetReg(Server, "RegTimerTime", DateTime.Now.Hour.ToString());
            SetReg(Server, "RegTimerMonth", "1");
        }

        public void Dispose()
        {
            StopAll();
        }

        [Fact]
        public void AtItsHourOldRowsAreDeletedAndTheDatabaseCompacted()
        {
            SetReg(Server, "RegTimerDay", "0");
            int pages = int.Parse(Rows("PRAGMA page_count")[0]);

            // A server with a day-first regional format: the cutoff stays the date it is.
            string culture = Environment.GetEnvironmentVariable("LC_ALL");
            Environment.SetEnvironmentVariable("LC_ALL", "en_GB.UTF-8");
            Start("dsmOldDataCleanUp").Dispose();
            Environment.SetEnvironmentVariable("LC_ALL", culture);

            Assert.True(WaitFor(() => Rows("SELECT YMD FROM AccessInfo").SequenceEqual(new[] { recent }), 20), "the old rows stay");
            Assert.True(WaitFor(() => GetReg(Server, "CleanUpworking") == "0", 20));
            Assert.Equal("0", Rows("PRAGMA freelist_count")[0]);
            Assert.True(int.Parse(Rows("PRAGMA page_count")[0]) < pages, "not compacted");
            Assert.True(Running("dsmOldDataCleanUp"), "it ended instead of waiting for the next hour");
        }

        [Fact]
        public void OnAnotherWeekdayNothingIsDeleted()
        {
            SetReg(Server, "RegTimerDay", (((int)DateTime.Now.DayOfWeek + 1) % 7 + 1).ToString());

            Start("dsmOldDataCleanUp").Dispose();

            System.Threading.Thread.Sleep(5000);
            Assert.Equal(201, Rows("SELECT YMD FROM AccessInfo").Count);
            Assert.Equal("", GetReg(Server, "CleanUpworking"));
        }

        [Fact]
        public void CleanUpEndRequerstEndsItAndIsSetBack()
        {
            SetReg(Server, "CleanUpEndRequerst", "1");

            using (var cleanUp = Start("dsmOldDataCleanUp"))
            {
                Assert.True(cleanUp.WaitForExit(20000));
            }
            Assert.Equal("0", GetReg(Server, "CleanUpEndRequerst"));
            Assert.Equal(201, Rows("SELECT YMD FROM AccessInfo").Count);
        }
    }
}
