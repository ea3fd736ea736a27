// Stand-in for WindowsAzure.ServiceBus (not served here): queues kept as folders of message files
// under %TEMP%/ServiceBus/<namespace>/<queue>, so every process of this user on this machine sees
// the same queue. Receiving takes a peek-lock by renaming the file; Complete deletes it; a lock
// not completed within a minute lapses and the message is delivered again.
using System;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;

namespace Microsoft.ServiceBus.Messaging
{
    public class MessagingFactory
    {
        private readonly string folder;

        private MessagingFactory(string folder)
        {
            this.folder = folder;
        }

        public static MessagingFactory Create(Uri address, TokenProvider tokenProvider)
        {
            if (address.Scheme != "sb")
            {
                throw new ArgumentException("A messaging address uses the sb scheme.", nameof(address));
            }
            return new MessagingFactory(Path.Combine(Path.GetTempPath(), "ServiceBus", address.Authority.Replace(':', '_')));
        }

        public bool IsClosed { get; private set; }

        public void Close()
        {
            IsClosed = true;
        }

        public void Abort()
        {
            IsClosed = true;
        }

        public QueueClient CreateQueueClient(string path)
        {
            var queueFolder = Path.Combine(folder, path);
            Directory.CreateDirectory(queueFolder);
            return new QueueClient(queueFolder);
        }
    }

    public class QueueClient
    {
        private static readonly TimeSpan LockDuration = TimeSpan.FromMinutes(1);
        private readonly string folder;

        internal QueueClient(string folder)
        {
            this.folder = folder;
        }

        public bool IsClosed { get; private set; }

        public void Close()
        {
            IsClosed = true;
        }

        public Task SendAsync(BrokeredMessage message)
        {
            ThrowIfClosed();
            return Task.Run(() =>
            {
                var name = Path.Combine(folder, $"{DateTime.UtcNow.Ticks:D19}-{Guid.NewGuid():N}");
                File.WriteAllText(name + ".tmp", message.Serialize());
                File.Move(name + ".tmp", name + ".msg");
            });
        }

        /// <summary>Waits up to serverWaitTime for a message; null when none came.</summary>
        public BrokeredMessage Receive(TimeSpan serverWaitTime)
        {
            var deadline = DateTime.UtcNow + serverWaitTime;
            while (true)
            {
                ThrowIfClosed();
                var message = TryLockNext();
                if (message != null || DateTime.UtcNow >= deadline)
                {
                    return message;
                }
                Thread.Sleep(100);
            }
        }

        private BrokeredMessage TryLockNext()
        {
            try
            {
                var lapsed = DateTime.UtcNow - LockDuration;
                var candidates = Directory.GetFiles(folder, "*.msg")
                    .Concat(Directory.GetFiles(folder, "*.lock").Where(f => File.GetLastWriteTimeUtc(f) < lapsed))
                    .OrderBy(f => Path.GetFileName(f), StringComparer.Ordinal);
                foreach (var file in candidates)
                {
                    var id = Path.GetFileName(file).Split('.')[0];
                    var lockFile = Path.Combine(folder, $"{id}.{Guid.NewGuid():N}.lock");
                    try
                    {
                        File.Move(file, lockFile);
                    }
                    catch (IOException)
                    {
                        // Another receiver took it first.
                        continue;
                    }
                    File.SetLastWriteTimeUtc(lockFile, DateTime.UtcNow);
                    return BrokeredMessage.Deserialize(File.ReadAllText(lockFile), lockFile);
                }
                return null;
            }
            catch (IOException e)
            {
                throw new MessagingException("The queue folder could not be read.", true, e);
            }
        }

        private void ThrowIfClosed()
        {
            if (IsClosed)
            {
                throw new ObjectDisposedException(nameof(QueueClient));
            }
        }
    }

    public class MessagingException : Exception
    {
        public MessagingException(string message, bool isTransient, Exception innerException) : base(message, innerException)
        {
            IsTransient = isTransient;
        }

        public bool IsTransient { get; }
    }
}
