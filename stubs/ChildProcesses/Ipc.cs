// Stand-in for the outside ChildProcesses library: parent and child processes talk over WCF NetTcp
// on 127.0.0.1. The parent hands its process id and the address of its service to the child in
// environment variables (instead of the child finding its parent through ntdll); the child opens
// its own service and registers its address with the parent, and from then on each side holds a
// channel of the other's contract.
using System;
using System.Diagnostics;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;

namespace ChildProcesses
{
    /// <summary>Contract the parent serves to its children; extended by the program's own.</summary>
    [ServiceContract]
    public interface IChildParentIpc
    {
        [OperationContract]
        void RegisterChild(int childProcessId, string childAddress);
    }

    /// <summary>Contract a child serves to its parent; the program's own contract extends it.</summary>
    [ServiceContract]
    public interface IParentChildIpc
    {
    }

    /// <summary>Parent-side service base: a child registering its address opens the channel to it.</summary>
    public class ChildParentIpc : IChildParentIpc
    {
        public void RegisterChild(int childProcessId, string childAddress)
        {
            ChildProcessManager.Current.ChildRegistered(childProcessId, childAddress);
        }
    }

    /// <summary>Child-side service base.</summary>
    public class ParentChildIpc : IParentChildIpc
    {
    }

    public enum ProcessStateChangedEnum
    {
        IpcChannelAvailable,
        IpcMessageReceived,
        ShutdownRequested,
        ProcessShutdown,
    }

    public class ProcessStateChangedEventArgs : EventArgs
    {
        public ProcessStateChangedEnum Action { get; set; }
        public string Data { get; set; }
        public ChildProcess ChildProcess { get; set; }
    }

    /// <summary>A child as the parent sees it: its process and the channel to it.</summary>
    public class ChildProcess
    {
        public Process Process { get; internal set; }
        public object ParentChildIpc { get; internal set; }
    }

    internal static class Ipc
    {
        internal const string ParentIdVariable = "CHILDPROCESSES_PARENT_ID";
        internal const string ParentAddressVariable = "CHILDPROCESSES_PARENT_ADDRESS";

        internal static NetTcpBinding Binding()
        {
            // Channels stay open for the life of the processes.
            return new NetTcpBinding(SecurityMode.None) { ReceiveTimeout = TimeSpan.MaxValue };
        }

        internal static string Address(string role)
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return $"net.tcp://127.0.0.1:{port}/ChildProcesses/{Process.GetCurrentProcess().Id}/{role}";
        }

        /// <summary>
        /// Opens the host made for an address of Address(role): a port found free can be taken by
        /// another socket before the host binds it, and another is tried then.
        /// </summary>
        internal static ServiceHost OpenHost(string role, Func<Uri, ServiceHost> create)
        {
            for (int attempt = 1; ; attempt++)
            {
                var host = create(new Uri(Address(role)));
                try
                {
                    host.Open();
                    return host;
                }
                catch (SocketException) when (attempt < 10)
                {
                    host.Abort();
                }
            }
        }

        internal static object OpenChannel(Type contract, string address)
        {
            var factory = Activator.CreateInstance(typeof(ChannelFactory<>).MakeGenericType(contract), Binding(), new EndpointAddress(address));
            var channel = factory.GetType().GetMethod("CreateChannel", Type.EmptyTypes).Invoke(factory, null);
            ((ICommunicationObject)channel).Open();
            return channel;
        }
    }
}
