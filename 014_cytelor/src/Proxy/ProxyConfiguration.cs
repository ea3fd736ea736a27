/*
 * Base class for the mapping rules of one proxy and target pair. A subclass calls Map once per
 * TProxy property, giving a getter and a setter over TTarget. ProxyEngine picks the configuration
 * whose ProxyType and TargetType match exactly, and GetProxy returns the mapped accessor for a
 * property, or null when the property is unmapped.
 */
using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using System.Reflection;

namespace cytelor.Proxy
{
	public abstract class ProxyConfiguration<TProxy, TTarget> : IProxyConfiguration
	{
		private readonly Dictionary<PropertyInfo, IProxyProperty> mapped;
		private readonly Type proxyType;
		private readonly Type targetType;

		public ProxyConfiguration()
		{
			mapped     = new Dictionary<PropertyInfo, IProxyProperty>();
			proxyType  = typeof(TProxy);
			targetType = typeof(TTarget);
		}

		Type IProxyConfiguration.ProxyType
		{
			get { return proxyType; }
		}

		Type IProxyConfiguration.TargetType
		{
			get { return targetType; }
		}

		public void Map<T>(Expression<Func<TProxy, T>> member, Func<TTarget, T> getValue, Action<TTarget, T> setValue)
		{
			// Only a direct property access is accepted. With Func<TProxy, object> over a
			// value-type property, the body becomes a conversion, not a member access, and is
			// rejected here.
			if(member.Body is MemberExpression && ((MemberExpression)member.Body).Member is PropertyInfo)
			{
				PropertyInfo property = (PropertyInfo)((MemberExpression)member.Body).Member;
				// The property must be declared on TProxy itself, so x => x.Name.Length fails
				// because Length is declared on string, and so do properties inherited from a base
				// interface.
				if(property.DeclaringType != proxyType) throw new ArgumentException("Property must be a member of TSource.");
				if(mapped.ContainsKey(property)) throw new InvalidOperationException("This property has already been mapped.");

				// The typed delegates are wrapped in untyped ones through casts, so a target or
				// value of the wrong type shows up as an InvalidCastException only when the
				// property is read or written.
				mapped.Add(property, new ProxyProperty(x => getValue((TTarget)x), (x, value) => setValue((TTarget)x, (T)value)));
			}
			else throw new ArgumentException("Member must be a property.");
		}

		IProxyProperty IProxyConfiguration.GetProxy(PropertyInfo proxyProperty)
		{
			IProxyProperty proxy;
			// TryGetValue leaves proxy null for an unmapped property.
			mapped.TryGetValue(proxyProperty, out proxy);
			return proxy;
		}
	}
}
