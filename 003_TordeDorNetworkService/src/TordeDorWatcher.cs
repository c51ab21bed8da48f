using System;
using System.Linq;
using System.IO;
using System.IO.Compression;
using System.Threading;
using System.Reflection;
using System.Diagnostics;

namespace TordeDorNetworkService
{
    class TordeDorWatcher
    {
        #region Global Variables

        clsSettingsXML _clsSettings;

        #endregion

        private FileSystemWatcher fileWatch;
        private string strWorkingDirectory = string.Empty;

        public TordeDorWatcher()
        {
        }

        /// <summary>
        /// Method checks for file creation in the specified directory
        /// </summary>
        public void CheckForFile()
        {
            _clsSettings = new clsSettingsXML();
            // The path must already be set in PAService.xml; an empty or missing folder makes the
            // Path assignment below throw.
            _clsSettings.GetSettings(ref strWorkingDirectory);

            fileWatch = new FileSystemWatcher();
            fileWatch.Path = strWorkingDirectory;
            fileWatch.IncludeSubdirectories = false;
            // Only .txt names raise events, so test and command files must use that extension.
            fileWatch.Filter = "*.txt";

            //Notify filters enable us to choose what type of changes to be notified of.
            //Here we will be monitoring for file and folder name changes, last write and last access time changes.
            fileWatch.NotifyFilter = NotifyFilters.FileName | NotifyFilters.DirectoryName | NotifyFilters.LastWrite | NotifyFilters.LastAccess;

            fileWatch.Changed += new FileSystemEventHandler(OnChanged);
            fileWatch.Created += new FileSystemEventHandler(OnChanged);
            fileWatch.Deleted += new FileSystemEventHandler(OnChanged);
            fileWatch.Renamed += new RenamedEventHandler(OnChanged);

            //To start monitoring situation we set this property to true
            fileWatch.EnableRaisingEvents = true;
        }

        /// <summary>
        /// Checks for file activity in the specified directory, file test connection event
        ///     created or renamed where we need to delete any previous result file and 
        ///     rename the file to indicate file transfer is successful
        /// Action event
        ///     created or renamed indicates it needs to read and perform command
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnChanged(object sender, FileSystemEventArgs e)
        {
            // Changed and Deleted events reach this handler too but are ignored; only a new or
            // renamed file counts as a request.
            if(e.ChangeType == WatcherChangeTypes.Created || e.ChangeType == WatcherChangeTypes.Renamed)
            {
                if (e.Name == "TordeDorTestService.txt")
                {
                    // File.Move fails if the target exists, so an earlier confirmation must be
                    // removed first.
                    if (File.Exists(strWorkingDirectory + "\\TordeDorTestServiceOK.txt")) File.Delete(strWorkingDirectory + "\\TordeDorTestServiceOK.txt");

                    //Give time for file to complete save process in client
                    System.Threading.Thread.Sleep(25);
                    // Renaming the test file to the OK name is the signal clients poll for to
                    // learn the service is alive. A file the client still holds is left as it is.
                    try { File.Move(strWorkingDirectory + "\\TordeDorTestService.txt", strWorkingDirectory + "\\TordeDorTestServiceOK.txt"); }
                    catch (IOException) { }
                }

                // The P.txt and OK.txt names are excluded because the service's own renames raise
                // Created or Renamed events again and would loop.
                if (e.Name.StartsWith("TordeDorCommand") && !e.Name.EndsWith("P.txt") && !e.Name.EndsWith("OK.txt"))
                {
                    //Give time for file to complete save process in client
                    System.Threading.Thread.Sleep(25);
                    ReadTordeDorCommand(e.FullPath);
                }
            }
        }

        /// <summary>
        /// Stop monitoring process
        /// </summary>
        public void StopWatcher()
        {
            fileWatch.EnableRaisingEvents = false;
        }

        /// <summary>
        /// Command processing preparation to read command file 
        ///     move the file to procesing state P.txt, then pass over to next action
        /// </summary>
        /// <param name="strFullPath"></param>
        public void ReadTordeDorCommand(string strFullPath)
        {
            FileInfo _fileInfo = new FileInfo(strFullPath);
            string _fileNameStatus = string.Empty;

            // Example: TordeDorCommand1.txt becomes TordeDorCommand1P.txt. Replace acts on every
            // ".txt" in the name, not only the ending.
            _fileNameStatus = _fileInfo.Directory.ToString() + "\\" + _fileInfo.Name.Replace(".txt", "P.txt");
            // Moving to the P name marks the request as taken, and the filter in OnChanged keeps
            // it from being picked up twice. A file the client still holds is not taken.
            try { File.Move(strFullPath, _fileNameStatus); }
            catch (IOException) { return; }

            // Passes the original name, not the P name, so the result file is named after the
            // client's request.
            PerformTordeDorCommand(_fileNameStatus, _fileInfo.Name);

            _fileInfo = null;
        }

        /// <summary>
        /// Processing parameters from command file 
        ///     and start the report program with them
        /// </summary>
        /// <param name="strFullPath"></param>
        /// <param name="strFileResult"></param>
        public void PerformTordeDorCommand(string strFullPath, string strFileResult)
        {
            // Expected layout: first line is the report type, second line is key=datafile path,
            // then key=value lines in any order.
            StreamReader _sr = new StreamReader(strFullPath);
            string _strData;
            string[] _strTokens;

            int _i1 = -1;
            int _i2 = -1;
            string _strLine;
            string _reportType = string.Empty;
            string _pathYear = string.Empty;
            string _bookYear = string.Empty;
            string _strEntityCodeFrom = string.Empty;
            string _strEntityCodeTo = string.Empty;
            string _PeriodFrom = string.Empty;
            string _PeriodTo = string.Empty;
            // Numeric switches stay -1 when their key is absent or does not parse, and -1 is what
            // is passed on.
            int _detailedList = -1;
            int _totalize = -1;
            int _openOnly = -1;
            string _SortEntity = string.Empty;
            string _SortTransactions = string.Empty;
            int _NewPagePerClient = -1;
            int _AlignDescription = -1;
            string _FirstPeriodPrev = string.Empty;

            _strData = _sr.ReadToEnd();
            _sr.Close();
            _sr = null;

            // Splitting on both CR and LF with empty entries removed handles CRLF and bare LF
            // files alike, but blank lines no longer count as positions.
            _strTokens = _strData.Split(new[] { '\r', '\n' }, System.StringSplitOptions.RemoveEmptyEntries);

            // A file with fewer than two non-empty lines starts nothing.
            if (_strTokens.Length < 2) return;
            _reportType = _strTokens[0];
            _i1 = _strTokens[1].IndexOf("=") + 1;
            _pathYear = _strTokens[1].Substring(_i1);

            _i2 = 2;
            while (_i2 < _strTokens.Length)
            {
                _strLine = _strTokens[_i2];
                // A line with no '=' gives index 0, so the whole line would be taken as the value.
                _i1 = _strTokens[_i2].IndexOf("=") + 1;

                if (_strLine.StartsWith("Bookyear=")) _bookYear = _strTokens[_i2].Substring(_i1);
                // This key has no '=' in its test, so any line starting with EntityCodeF matches;
                // its value still starts after the first '='.
                if (_strLine.StartsWith("EntityCodeF")) _strEntityCodeFrom = _strTokens[_i2].Substring(_i1);
                if (_strLine.StartsWith("EntityCodeT=")) _strEntityCodeTo = _strTokens[_i2].Substring(_i1);
                if (_strLine.StartsWith("PeriodFrom=")) _PeriodFrom = _strTokens[_i2].Substring(_i1);
                if (_strLine.StartsWith("PeriodTo=")) _PeriodTo = _strTokens[_i2].Substring(_i1);
                if (_strLine.StartsWith("DetailedList=")) _detailedList = Int32.TryParse(_strTokens[_i2].Substring(_i1), out _detailedList) ? _detailedList : -1;
                if (_strLine.StartsWith("Totalise=")) _totalize = Int32.TryParse(_strTokens[_i2].Substring(_i1), out _totalize) ? _totalize : -1;
                if (_strLine.StartsWith("OutstandingOnly=")) _openOnly = Int32.TryParse(_strTokens[_i2].Substring(_i1), out _openOnly) ? _openOnly : -1;
                if (_strLine.StartsWith("SortEntity=")) _SortEntity = _strTokens[_i2].Substring(_i1);
                if (_strLine.StartsWith("SortTransactions=")) _SortTransactions = _strTokens[_i2].Substring(_i1);
                if (_strLine.StartsWith("NewPagePerClient=")) _NewPagePerClient = Int32.TryParse(_strTokens[_i2].Substring(_i1), out _NewPagePerClient) ? _NewPagePerClient : -1;
                if (_strLine.StartsWith("AlignDescription=")) _AlignDescription = Int32.TryParse(_strTokens[_i2].Substring(_i1), out _AlignDescription) ? _AlignDescription : -1;
                if (_strLine.StartsWith("FirstPeriodPrev=")) _FirstPeriodPrev = _strTokens[_i2].Substring(_i1);
                _i2 += 1;
            }

            string[] _switchValues = { _pathYear, _strEntityCodeFrom, _strEntityCodeTo, _bookYear, _PeriodFrom, _PeriodTo,
                                       _SortEntity, _SortTransactions, _FirstPeriodPrev, strFileResult };
            // Every text value goes unquoted into one command line; one bad value rejects the
            // whole request and nothing is started.
            if (!_switchValues.All(IsPlainSwitchValue)) return;

            string strParameters = string.Empty;
            // Any type other than these two leaves the parameters empty, and nothing is started.
            if (_reportType == "HistoryClients")
            {
                strParameters = Directory.GetCurrentDirectory()
                                         + @"\TORDEDOR.LBS /NETW_SERV=1 /DATAFILE="
                                         + _pathYear
                                         + " /HISTCLI=1"
                                         + " /ENTITYCODEFROM=" + _strEntityCodeFrom
                                         + " /ENTITYCODETO=" + _strEntityCodeTo
                                         + " /BOOKYEAR=" + _bookYear
                                         + " /PERFROM=" + _PeriodFrom
                                         + " /PERTO=" + _PeriodTo
                                         + " /SortEntity=" + _SortEntity
                                         + " /SortTransactions=" + _SortTransactions
                                         + " /OPEN_ONLY=" + _openOnly
                                         + " /TOTALIZE=" + _totalize
                                         + " /FIRSTPERPREV=" + _FirstPeriodPrev
                                         + " /RESULTFILE=" + strFileResult.Replace(".txt", "");
            }
            if (_reportType == "HistorySuppliers")
            {
                strParameters = Directory.GetCurrentDirectory()
                                         + @"\TORDEDOR.LBS /NETW_SERV=1 /DATAFILE="
                                         + _pathYear
                                         + " /HISTSUP=1"
                                         + " /ENTITYCODEFROM=" + _strEntityCodeFrom
                                         + " /ENTITYCODETO=" + _strEntityCodeTo
                                         + " /BOOKYEAR=" + _bookYear
                                         + " /PERFROM=" + _PeriodFrom
                                         + " /PERTO=" + _PeriodTo
                                         + " /SortEntity=" + _SortEntity
                                         + " /SortTransactions=" + _SortTransactions
                                         + " /OPEN_ONLY=" + _openOnly
                                         + " /TOTALIZE=" + _totalize
                                         + " /FIRSTPERPREV=" + _FirstPeriodPrev
                                         + " /RESULTFILE=" + strFileResult.Replace(".txt", "");
            }

            // The engine is looked up beside this assembly, while the library path above comes
            // from the process's current directory.
            if (strParameters.Length == 0) return;
            Process.Start(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\\Omnis.exe", strParameters)?.Dispose();
        }

        /// <summary>
        /// A switch value must not contain quotes or start a further " /" switch
        /// </summary>
        /// <param name="value"></param>
        private static bool IsPlainSwitchValue(string value)
        {
            // Null counts as plain because concatenation turns it into nothing.
            if (value == null) return true;
            if (value.IndexOf('"') >= 0) return false;
            // Starts at 1 since a slash needs a whitespace before it to begin a new switch; a
            // leading slash follows the preceding "=" instead.
            for (int i = 1; i < value.Length; i++)
            {
                if (value[i] == '/' && char.IsWhiteSpace(value[i - 1])) return false;
            }
            return true;
        }
    }
}
