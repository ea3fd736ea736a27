/*
 * Runs the child side of a parent/child process pair. Main polls once a second until the IPC
 * channel to the parent is available or shutdown is flagged. If the channel is available, it
 * stores the channel in CommChannel on a pool thread and reports the connection. Main then idles
 * until shutdown, and a shutdown request exits the process at once. LogMessage, UpdateStatus and
 * PostDatabaseUpdatedNotification forward to the parent, tagged with DisplayName. Until
 * CommChannel is set, logs go to the console and the other two calls are dropped.
 */
using System;
using System.Threading.Tasks;
using System.Threading;

using Ninject;
using Ninject.Extensions.Conventions;
using Microsoft.ServiceBus;
using Nancy.Hosting.Wcf;
using System.ServiceModel.Description;
using cytelor.Server.Management;
using cytelor.ManagementContract;
using ChildProcesses;
using cytelor.Server.ChildRole;

namespace cytelor.Server
{
    public static class Program
    {
        /// <summary>
        /// Sent with each log and status call so the parent can tell which child is reporting.
        /// </summary>
        public static String DisplayName;
        public static ServerManager ServerManager;
        /// <summary>
        /// Null until the startup task assigns it, and every forwarding task checks it before use.
        /// </summary>
        private static IExtendedChildToParentIpc CommChannel;
        private static Object commLock = new object();

        //Setup Code
        public static void Main(string[] args)
        {
            CustomizedChildProcessInstance childProcess = null;

            childProcess = new CustomizedChildProcessInstance() { ShutdownOnParentExit = true };

            // Subscribed before the polling loop, so a shutdown request that arrives while waiting
            // for the channel is still handled.
            childProcess.ProcessStateChanged += childProcess_ProcessStateChanged;

            while (!childProcess.Shutdown && !childProcess.IpcChannelAvailable)
            {
                Thread.Sleep(1000);
            }

            if (childProcess.IpcChannelAvailable)
            {
                lock (commLock)
                {
                    try
                    {
                        Task.Factory.StartNew(() =>
                        {
                            CommChannel = (IExtendedChildToParentIpc)childProcess.ChildParentIpc;
                            // CommChannel is already assigned at this point, so these first
                            // messages go to the parent rather than to the console.
                            LogMessage("Info", $"Child Process ID:{childProcess.CurrentProcess.Id} Connected");
                            LogMessage("Info", $"VS Debugger Attached:{System.Diagnostics.Debugger.IsAttached}");

                        });
                    }
                    catch (Exception)
                    {
                    }


                }
            }

            // Keeps the main thread alive, checking every five seconds.
            while (!childProcess.Shutdown)
            {
                Thread.Sleep(5000);
            }
        }


        private static void childProcess_ProcessStateChanged(object sender, ProcessStateChangedEventArgs e)
        {
            // Exits with code 0 right away instead of letting the polling loop in Main notice the
            // shutdown.
            if (e.Action == ProcessStateChangedEnum.ShutdownRequested)
            {
                //exit before waiting for shutdown.
                Environment.Exit(0);
            }
        }





        public static void LogMessage(string level, string message)
        {
            lock (commLock)
            {
                // Each message is sent on its own pool thread so the caller never waits on IPC;
                // the order in which queued messages arrive is not guaranteed.
                Task.Factory.StartNew(() =>
                {
                    if (CommChannel != null)
                    {
                        CommChannel.LogMessage(DisplayName, level, message);
                    }
                    else
                    {
                        Console.WriteLine("cytelor:{0} Level:{1} Message: {2}", DateTime.Now, level, message);
                    }
                });
            }

        }

        public static void UpdateStatus(cytelor.ManagementContract.ConfigStatus status)
        {
            lock (commLock)
            {
                Task.Factory.StartNew(() =>
                {
                    if (CommChannel != null)
                    {
                        // With no channel set, the status update is silently dropped.
                        CommChannel.UpdateChildStatus(DisplayName, status);
                    }
                });
            }
        }

        public static void PostDatabaseUpdatedNotification(string version)
        {
            lock (commLock)
            {
                Task.Factory.StartNew(() =>
                {
                    if (CommChannel != null)
                    {
                        CommChannel.PostDatabaseUpdatedNotification(version);
                    }
                });
            }
        }

    }
}
