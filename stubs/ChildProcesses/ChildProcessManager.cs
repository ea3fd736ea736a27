// Stand-in for the outside ChildProcesses library (see Ipc.cs): the parent side.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.ServiceModel;

namespace ChildProcesses
{
    /// <summary>
    /// Serves the child-to-parent contract, starts children and reports their channel opening and
    /// their exit.
    /// </summary>
    public class ChildProcessManager
    {
        internal static ChildProcessManager Current;

        public event EventHandler<ProcessStateChangedEventArgs> ProcessStateChanged;

        private readonly string address;
        private readonly ServiceHost host;
        private readonly Dictionary<int, ChildProcess> children = new Dictionary<int, ChildProcess>();

        public ChildProcessManager()
        {
            Current = this;
            address = Ipc.Address("ChildParentIpc");
            host = new ServiceHost(GetChildParentIpcType(), new Uri(address));
            host.AddServiceEndpoint(GetIChildParentIpcType(), Ipc.Binding(), "");
            host.Open();
        }

        protected virtual Type GetChildParentIpcType()
        {
            return typeof(ChildParentIpc);
        }

        protected virtual Type GetIChildParentIpcType()
        {
            return typeof(IChildParentIpc);
        }

        protected virtual Type GetIParentChildIpcType()
        {
            return typeof(IParentChildIpc);
        }

        public void StartChildProcess(ProcessStartInfo startInfo, ChildProcess childProcess)
        {
            startInfo.EnvironmentVariables[Ipc.ParentIdVariable] = Process.GetCurrentProcess().Id.ToString();
            startInfo.EnvironmentVariables[Ipc.ParentAddressVariable] = address;
            var process = new Process { StartInfo = startInfo, EnableRaisingEvents = true };
            process.Exited += (sender, e) =>
            {
                lock (children)
                {
                    children.Remove(process.Id);
                }
                Raise(ProcessStateChangedEnum.ProcessShutdown, childProcess, "Exit code " + process.ExitCode);
            };
            lock (children)
            {
                process.Start();
                childProcess.Process = process;
                children[process.Id] = childProcess;
            }
        }

        internal void ChildRegistered(int childProcessId, string childAddress)
        {
            ChildProcess childProcess;
            lock (children)
            {
                if (!children.TryGetValue(childProcessId, out childProcess)) return;
            }
            childProcess.ParentChildIpc = Ipc.OpenChannel(GetIParentChildIpcType(), childAddress);
            Raise(ProcessStateChangedEnum.IpcChannelAvailable, childProcess, childAddress);
        }

        private void Raise(ProcessStateChangedEnum action, ChildProcess childProcess, string data)
        {
            ProcessStateChanged?.Invoke(this, new ProcessStateChangedEventArgs { Action = action, ChildProcess = childProcess, Data = data });
        }
    }
}
