// Stand-in for Nancy 1.x (not served here): runs the first route that fits a request. A route's
// result is sent as is when it is a Response, else as JSON; a failing route answers 500.
using System;
using System.Linq;
using Nancy.Bootstrapper;

namespace Nancy
{
    public class NancyEngine
    {
        private readonly INancyBootstrapper bootstrapper;

        public NancyEngine(INancyBootstrapper bootstrapper)
        {
            this.bootstrapper = bootstrapper;
        }

        public NancyContext HandleRequest(Request request)
        {
            var context = new NancyContext { Request = request };
            foreach (var module in bootstrapper.GetAllModules(context))
            {
                foreach (var route in module.Routes.Where(r => r.Method == request.Method))
                {
                    var parameters = route.Match(request.Url.Path);
                    if (parameters == null)
                    {
                        continue;
                    }
                    module.Context = context;
                    try
                    {
                        object result = route.Action(parameters);
                        context.Response = result as Response ?? Response.AsJson(result);
                    }
                    catch (Exception e)
                    {
                        context.Response = Response.AsText(e.Message, "text/plain", HttpStatusCode.InternalServerError);
                    }
                    return context;
                }
            }
            context.Response = Response.AsText("Not found", "text/plain", HttpStatusCode.NotFound);
            return context;
        }
    }
}
