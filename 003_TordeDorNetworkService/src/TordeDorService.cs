using System.ServiceProcess;

namespace TordeDorNetworkService
{
    /// <summary>
    /// The Windows service: watches the folder of PAService.xml while it runs.
    /// </summary>
    public class TordeDorService : ServiceBase
    {
        private TordeDorWatcher _watcher;

        public TordeDorService()
        {
            ServiceName = "TordeDorNetworkService";
        }

        protected override void OnStart(string[] args)
        {
            _watcher = new TordeDorWatcher();
            _watcher.CheckForFile();
        }

        protected override void OnStop()
        {
            _watcher.StopWatcher();
        }
    }
}
