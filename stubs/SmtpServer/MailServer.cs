// Stand-in for an SMTP mail relay (not the relay the program names): a plain SMTP server on
// 127.0.0.1 that takes every message (any AUTH LOGIN/PLAIN login is accepted and noted) and stores
// it in a folder of its own: message.eml as received, envelope.txt (login, sender, recipients) and
// each attachment decoded to a file. Nothing is forwarded.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace SmtpServer
{
    /// <summary>One message as stored.</summary>
    public class StoredMessage
    {
        public string Folder { get; set; }
        public string Login { get; set; }
        public string From { get; set; }
        public List<string> To { get; } = new List<string>();
        public string Subject { get; set; }
        /// <summary>Attachment file name -> path of the stored file.</summary>
        public Dictionary<string, string> Attachments { get; } = new Dictionary<string, string>();
    }

    public class MailServer : IDisposable
    {
        private readonly TcpListener listener;
        private readonly string folder;
        private readonly List<StoredMessage> messages = new List<StoredMessage>();
        private int count;

        /// <param name="port">0 takes a free port (see Port).</param>
        public MailServer(int port, string folder)
        {
            listener = new TcpListener(IPAddress.Loopback, port);
            this.folder = folder;
        }

        public int Port => ((IPEndPoint)listener.LocalEndpoint).Port;

        /// <summary>The messages stored since Start, oldest first.</summary>
        public List<StoredMessage> Messages
        {
            get { lock (messages) return messages.ToList(); }
        }

        public void Start()
        {
            Directory.CreateDirectory(folder);
            listener.Start();
            new Thread(Accept) { IsBackground = true, Name = "smtp-standin" }.Start();
        }

        public void Dispose()
        {
            listener.Stop();
        }

        private void Accept()
        {
            while (true)
            {
                TcpClient client;
                try
                {
                    client = listener.AcceptTcpClient();
                }
                catch (Exception)
                {
                    return;
                }
                new Thread(() => Serve(client)) { IsBackground = true }.Start();
            }
        }

        private void Serve(TcpClient client)
        {
            using (client)
            using (var stream = client.GetStream())
            {
                var reader = new StreamReader(stream, Encoding.ASCII);
                var writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true };
                string login = null, from = null;
                var to = new List<string>();
                writer.WriteLine("220 127.0.0.1 SMTP stand-in");
                try
                {
                    string line;
                    while ((line = reader.ReadLine()) != null)
                    {
                        var verb = line.Split(' ')[0].ToUpperInvariant();
                        var argument = line.Length > verb.Length ? line.Substring(verb.Length).Trim() : "";
                        switch (verb)
                        {
                            case "EHLO":
                                writer.WriteLine("250-127.0.0.1");
                                writer.WriteLine("250-AUTH LOGIN PLAIN");
                                writer.WriteLine("250 8BITMIME");
                                break;
                            case "HELO":
                                writer.WriteLine("250 127.0.0.1");
                                break;
                            case "AUTH":
                                login = Authenticate(argument, reader, writer);
                                writer.WriteLine("235 Authentication successful");
                                break;
                            case "MAIL":
                                from = Address(argument);
                                to.Clear();
                                writer.WriteLine("250 OK");
                                break;
                            case "RCPT":
                                to.Add(Address(argument));
                                writer.WriteLine("250 OK");
                                break;
                            case "DATA":
                                writer.WriteLine("354 End data with <CR><LF>.<CR><LF>");
                                Store(login, from, to, ReadData(reader));
                                writer.WriteLine("250 OK stored");
                                break;
                            case "RSET":
                                from = null;
                                to.Clear();
                                writer.WriteLine("250 OK");
                                break;
                            case "NOOP":
                                writer.WriteLine("250 OK");
                                break;
                            case "QUIT":
                                writer.WriteLine("221 Bye");
                                return;
                            default:
                                writer.WriteLine("502 Command not implemented");
                                break;
                        }
                    }
                }
                catch (IOException)
                {
                }
            }
        }

        private static string Authenticate(string argument, StreamReader reader, StreamWriter writer)
        {
            var parts = argument.Split(' ');
            if (parts[0].ToUpperInvariant() == "PLAIN")
            {
                string encoded = parts.Length > 1 ? parts[1] : null;
                if (encoded == null)
                {
                    writer.WriteLine("334 ");
                    encoded = reader.ReadLine();
                }
                // authzid \0 authcid \0 password
                return FromBase64(encoded).Split('\0').ElementAtOrDefault(1);
            }
            string user = parts.Length > 1 ? FromBase64(parts[1]) : null;
            if (user == null)
            {
                writer.WriteLine("334 " + Convert.ToBase64String(Encoding.ASCII.GetBytes("Username:")));
                user = FromBase64(reader.ReadLine());
            }
            writer.WriteLine("334 " + Convert.ToBase64String(Encoding.ASCII.GetBytes("Password:")));
            reader.ReadLine();
            return user;
        }

        private static string FromBase64(string text) => Encoding.UTF8.GetString(Convert.FromBase64String(text.Trim()));

        private static string Address(string argument)
        {
            var match = Regex.Match(argument, "<([^>]*)>");
            return match.Success ? match.Groups[1].Value : argument.Substring(argument.IndexOf(':') + 1).Trim();
        }

        private static string ReadData(StreamReader reader)
        {
            var data = new StringBuilder();
            string line;
            while ((line = reader.ReadLine()) != null && line != ".")
            {
                data.Append(line.StartsWith(".") ? line.Substring(1) : line).Append("\r\n");
            }
            return data.ToString();
        }

        private void Store(string login, string from, List<string> to, string data)
        {
            var message = new StoredMessage { Login = login, From = from };
            message.To.AddRange(to);
            message.Folder = Path.Combine(folder, $"{DateTime.Now:yyyyMMdd-HHmmss}-{Interlocked.Increment(ref count):D4}");
            Directory.CreateDirectory(message.Folder);
            File.WriteAllText(Path.Combine(message.Folder, "message.eml"), data);
            File.WriteAllLines(Path.Combine(message.Folder, "envelope.txt"),
                new[] { "Login: " + login, "From: " + from }.Concat(to.Select(address => "To: " + address)));

            var (headers, body) = SplitPart(data);
            message.Subject = DecodeWords(Header(headers, "Subject") ?? "");
            SaveAttachments(headers, body, message);
            lock (messages)
            {
                messages.Add(message);
            }
        }

        /// <summary>Walks the MIME tree and writes every part that names a file.</summary>
        private static void SaveAttachments(string headers, string body, StoredMessage message)
        {
            var contentType = Header(headers, "Content-Type") ?? "text/plain";
            var boundary = Parameter(contentType, "boundary");
            if (contentType.StartsWith("multipart/", StringComparison.OrdinalIgnoreCase) && boundary != null)
            {
                var sections = body.Split(new[] { "--" + boundary }, StringSplitOptions.None);
                // sections[0] is the preamble; the last one starts with "--" (the closing boundary).
                foreach (var section in sections.Skip(1).Where(section => !section.StartsWith("--")))
                {
                    var (partHeaders, partBody) = SplitPart(section.TrimStart('\r', '\n'));
                    SaveAttachments(partHeaders, partBody, message);
                }
                return;
            }
            var name = Parameter(Header(headers, "Content-Disposition") ?? "", "filename") ?? Parameter(contentType, "name");
            if (name == null)
            {
                return;
            }
            name = Path.GetFileName(DecodeWords(name).Replace('\\', '/'));
            var path = Path.Combine(message.Folder, name);
            File.WriteAllBytes(path, Decode(Header(headers, "Content-Transfer-Encoding"), body));
            message.Attachments[name] = path;
        }

        private static (string headers, string body) SplitPart(string part)
        {
            int end = part.IndexOf("\r\n\r\n", StringComparison.Ordinal);
            return end < 0 ? (part, "") : (part.Substring(0, end), part.Substring(end + 4));
        }

        private static string Header(string headers, string name)
        {
            // Folded lines are joined first.
            var unfolded = Regex.Replace(headers, "\r\n[ \t]+", " ");
            var match = Regex.Match(unfolded, "^" + Regex.Escape(name) + ":[ \t]*(.*)$", RegexOptions.Multiline | RegexOptions.IgnoreCase);
            return match.Success ? match.Groups[1].Value.TrimEnd('\r') : null;
        }

        private static string Parameter(string value, string name)
        {
            var match = Regex.Match(value, "(?:^|;)\\s*" + name + "\\s*=\\s*(\"([^\"]*)\"|[^;\\s]+)", RegexOptions.IgnoreCase);
            if (!match.Success)
            {
                return null;
            }
            return match.Groups[2].Success ? match.Groups[2].Value : match.Groups[1].Value;
        }

        private static byte[] Decode(string transferEncoding, string body)
        {
            switch ((transferEncoding ?? "").Trim().ToLowerInvariant())
            {
                case "base64":
                    return Convert.FromBase64String(Regex.Replace(body, "\\s", ""));
                case "quoted-printable":
                    return QuotedPrintable(body);
                default:
                    return Encoding.UTF8.GetBytes(body.EndsWith("\r\n") ? body.Substring(0, body.Length - 2) : body);
            }
        }

        private static byte[] QuotedPrintable(string text)
        {
            var bytes = new List<byte>();
            text = text.Replace("=\r\n", "");
            for (int i = 0; i < text.Length; i++)
            {
                if (text[i] == '=' && i + 2 < text.Length)
                {
                    bytes.Add(Convert.ToByte(text.Substring(i + 1, 2), 16));
                    i += 2;
                }
                else
                {
                    bytes.AddRange(Encoding.UTF8.GetBytes(text[i].ToString()));
                }
            }
            return bytes.ToArray();
        }

        /// <summary>Decodes RFC 2047 words (=?charset?B|Q?text?=).</summary>
        private static string DecodeWords(string text)
        {
            text = Regex.Replace(text, "\\?=\\s+=\\?", "?==?");
            return Regex.Replace(text, "=\\?([^?]+)\\?([BbQq])\\?([^?]*)\\?=", match =>
            {
                var encoding = Encoding.GetEncoding(match.Groups[1].Value);
                var bytes = match.Groups[2].Value.ToUpperInvariant() == "B"
                    ? Convert.FromBase64String(match.Groups[3].Value)
                    : QuotedPrintable(match.Groups[3].Value.Replace('_', ' '));
                return encoding.GetString(bytes);
            });
        }
    }
}
