/*
 * Hands control to the service host, which runs TordeDorService until it is stopped.
 */
using System.ServiceProcess;

namespace TordeDorNetworkService
{
    static class Program
    {
        static void Main()
        {
            ServiceBase.Run(new TordeDorService());
        }
    }
}
