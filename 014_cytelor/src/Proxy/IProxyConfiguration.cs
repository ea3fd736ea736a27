using System;
using System.Reflection;

namespace cytelor.Proxy
{
	/// <summary>
	/// Overrides how some properties of one interface reach one target type.
	/// </summary>
	public interface IProxyConfiguration
	{
		Type ProxyType { get; }
		Type TargetType { get; }

		/// <summary>The override of the interface's property, or null to reach the target's property of the same name.</summary>
		IProxyProperty GetProxy(PropertyInfo proxyProperty);
	}
}
