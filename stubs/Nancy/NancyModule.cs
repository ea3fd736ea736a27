// Stand-in for Nancy 1.x (not served here): a module declares routes under its path; a route's
// {name} segments reach the action as members of its dynamic argument.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Nancy
{
    public abstract class NancyModule
    {
        private readonly List<Route> routes = new List<Route>();

        protected NancyModule() : this(string.Empty)
        {
        }

        protected NancyModule(string modulePath)
        {
            ModulePath = modulePath;
            Post = new RouteBuilder("POST", this);
        }

        public string ModulePath { get; }

        public NancyContext Context { get; set; }

        public RouteBuilder Post { get; }

        internal IEnumerable<Route> Routes => routes;

        public class RouteBuilder
        {
            private readonly string method;
            private readonly NancyModule module;

            internal RouteBuilder(string method, NancyModule module)
            {
                this.method = method;
                this.module = module;
            }

            public Func<dynamic, dynamic> this[string path]
            {
                set { module.routes.Add(new Route(method, module.ModulePath + "/" + path, value)); }
            }
        }
    }

    internal class Route
    {
        private readonly string[] segments;

        public Route(string method, string path, Func<dynamic, dynamic> action)
        {
            Method = method;
            segments = path.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
            Action = action;
        }

        public string Method { get; }

        public Func<dynamic, dynamic> Action { get; }

        /// <summary>The captured {name} segments when the path fits the route, else null.</summary>
        public DynamicDictionary Match(string path)
        {
            var parts = path.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
            if (parts.Length != segments.Length)
            {
                return null;
            }
            var captures = new DynamicDictionary();
            for (var i = 0; i < parts.Length; i++)
            {
                var part = Uri.UnescapeDataString(parts[i]);
                if (segments[i].StartsWith("{") && segments[i].EndsWith("}"))
                {
                    captures[segments[i].Trim('{', '}')] = part;
                }
                else if (!string.Equals(segments[i], part, StringComparison.OrdinalIgnoreCase))
                {
                    return null;
                }
            }
            return captures;
        }
    }
}
