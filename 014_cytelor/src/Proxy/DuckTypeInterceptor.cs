using System;
using System.Linq;
using System.Reflection;
using Castle.DynamicProxy;

namespace cytelor.Proxy
{
	/// <summary>
	/// Answers an interface proxy's property calls from the target: through the configuration's
	/// override when it has one, else from the target's public property of the same name, converting
	/// between the two property types where they differ (Integer to Long, Nullable to plain, ...).
	/// </summary>
	public class DuckTypeInterceptor : IInterceptor
	{
		private readonly object target;
		private readonly IProxyConfiguration configuration;

		public DuckTypeInterceptor(object target, IProxyConfiguration configuration)
		{
			this.target = target;
			this.configuration = configuration;
		}

		public void Intercept(IInvocation invocation)
		{
			MethodInfo method = invocation.Method;
			PropertyInfo property = method.DeclaringType.GetProperties().FirstOrDefault(x => x.GetMethod == method || x.SetMethod == method);
			if(property == null) throw new NotSupportedException(method.Name + " is not a property; only properties are duck typed.");
			bool isGet = property.GetMethod == method;

			IProxyProperty mapped = configuration == null ? null : configuration.GetProxy(property);
			if(mapped != null)
			{
				if(isGet) invocation.ReturnValue = mapped.GetValue(target);
				else mapped.SetValue(target, invocation.Arguments[0]);
				return;
			}

			PropertyInfo targetProperty = target.GetType().GetProperties().FirstOrDefault(x => x.Name == property.Name && x.GetIndexParameters().Length == 0);
			if(targetProperty == null) throw new MissingMemberException(target.GetType().Name, property.Name);
			if(isGet) invocation.ReturnValue = Convert(targetProperty.GetValue(target), property.PropertyType);
			else targetProperty.SetValue(target, Convert(invocation.Arguments[0], targetProperty.PropertyType));
		}

		private static object Convert(object value, Type type)
		{
			Type plain = Nullable.GetUnderlyingType(type) ?? type;
			if(value == null || value is DBNull) return type.IsValueType && plain == type ? Activator.CreateInstance(type) : null;
			if(type.IsInstanceOfType(value)) return value;
			return System.Convert.ChangeType(value, plain);
		}
	}
}
