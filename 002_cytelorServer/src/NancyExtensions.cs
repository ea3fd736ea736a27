/*
 * Deserializes a Nancy request body into a typed object with a default Json.NET serializer,
 * disposing the reader once deserialization ends.
 */
using System.IO;

using Nancy.IO;

using Newtonsoft.Json;

namespace cytelor.Server
{
    public static class NancyExtensions
    {
        public static T ReadAsJson<T>(this RequestStream stream)
        {
            using (JsonTextReader reader = new JsonTextReader(new StreamReader(stream)))
            {
                JsonSerializer serializer = new JsonSerializer();
                return serializer.Deserialize<T>(reader);
            }
        }
    }
}
