// Stand-in for Nancy 1.x (not served here): what a route answers.
using System;
using System.IO;
using System.Text;
using Nancy.Json;

namespace Nancy
{
    public enum HttpStatusCode
    {
        OK = 200,
        NotFound = 404,
        InternalServerError = 500,
    }

    public class Response
    {
        public HttpStatusCode StatusCode { get; set; } = HttpStatusCode.OK;

        public string ContentType { get; set; } = "text/html";

        public Action<Stream> Contents { get; set; } = stream => { };

        internal static Response AsText(string text, string contentType, HttpStatusCode code)
        {
            var bytes = Encoding.UTF8.GetBytes(text);
            return new Response { StatusCode = code, ContentType = contentType, Contents = stream => stream.Write(bytes, 0, bytes.Length) };
        }

        internal static Response AsJson(object model, HttpStatusCode code = HttpStatusCode.OK)
        {
            return AsText(new JavaScriptSerializer().Serialize(model), "application/json", code);
        }
    }

    /// <summary>Builds responses for the request in Context.</summary>
    public interface IResponseFormatter
    {
        NancyContext Context { get; }
    }
}
