// Stand-in for Nancy 1.x (not served here): the request a route sees.
using System;
using System.Collections.Generic;
using System.Linq;
using Nancy.IO;

namespace Nancy
{
    public class NancyContext
    {
        public Request Request { get; set; }

        public Response Response { get; set; }
    }

    public class Request
    {
        public Request(string method, Url url, RequestStream body, IDictionary<string, IEnumerable<string>> headers)
        {
            Method = method;
            Url = url;
            Body = body;
            Headers = new RequestHeaders(headers);
        }

        public string Method { get; }

        public Url Url { get; }

        public RequestStream Body { get; }

        public RequestHeaders Headers { get; }
    }

    public class Url
    {
        /// <summary>The path below the host's base address, starting with a slash.</summary>
        public string Path { get; set; }

        /// <summary>The query string with its leading question mark, or empty.</summary>
        public string Query { get; set; }
    }

    public class RequestHeaders
    {
        private readonly IDictionary<string, IEnumerable<string>> headers;

        public RequestHeaders(IDictionary<string, IEnumerable<string>> headers)
        {
            this.headers = new Dictionary<string, IEnumerable<string>>(headers, StringComparer.OrdinalIgnoreCase);
        }

        /// <summary>The media types of the Accept header, without their quality values.</summary>
        public IEnumerable<string> Accept => headers.TryGetValue("Accept", out var values)
            ? values.SelectMany(v => v.Split(',')).Select(v => v.Split(';')[0].Trim())
            : Enumerable.Empty<string>();
    }
}
