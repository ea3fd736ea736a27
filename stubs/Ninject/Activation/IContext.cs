// Stand-in for Ninject (not served here): what a ToMethod callback is handed.
using System;

namespace Ninject.Activation
{
    public interface IContext
    {
        IKernel Kernel { get; }

        IRequest Request { get; }
    }

    public interface IRequest
    {
        /// <summary>The type asked for (the closed type when an open generic binding serves it).</summary>
        Type Service { get; }
    }
}
