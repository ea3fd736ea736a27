/*
 * Supervises, from the parent side, one child process per registry folder. StartSpecificServer
 * reads a folder's SQL config, launches the child executable, records it in ServiceStack under its
 * display name and marks it StartingProcess. When the process manager reports that the child's IPC
 * channel is up, the handler tells the child to start its server. StopSpecificServer asks the
 * child to stop over IPC and kills it if it lingers. A process exit removes the stack entry and
 * sets Stopped or Faulted from the exit code. Each status change is stored in ServiceStatuses,
 * logged and passed to the management service.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Microsoft.Win32;
using Nancy.Hosting.Wcf;
using cytelor.ManagementContract;
using System.ServiceModel.Description;
using cytelor.Server.Management;
using ChildProcesses;
using cytelor.Server.ParentRole;

namespace cytelor.Server
{
    public static class cytelorStartUp
    {

        #region Events

        /// <summary>
        /// Handlers get the exception and a fatal flag; every call in this class uses the default
        /// false.
        /// </summary>
        public delegate void Error(Exception ex, bool fatal = false);
        public static event Error PostError;

        public delegate void Log(string message, params object[] args);
        /// <summary>
        /// Handlers receive already formatted text; the level given to LogStuff is not passed on.
        /// </summary>
        public static event Log PostLog;

        public delegate void CallBackStuff(double CurrentCount, double TotalCount);
        public delegate void Update(string version);
        public static event Update PerformUpdate;
        #endregion

        #region Events

        /// <summary>
        /// Guards ServiceStack and is taken inside isWorking by the public methods; the process
        /// event handler takes only this lock.
        /// </summary>
        static object stackLock = new object();
        /// <summary>
        /// Keyed by config.Display; an entry exists from process launch until the ProcessShutdown
        /// event removes it.
        /// </summary>
        static Dictionary<string, ChildProcessConfigGroup> ServiceStack = new Dictionary<string, ChildProcessConfigGroup>();
        /// <summary>
        /// Locked on itself. Entries outlive their process, since only RemoveConfigStatus deletes
        /// them, so a stopped service keeps reading Stopped or Faulted.
        /// </summary>
        static Dictionary<string, cytelor.ManagementContract.ConfigStatus> ServiceStatuses = new Dictionary<string, cytelor.ManagementContract.ConfigStatus>();
        static string pathToChildExe = System.IO.Path.Combine(Environment.CurrentDirectory, @"cytelor.serverchild.exe");
        /// <summary>
        /// Held by every public start and stop operation. Monitor locks are reentrant, so nested
        /// calls such as RestartAllServices into StopAllServicesAndWait into StopAllServices on one
        /// thread do not block themselves.
        /// </summary>
        static object isWorking = new object();
        static CustomizedProcessManager ProcessManager;

        #endregion

        #region Timers

        #endregion

        #region Constructor

        /// <summary>
        /// A failure here is only written to the console, leaving ProcessManager null.
        /// </summary>
        static cytelorStartUp()
        {
            try
            {
                ProcessManager = new CustomizedProcessManager();
                ProcessManager.ProcessStateChanged += ProcessManager_ProcessStateChanged;
            }
            catch (Exception exp)
            {
                Console.WriteLine(exp.ToString());
            }

        }

        /// <summary>
        /// Maps a process event back to its service by process id and reacts to channel
        /// availability, child messages and exit.
        /// </summary>
        static void ProcessManager_ProcessStateChanged(object sender, ChildProcesses.ProcessStateChangedEventArgs e)
        {

            lock (stackLock)
            {
                // Events for processes with no ServiceStack entry, such as one already removed on
                // shutdown, are ignored.
                if (ServiceStack.Count(x => x.Value.ChildProcess.Process.Id == e.ChildProcess.Process.Id) == 0)
                {
                    return;
                }
            }

            ManagementContract.SQLConfig config;
            lock (stackLock)
            {
                config = ServiceStack.FirstOrDefault(x => x.Value.ChildProcess.Process.Id == e.ChildProcess.Process.Id).Value.Config;
            }

            // A null e.Data is logged as "No Data".
            LogStuff("info", "{0} : {1} : {2}", config.Display, e.Action.ToString(), e.Data ?? "No Data");
            switch (e.Action)
            {
                case ProcessStateChangedEnum.IpcChannelAvailable:
                    // Runs on a pool thread so the process manager's event thread is not held up
                    // by the IPC call.
                    Task.Factory.StartNew(() =>
                    {
                        LogStuff("info", "Child Channel became available");
                        // Only a service still in StartingProcess is told to start. It moves to
                        // StartingConfig first, so a later channel event for the same child finds
                        // StartingConfig and skips it.
                        if (GetConfigStatus(config.Display) == cytelor.ManagementContract.ConfigStatus.StartingProcess)
                        {
                            UpdateServiceStatus(config.Display, cytelor.ManagementContract.ConfigStatus.StartingConfig);
                            ((IExtendedParentToChildIpc)e.ChildProcess.ParentChildIpc).StartServer(config.Display, RegistryHelper.SqlConnectionStringFromConfig(config).ToString(), RegistryHelper.CheckPortalEndpoingFromRegistry(config.Display));
                        }
                    });
                    break;
                case ProcessStateChangedEnum.IpcMessageReceived:
                    Console.WriteLine(e.Data);
                    break;
                case ProcessStateChangedEnum.ProcessShutdown:
                    // The entry is removed before the status changes, so a restart triggered by
                    // the status change can add the name again.
                    lock (stackLock)
                    {
                        ServiceStack.Remove(config.Display);
                    }
                    // Exit code 0 gives Stopped; any other code gives Faulted.
                    UpdateServiceStatus(config.Display, (e.ChildProcess.Process.ExitCode == 0 ? cytelor.ManagementContract.ConfigStatus.Stopped : cytelor.ManagementContract.ConfigStatus.Faulted));

                    break;
                default:
                    break;
            }
        }
        #endregion

        #region Public Function

        //All
        public static void StartAllServices()
        {
            lock (isWorking)
            {
                LogStuff("info", "Starting hub...");
                try
                {
                    //we need to start everything
                    string[] regFolders = RegistryHelper.CompanyRegistryFolders();
                    foreach (var regFolder in regFolders)
                    {
                        StartSpecificServer(regFolder);
                    }
                    LogStuff("info", "Sent message to all child process to start.");
                }
                catch (Exception exp)
                {
                    PostError(exp);
                }
            }
        }

        public static void StopAllServices()
        {
            lock (isWorking)
            {
                lock (stackLock)
                {
                    // StopSpecificServer only queues a task, so nothing is removed from the
                    // dictionary during this loop. The queued tasks and the shutdown handler both
                    // wait on stackLock until the loop ends.
                    foreach (var item in ServiceStack)
                    {
                        StopSpecificServer(item.Key);
                    }
                }
                LogStuff("info", "Sent message to all child process to stop.");
            }
        }

        public static void StopAllServicesAndWait()
        {
            lock (isWorking)
            {
                StopAllServices();
                // Polls once a second until every recorded status is Stopped or Faulted. With no
                // statuses recorded, All is true and the wait ends at once.
                while (!AllStoppedOrFaulted())
                {
                    Thread.Sleep(1000);
                }
            }
        }

        public static void RestartAllServices()
        {
            lock (isWorking)
            {
                // Waiting first matters because StartSpecificServer refuses any service whose
                // status is not Faulted, Stopped or None.
                StopAllServicesAndWait();
                StartAllServices();
            }
        }

        //Specific
        public static void StartSpecificServer(string regFolder)
        {
            lock (isWorking)
            {
                ManagementContract.SQLConfig config = RegistryHelper.CreateSQLConfigFromRegistry(regFolder, false);
                SqlConnectionStringBuilder connectionString = RegistryHelper.SqlConnectionStringFromConfig(config);

                // Starts only when the connection string is non-blank and the status is Faulted,
                // Stopped or None. For example, a service in StartingProcess or Started is logged
                // as already running.
                if (!String.IsNullOrWhiteSpace(connectionString.ToString())
                    && (GetConfigStatus(config.Display) == ConfigStatus.Faulted || GetConfigStatus(config.Display) == ConfigStatus.Stopped || GetConfigStatus(config.Display) == ConfigStatus.None))
                {
                    // Marked Starting before launch so overlapping start requests see a
                    // non-startable status.
                    UpdateServiceStatus(config.Display, ConfigStatus.Starting);
                    try
                    {
                        LogStuff("info", "Creating Server For " + config.Display);

                        var processInfo = new ProcessStartInfo(pathToChildExe);
                        processInfo.CreateNoWindow = true;
                        processInfo.UseShellExecute = false;

                        var childProcess = new CustomizedChildProcess();
                        lock (stackLock)
                        {
                            // The child's events wait on stackLock until its entry and status are set.
                            ProcessManager.StartChildProcess(processInfo, childProcess);
                            LogStuff("info", $"Process created for {config.Display} with ID: {childProcess.Process.Id}");
                            // A display name that is already present makes Add throw, and the
                            // catch then marks the service Faulted.
                            ServiceStack.Add(config.Display, new ChildProcessConfigGroup() { ChildProcess = childProcess, Config = config });

                            UpdateServiceStatus(config.Display, ConfigStatus.StartingProcess);
                        }

                    }
                    catch (Exception exp)
                    {
                        UpdateServiceStatus(config.Display, ConfigStatus.Faulted);
                        PostError(new Exception("Could not create process for registry folder [" + config.Display + "]", exp));

                    }

                }
                else
                {
                    // Tells apart the two reasons for not starting: no usable connection settings,
                    // or a status that is not startable.
                    if (String.IsNullOrWhiteSpace(connectionString.ToString()))
                    {
                        LogStuff("info", "Could not create hub for registry folder [" + config.Display + "] Please check the connection registry keys.");
                    }
                    else
                    {
                        LogStuff("info", "[" + config.Display + "] is already running, stop it to start it again.");
                    }

                }
            }
        }

        /// <summary>
        /// Returns at once; the stop runs on a pool thread, and an unknown name does nothing.
        /// </summary>
        public static void StopSpecificServer(string ServerName)
        {
            lock (isWorking)
            {
                lock (stackLock)
                {
                    if (ServiceStack.ContainsKey(ServerName))
                    {
                        Task.Factory.StartNew(() =>
                        {
                            ChildProcessConfigGroup itm;
                            lock (stackLock)
                            {
                                // Read again inside the task, after the caller has released
                                // stackLock.
                                itm = ServiceStack[ServerName];
                            }


                            ManualResetEvent continueEvent = new ManualResetEvent(false);

                            // StopServer runs on its own task so a hung IPC call cannot hold this
                            // thread beyond the timed wait below.
                            Task.Factory.StartNew(() =>
                            {
                                IExtendedParentToChildIpc channel = (IExtendedParentToChildIpc)itm.ChildProcess.ParentChildIpc;

                                channel.StopServer();
                                continueEvent.Set();
                            });

                            // Waits at most 20 seconds (20000 ms) for StopServer to return, and
                            // continues either way.
                            continueEvent.WaitOne((int)TimeSpan.FromSeconds(20).TotalMilliseconds);





                            var TryCount = 0;
                            // Then up to five one-second checks for exit, so a child that ignores
                            // the request is killed after roughly 25 seconds.
                            while (!itm.ChildProcess.Process.HasExited && TryCount < 5)
                            {
                                TryCount += 1;
                                Thread.Sleep(1000);
                            }
                            if (!itm.ChildProcess.Process.HasExited)
                            {
                                itm.ChildProcess.Process.Kill();
                            }
                        });
                    }
                }
            }
        }

        #endregion

        #region Private Function

        //LogEvents
        internal static void UpdateServiceStatus(string name, cytelor.ManagementContract.ConfigStatus status)
        {
            lock (ServiceStatuses)
            {
                ServiceStatuses[name] = status;
            }


            LogStuff("info", "{0} : Status Changed: {1}", name, status);

            // Every change is forwarded to the management service as well as logged.
            Management.ManagementService.StatusChanged(name, status);

            bool allStarted;
            lock (ServiceStatuses)
            {
                // Example: statuses {A: Started, B: Stopped} log neither summary. An empty
                // dictionary logs "All cytelor services stopped", because that check comes first
                // and All is true on an empty set.
                allStarted = ServiceStatuses.All(x => x.Value == cytelor.ManagementContract.ConfigStatus.Started);
            }
            if (AllStoppedOrFaulted())
            {
                LogStuff("info", "All cytelor services stopped");
            }
            else if (allStarted)
            {
                LogStuff("info", "All cytelor services started");
            }
        }

        /// <summary>
        /// Afterwards the name reads as None and no longer counts in the all-started and
        /// all-stopped checks.
        /// </summary>
        public static void RemoveConfigStatus(string name)
        {
            lock (ServiceStatuses)
            {
                ServiceStatuses.Remove(name);
            }

        }

        /// <summary>
        /// True when no statuses are recorded.
        /// </summary>
        private static bool AllStoppedOrFaulted()
        {
            lock (ServiceStatuses)
            {
                return ServiceStatuses.All(x => x.Value == cytelor.ManagementContract.ConfigStatus.Stopped || x.Value == cytelor.ManagementContract.ConfigStatus.Faulted);
            }
        }
        /// <summary>
        /// Unknown names give None, which StartSpecificServer treats as startable.
        /// </summary>
        public static ManagementContract.ConfigStatus GetConfigStatus(string name)
        {
            lock (ServiceStatuses)
            {
                ManagementContract.ConfigStatus status;
                if (ServiceStatuses.TryGetValue(name, out status))
                {
                    return status;
                }
                return cytelor.ManagementContract.ConfigStatus.None;
            }
        }

        /// <summary>
        /// The message is passed unformatted, so any braces in it stay literal.
        /// </summary>
        public static void LogStuff(string level, string message)
        {
            if (PostLog != null)
            {
                PostLog(message);
            }

        }

        /// <summary>
        /// Formats with String.Format; "{0} : {1}" with ("A", Stopped) posts "A : Stopped".
        /// </summary>
        public static void LogStuff(string level, string message, params object[] args)
        {
            if (PostLog != null)
            {
                PostLog(String.Format(message, args));
            }

        }

        /// <summary>
        /// Raises PerformUpdate synchronously on the caller's thread when any handler is attached.
        /// </summary>
        public static void NotifyProgramToUpdate(string version)
        {
            if (PerformUpdate != null)
            {
                PerformUpdate(version);
            }
        }

        #endregion



        #region Helper Methods

        /// <summary>
        /// Compares server, instance and database case-insensitively through ToLower. The first
        /// matching registry folder is returned, and null if none matches.
        /// </summary>
        public static SQLConfig FindRegFolderFor(string server, string instance, string database)
        {
            var regs = RegistryHelper.CompanyRegistryFolders();
            foreach (var item in regs)
            {
                var reg = RegistryHelper.CreateSQLConfigFromRegistry(item, true);
                if (reg.Server.ToLower() == server.ToLower() && reg.Instance.ToLower() == instance.ToLower() && reg.Database.ToLower() == database.ToLower())
                {
                    return reg;
                }
            }
            return null;
        }
        #endregion

        #region Sub Classes

        /// <summary>
        /// Pairs a launched child with the config it was started from, so process events can be
        /// traced back to a display name.
        /// </summary>
        public class ChildProcessConfigGroup
        {
            public CustomizedChildProcess ChildProcess;
            public ManagementContract.SQLConfig Config;
        }
        #endregion
    }
}
