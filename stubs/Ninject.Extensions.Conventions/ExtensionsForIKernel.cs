// Stand-in for Ninject.Extensions.Conventions (not served here): binds the public classes of the
// calling assembly to their interfaces by name, e.g. DocManager to IDocManager.
using System;
using Ninject.Extensions.Conventions.Syntax;

namespace Ninject.Extensions.Conventions
{
    public static class ExtensionsForIKernel
    {
        public static void Bind(this IKernel kernel, Action<IFromSyntax> configure)
        {
            configure(new ConventionSyntax(kernel));
        }
    }
}
