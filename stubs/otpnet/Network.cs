// Stand-in for otpnet, the maker's live-push library (not to be had). The network is a TCP connection
// to the push hub named by the environment variable OTPNET_HUB ("host:port", e.g. 127.0.0.1:9470);
// without it the network is not connected. A post is one line of JSON to the hub:
// {"room":"general","type":1,"targets":["cytelor"],"message":"..."}.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;
using Newtonsoft.Json;

namespace otpnet
{
    public enum OTPNetMessageType : short
    {
        Refresh = 1
    }

    public static class Network
    {
        private static readonly object sync = new object();
        private static TcpClient client;
        private static StreamWriter writer;

        public static Room GeneralRoom { get; } = new Room("general");

        /// <summary>True while the hub connection is up; each ask tries to connect when it is not.</summary>
        public static bool Connected
        {
            get
            {
                lock (sync)
                {
                    if (client != null && client.Connected)
                        return true;
                    string hub = Environment.GetEnvironmentVariable("OTPNET_HUB");
                    if (string.IsNullOrEmpty(hub))
                        return false;
                    try
                    {
                        string[] parts = hub.Split(':');
                        client = new TcpClient(parts[0], int.Parse(parts[1]));
                        writer = new StreamWriter(client.GetStream(), new UTF8Encoding(false)) { AutoFlush = true };
                        return true;
                    }
                    catch (SocketException)
                    {
                        client = null;
                        return false;
                    }
                }
            }
        }

        internal static void Send(string line)
        {
            lock (sync)
            {
                if (writer == null)
                    throw new InvalidOperationException("The network is not connected.");
                writer.WriteLine(line);
            }
        }
    }

    public class Room
    {
        public Room(string name)
        {
            Name = name;
        }

        public string Name { get; }

        public void Post(short type, string message, Scope scope)
        {
            Network.Send(JsonConvert.SerializeObject(new { room = Name, type, targets = scope.Targets, message }));
        }
    }

    /// <summary>Who receives a post: the clients of the named targets.</summary>
    public class Scope
    {
        public List<string> Targets { get; } = new List<string>();

        public Scope Target(string name)
        {
            Targets.Add(name);
            return this;
        }
    }
}
