/*
 * Two shapes of queued work: a stored job whose parameters travel as one JSON string, and a
 * request whose parameters are a string dictionary.
 */
using System.Collections.Generic;
using QueueHandler.Module.Enums;

namespace QueueHandler.Module.Classes
{
    public class QueueJob
    {
        public double ID { get; set; }
        public QueueJobType JobType { get; set; }
        public QueueJobStatus JobStatus { get; set; }
        /// <summary>
        /// Processors turn this into a string-to-string dictionary and read keys such as file_name
        /// from it.
        /// </summary>
        public string JSONParams { get; set; }
        public string Error { get; set; }
    }

    public class QueueJobMessageRequest
    {
        public string JobType { get; set; }
        public Dictionary<string, string> parameters { get; set; }
    }
}
