// Stand-in for Ninject.Extensions.Factory (not served here): lets constructors take Func<T> (and
// Func<A, T>, Func<A, B, T>, Func<A, B, C, T>) factories. Each call of the factory asks the
// kernel for a new T; its arguments fill the constructor parameters of their types.
using System;
using System.Linq;
using System.Linq.Expressions;
using Ninject.Modules;
using Ninject.Parameters;

namespace Ninject.Extensions.Factory
{
    public class FuncModule : NinjectModule
    {
        public override void Load()
        {
            foreach (var func in new[] { typeof(Func<>), typeof(Func<,>), typeof(Func<,,>), typeof(Func<,,,>) })
            {
                Bind(func).ToMethod(ctx => CreateFactory(ctx.Kernel, ctx.Request.Service));
            }
        }

        private static object CreateFactory(IKernel kernel, Type funcType)
        {
            var types = funcType.GetGenericArguments();
            var result = types.Last();
            var inputs = types.Take(types.Length - 1).Select((t, i) => Expression.Parameter(t, "arg" + i)).ToArray();

            var argumentConstructor = typeof(TypeMatchingConstructorArgument).GetConstructor(new[] { typeof(Type), typeof(object) });
            var arguments = Expression.NewArrayInit(typeof(IParameter), inputs.Select(p =>
                Expression.New(argumentConstructor, Expression.Constant(p.Type, typeof(Type)), Expression.Convert(p, typeof(object)))));
            var get = typeof(IKernel).GetMethod(nameof(IKernel.Get), new[] { typeof(Type), typeof(IParameter[]) });
            var body = Expression.Convert(Expression.Call(Expression.Constant(kernel), get, Expression.Constant(result, typeof(Type)), arguments), result);

            return Expression.Lambda(funcType, body, inputs).Compile();
        }
    }
}
