// Stand-in for Nancy.OData (not served here): answers a collection in OData's JSON form
// ({"value": [...]}) when the request accepts JSON; Atom feeds are not written.
using System;
using System.Collections.Generic;
using System.Linq;
using Nancy.Json;

namespace Nancy.OData
{
    public static class ODataExtensions
    {
        public static Response AsOData<T>(IResponseFormatter formatter, IEnumerable<T> modelItems, HttpStatusCode code = HttpStatusCode.OK)
        {
            if (!formatter.Context.Request.Headers.Accept.Any(type => type.EndsWith("/json", StringComparison.OrdinalIgnoreCase)))
            {
                throw new NotImplementedException("Atom feeds not implemented");
            }
            var json = new JavaScriptSerializer().Serialize(new Dictionary<string, object> { { "value", modelItems.ToList() } });
            var bytes = System.Text.Encoding.UTF8.GetBytes(json);
            return new Response { StatusCode = code, ContentType = "application/json", Contents = stream => stream.Write(bytes, 0, bytes.Length) };
        }
    }
}
