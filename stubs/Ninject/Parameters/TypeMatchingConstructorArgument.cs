// Stand-in for Ninject (not served here): values handed to one activation by the caller.
using System;

namespace Ninject.Parameters
{
    public interface IParameter
    {
    }

    /// <summary>Fills the first constructor parameter that takes the given type.</summary>
    public class TypeMatchingConstructorArgument : IParameter
    {
        public TypeMatchingConstructorArgument(Type type, object value)
        {
            Type = type;
            Value = value;
        }

        public Type Type { get; }

        public object Value { get; }
    }
}
