/*
 * Runs inside a child process and handles the parent's start and stop commands. It builds or
 * disposes the static ServerManager on Program and reports each step through Program.UpdateStatus.
 * StartServer moves the status from Connecting to Connected; StopServer moves it from
 * Disconnecting to Disconnected and then ends the process.
 */
using System;
using System.ServiceModel;
using System.Threading.Tasks;
using ChildProcesses;
using cytelor.ManagementContract;

namespace cytelor.Server.ParentRole
{
    // This version of ParentChildIpc defines the IParentChildIpc methods you want to make available to your child apps
    [ServiceBehavior(ConcurrencyMode=ConcurrencyMode.Multiple)]
    public class ExtendedParentToChildIpc : ParentChildIpc, IExtendedParentToChildIpc
    {
        public void StartServer(string displayName, string sqlConnectionString, string portalEndpoint)
        {
            try
            {
                Program.DisplayName = displayName;
                Program.UpdateStatus(ConfigStatus.Connecting);
                // setup and initialize the client architecture...
                Program.ServerManager = new ServerManager(sqlConnectionString, portalEndpoint);
                Program.ServerManager.InitializeHub();
                Program.UpdateStatus(ConfigStatus.Connected);
            }
            catch (Exception e)
            {
                Console.WriteLine(e.ToString());
                // On any startup failure the error goes to the console, and the process exits with
                // the StartupFailed code after two seconds on a separate task. StartServer itself
                // returns without throwing.
                Task.Factory.StartNew(() =>
                {
                    System.Threading.Thread.Sleep(2000);
                    Environment.Exit((int)ExitReasons.StartupFailed);
                });
            }
        }

        public void StopServer()
        {
            Program.UpdateStatus(ConfigStatus.Disconnecting);
            // Disposal is skipped when no ServerManager exists, as after a failed start, so
            // StopServer still reports both statuses and exits.
            if (Program.ServerManager != null)
            {
                Program.ServerManager.Dispose();
            }
            Program.ServerManager = null;
            Program.UpdateStatus(ConfigStatus.Disconnected);
            // The exit with code 0 runs two seconds later on a separate task, so StopServer
            // returns after reporting Disconnected instead of ending the process mid-call.
            Task.Factory.StartNew(() =>
            {
                System.Threading.Thread.Sleep(2000);
                Environment.Exit(0);
            });
        }
    }
}
