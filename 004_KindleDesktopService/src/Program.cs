using System.ServiceProcess;
using KindleDesktopService;

namespace KindleDesktopService
{
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        static void Main()
        {
            ServiceBase[] ServicesToRun;
            ServicesToRun = new ServiceBase[] { new KindleDesktopServiceBase() };
            // Blocks until the service stops. The process must be launched by the Service Control
            // Manager.
            ServiceBase.Run(ServicesToRun);

        }
    }
}
