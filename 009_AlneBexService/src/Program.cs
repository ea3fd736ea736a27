using System;

using System.ServiceProcess;
using HexMaster;
using AlneBex.ServiceModel;

namespace AlneBex.Service
{
    static class Program
    {
        static AlneBexService exchangeService;
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        static void Main()
        {
            // Hooked first so anything thrown during startup is still logged through the service.
            AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(CurrentDomain_UnhandledException);

            exchangeService = new AlneBexService();

            ServiceBase[] ServicesToRun;
            ServicesToRun = new ServiceBase[] { exchangeService };

            // ServiceBase.Run works only when the process is started by the service control
            // manager. Under a debugger the services are run through Helper instead.
            if (System.Diagnostics.Debugger.IsAttached)
            {
                // If we are debugging open visual studio and click through service
                Helper.Run(ServicesToRun);
            }
            else
            {
                ServiceBase.Run(ServicesToRun);
            }
        }

        static void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
        {
            exchangeService.UnhandledException(e.ExceptionObject, e.IsTerminating);
        }
    }
}
