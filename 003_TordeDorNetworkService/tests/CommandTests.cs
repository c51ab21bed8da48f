/*
 * Checks how PerformTordeDorCommand turns a command file into the switch line it passes on, by
 * reading back the result file written in the working folder. Each case uses a new folder that is
 * also made the current directory. A case that should start nothing is detected by the result file
 * never appearing within a shorter wait.
 */
using System;
using System.IO;
using System.Threading;
using Xunit;

namespace TordeDorNetworkService.Tests
{
    /// <summary>
    /// The command file rules, through PerformTordeDorCommand: the report engine stand-in (Omnis.exe
    /// beside the service) writes the switches it got into the result file in the working folder.
    /// </summary>
    public class CommandTests
    {
        /// <summary>
        /// Writes the command file, runs it and waits up to waitSeconds for a non-empty result,
        /// then 100 ms more for the write to finish; the result is cut by the folder path's length
        /// so the expected strings need no temporary path, and null means no result file.
        /// </summary>
        private static string Perform(string content, int waitSeconds = 10)
        {
            string folder = RunningService.NewFolder();
            Directory.SetCurrentDirectory(folder);
            File.WriteAllText(Path.Combine(folder, "TordeDorCommand7P.txt"), content);
            new TordeDorWatcher().PerformTordeDorCommand(Path.Combine(folder, "TordeDorCommand7P.txt"), "TordeDorCommand7.txt");
            string result = Path.Combine(folder, "TordeDorCommand7.txt");
            RunningService.WaitFor(() => File.Exists(result) && new FileInfo(result).Length > 0, waitSeconds);
            Thread.Sleep(100);
            return File.Exists(result) ? File.ReadAllText(result).Substring(folder.Length) : null;
        }

        [Fact]
        public void HistoryClientsTakesKeysInAnyOrderWithLfLines()
        {
            // Keys may come in any order and with LF line ends, and a trailing blank line is
            // ignored.
            Assert.Equal("TORDEDOR.LBS /NETW_SERV=1 /DATAFILE=/d/2026.df1 /HISTCLI=1 /ENTITYCODEFROM=C1 /ENTITYCODETO=C9 /BOOKYEAR=2026 /PERFROM=3 /PERTO=4" +
                         " /SortEntity=Name /SortTransactions=Date /OPEN_ONLY=1 /TOTALIZE=0 /FIRSTPERPREV=1 /RESULTFILE=TordeDorCommand7",
                         Perform("HistoryClients\nDataFile=/d/2026.df1\nFirstPeriodPrev=1\nTotalise=0\nOutstandingOnly=1\nSortTransactions=Date\nSortEntity=Name\n" +
                                 "PeriodTo=4\nPeriodFrom=3\nEntityCodeT=C9\nEntityCodeFrom=C1\nBookyear=2026\n\n"));
        }

        [Fact]
        public void MissingAndUnparsableNumbersGiveMinusOneAndEntityCodeFMatchesAnyEnding()
        {
            // Totalise=yes gives TOTALIZE=-1 and the absent OutstandingOnly gives OPEN_ONLY=-1,
            // while other absent keys leave their switch empty; Path serves as the data file, and
            // EntityCodeFirst counts as EntityCodeFrom.
            Assert.Equal("TORDEDOR.LBS /NETW_SERV=1 /DATAFILE=x.df1 /HISTSUP=1 /ENTITYCODEFROM=F7 /ENTITYCODETO= /BOOKYEAR= /PERFROM= /PERTO=" +
                         " /SortEntity= /SortTransactions= /OPEN_ONLY=-1 /TOTALIZE=-1 /FIRSTPERPREV= /RESULTFILE=TordeDorCommand7",
                         Perform("HistorySuppliers\r\nPath=x.df1\r\nEntityCodeFirst=F7\r\nTotalise=yes\r\n"));
        }

        [Theory]
        [InlineData("EntityCodeFrom=C\"1")]
        [InlineData("EntityCodeFrom=C1 /DELETE=1")]
        public void UnsafeValueStartsNothing(string line)
        {
            // A quote, or a value that would add a switch of its own, must stop the command, so no
            // result appears within 2 seconds.
            Assert.Null(Perform("HistoryClients\r\nDataFile=/d/2026.df1\r\n" + line + "\r\n", 2));
        }

        [Fact]
        public void FileOfOneLineStartsNothing()
        {
            // A file holding only the command line starts nothing.
            Assert.Null(Perform("HistoryClients\r\n", 2));
        }
    }
}
