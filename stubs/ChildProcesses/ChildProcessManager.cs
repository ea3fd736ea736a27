// Stand-in for the outside ChildProcesses library (see Ipc.cs): the parent side.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;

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
            host = Ipc.OpenHost("ChildParentIpc", uri =>
            {
                var service = new ServiceHost(GetChildParentIpcType(), uri);
                // Mono's dispatcher fills two tables unlocked: the session instances (one session
                // per child) and each operation's serializers on its first call, so the children's
                // first calls at once could lose one, a RegisterChild among them. Hence an
                // instance per call and each operation's requests read one at a time.
                service.Description.Behaviors.Find<ServiceBehaviorAttribute>().InstanceContextMode = InstanceContextMode.PerCall;
                service.AddServiceEndpoint(GetIChildParentIpcType(), Ipc.Binding(), "").Behaviors.Add(new OneRequestAtATime());
                return service;
            });
            address = host.BaseAddresses[0].ToString();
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

        /// <summary>Wraps each operation's formatter so that its requests are read one at a time.</summary>
        private class OneRequestAtATime : IEndpointBehavior, IDispatchMessageFormatter
        {
            private readonly IDispatchMessageFormatter formatter;

            public OneRequestAtATime(IDispatchMessageFormatter formatter = null)
            {
                this.formatter = formatter;
            }

            public void ApplyDispatchBehavior(ServiceEndpoint endpoint, EndpointDispatcher endpointDispatcher)
            {
                foreach (var operation in endpointDispatcher.DispatchRuntime.Operations)
                    operation.Formatter = new OneRequestAtATime(operation.Formatter);
            }

            public void DeserializeRequest(Message message, object[] parameters)
            {
                lock (this) formatter.DeserializeRequest(message, parameters);
            }

            public Message SerializeReply(MessageVersion messageVersion, object[] parameters, object result)
            {
                return formatter.SerializeReply(messageVersion, parameters, result);
            }

            public void AddBindingParameters(ServiceEndpoint endpoint, BindingParameterCollection bindingParameters) { }
            public void ApplyClientBehavior(ServiceEndpoint endpoint, ClientRuntime clientRuntime) { }
            public void Validate(ServiceEndpoint endpoint) { }
        }
    }
}
