using System;

namespace AlneBex.ServiceModel.Http.Requests
{
    /// <summary>
    /// The route a request is sent to, relative to the relay resource; {Name} parts are filled
    /// from the request's properties of that name.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class | AttributeTargets.Interface)]
    public class RequestRouteAttribute : Attribute
    {
        public RequestRouteAttribute(string route)
        {
            Route = route;
        }

        public string Route { get; }

        /// <summary>Joins two route parts with a single slash; a missing part is left out.</summary>
        public static string Combine(string first, string second)
        {
            if (string.IsNullOrEmpty(first))
            {
                return second ?? string.Empty;
            }
            if (string.IsNullOrEmpty(second))
            {
                return first;
            }
            return first.TrimEnd('/') + "/" + second.TrimStart('/');
        }
    }
}
