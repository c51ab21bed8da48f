/*
 * Starts the network service as a daemon under mono-service and checks how it handles files
 * dropped into a watched folder, with its settings written beside the exe. RunningService's
 * constructor waits for the lock file, which holds the daemon's process id. When settings were
 * written, it also waits for an inotify handle. Stop and Dispose end the daemon with SIGTERM.
 * Every test gets fresh GUID-named folders, but the settings file is one path in the build folder,
 * shared by all tests.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Xunit;

namespace TordeDorNetworkService.Tests
{
    /// <summary>
    /// Runs the built service under mono-service, as the README starts it, with PAService.xml beside
    /// the exe naming a temporary watched folder and a temporary working folder.
    /// </summary>
    sealed class RunningService : IDisposable
    {
        public readonly string Watched = NewFolder();
        public readonly string Working = NewFolder();
        private readonly string lockFile = Path.Combine(NewFolder(), "service.lock");

        public static readonly string Settings = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PAService.xml");

        public RunningService(bool writeSettings = true)
        {
            // Each instance overwrites the settings file that the previous one wrote, naming only
            // its own watched folder.
            if (writeSettings) File.WriteAllText(Settings, "<?xml version='1.0' encoding='UTF-8' ?><PAService><NetworkPath>" + Watched + "</NetworkPath></PAService>");
            // WaitForExit returns once mono-service has launched the daemon. The daemon itself is
            // reached later only through the lock file.
            Process.Start(new ProcessStartInfo("mono-service", "-d:" + Working + " -l:" + lockFile + " " + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TordeDorNetworkService.exe")) { UseShellExecute = false }).WaitForExit();
            Assert.True(WaitFor(() => File.Exists(lockFile)));
            if (!writeSettings)
            {
                // Without settings, the only sign of life awaited is the service writing its
                // settings file, since no folder is named to watch.
                Assert.True(WaitFor(() => File.Exists(Settings)));
                return;
            }
            // Watching has begun once the service holds an inotify instance (Mono's folder watcher).
            string pid = File.ReadAllText(lockFile).Trim();
            // Polls the daemon's open descriptors under /proc until one is an inotify handle, for
            // up to WaitFor's default 10 seconds.
            bool watching = WaitFor(() =>
            {
                using (Process list = Process.Start(new ProcessStartInfo("ls", "-l /proc/" + pid + "/fd") { UseShellExecute = false, RedirectStandardOutput = true }))
                    return list.StandardOutput.ReadToEnd().Contains("inotify");
            });
            // Stops the daemon before the assertion throws, because a constructor that throws
            // leaves the caller no object to dispose.
            if (!watching) Stop();
            Assert.True(watching);
            Thread.Sleep(200);
        }

        /// <summary>Drops a file into the watched folder whole, as a client's copy does: written aside, then renamed.</summary>
        public void Drop(string name, string content)
        {
            // Writing under a .part name and then moving it means the watched name only ever
            // appears with its full content.
            File.WriteAllText(Path.Combine(Watched, name + ".part"), content);
            File.Move(Path.Combine(Watched, name + ".part"), Path.Combine(Watched, name));
        }

        public static string NewFolder()
        {
            return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName;
        }

        /// <summary>
        /// Polls every 100 ms until the condition holds or the time runs out, then evaluates it
        /// once more so the result matches the final state. With 10 seconds that is about 100
        /// polls.
        /// </summary>
        public static bool WaitFor(Func<bool> condition, int seconds = 10)
        {
            Stopwatch watch = Stopwatch.StartNew();
            while (!condition() && watch.Elapsed.TotalSeconds < seconds) Thread.Sleep(100);
            return condition();
        }

        /// <summary>Stops the service as a service manager does (SIGTERM); true when it ended.</summary>
        public bool Stop()
        {
            // A missing lock file counts as already stopped.
            if (!File.Exists(lockFile)) return true;
            string pid = File.ReadAllText(lockFile).Trim();
            // kill with no signal option sends SIGTERM. The daemon has ended once its /proc entry
            // disappears.
            Process.Start(new ProcessStartInfo("kill", pid) { UseShellExecute = false }).WaitForExit();
            return WaitFor(() => !Directory.Exists("/proc/" + pid));
        }

        public void Dispose() { Stop(); }
    }

    public class ServiceTests
    {
        [Fact]
        public void StartWithoutSettingsWritesTheSkeletonAndWatchesTheFolderOnceItIsNamed()
        {
            // With the settings removed, the first run writes the skeleton. Disposing that run
            // stops the daemon before the file is read, and its NetworkPath must be empty.
            File.Delete(RunningService.Settings);
            using (new RunningService(writeSettings: false)) { }
            Assert.Equal("", new System.Xml.XmlDocument { InnerXml = File.ReadAllText(RunningService.Settings) }.SelectSingleNode("//PAService/NetworkPath").InnerText.Trim());
            using (RunningService service = new RunningService())
            {
                service.Drop("TordeDorTestService.txt", "test");
                Assert.True(RunningService.WaitFor(() => File.Exists(Path.Combine(service.Watched, "TordeDorTestServiceOK.txt"))));
            }
        }

        [Fact]
        public void TestFileIsRenamedOkReplacingAnOldOne()
        {
            using (RunningService service = new RunningService())
            {
                // An OK file already in place must be replaced, and the renamed test file's
                // content must win.
                File.WriteAllText(Path.Combine(service.Watched, "TordeDorTestServiceOK.txt"), "old");
                service.Drop("TordeDorTestService.txt", "new");
                Assert.True(RunningService.WaitFor(() => !File.Exists(Path.Combine(service.Watched, "TordeDorTestService.txt"))));
                Assert.Equal("new", File.ReadAllText(Path.Combine(service.Watched, "TordeDorTestServiceOK.txt")));
            }
        }

        [Fact]
        public void CommandFileIsTakenAndStartsTheReportEngineWithItsSwitches()
        {
            using (RunningService service = new RunningService())
            {
                // CRLF-separated lines: the topic first, then key=value switches.
                service.Drop("TordeDorCommand1.txt",
                    "HistorySuppliers\r\nDataFile=/data/2026.df1\r\nBookyear=2026\r\nEntityCodeFrom=S001\r\nEntityCodeT=S999\r\nPeriodFrom=1\r\nPeriodTo=12\r\n");
                string result = Path.Combine(service.Working, "TordeDorCommand1.txt");
                // Requiring a non-zero length stops a created but still empty result from passing.
                // The command file must also have been renamed with a P suffix in the watched
                // folder.
                Assert.True(RunningService.WaitFor(() => File.Exists(result) && new FileInfo(result).Length > 0));
                Assert.True(File.Exists(Path.Combine(service.Watched, "TordeDorCommand1P.txt")));
                // Mono's Process.Start reads a backslash as an escape, so "<folder>\TORDEDOR.LBS" arrives without it.
                Assert.Equal(service.Working + "TORDEDOR.LBS /NETW_SERV=1 /DATAFILE=/data/2026.df1 /HISTSUP=1 /ENTITYCODEFROM=S001 /ENTITYCODETO=S999" +
                             " /BOOKYEAR=2026 /PERFROM=1 /PERTO=12 /SortEntity= /SortTransactions= /OPEN_ONLY=-1 /TOTALIZE=-1 /FIRSTPERPREV= /RESULTFILE=TordeDorCommand1",
                             File.ReadAllText(result));
            }
        }

        [Fact]
        public void StoppedServiceWatchesNoMore()
        {
            // No using block here: the test stops the daemon itself, then checks that a dropped
            // file stays unrenamed for a full second.
            RunningService service = new RunningService();
            Assert.True(service.Stop());
            service.Drop("TordeDorTestService.txt", "test");
            Thread.Sleep(1000);
            Assert.False(File.Exists(Path.Combine(service.Watched, "TordeDorTestServiceOK.txt")));
        }
    }
}
