using System;
using System.Collections.Generic;
using System.Linq;
using Castle.DynamicProxy;

namespace cytelor.Proxy
{
	/// <summary>
	/// An implementation of the proxy engine that proxies interface calls to the proxied objects.
	/// </summary>
	public class ProxyEngine : IProxyEngine
	{
		private readonly ProxyGenerator generator;
		private readonly IEnumerable<IProxyConfiguration> configurations;

		/// <summary>
		/// Creates a new instance of the <see cref="ProxyEngine"/> class that will use the provided
		/// instance of the <see cref="ProxyGenerator"/> class to create proxies, and will not have any
		/// configurations for overriding any defaults.
		/// </summary>
		/// <param name="generator">Generator that will build the proxy objects.</param>
		public ProxyEngine(ProxyGenerator generator) : this(generator, Enumerable.Empty<IProxyConfiguration>()) { }

		/// <summary>
		/// Creates a new instance of the <see cref="ProxyEngine"/> class that will use the provided
		/// instances of the <see cref="ProxyGenerator"/> and <see cref="IProxyConfiguration"/>
		/// interfaces to create and configure proxy objects.
		/// </summary>
		/// <param name="generator">Generator that will build the proxy objects.</param>
		/// <param name="configurations">Configurations for some proxied objects.</param>
		public ProxyEngine(ProxyGenerator generator, IEnumerable<IProxyConfiguration> configurations)
		{
			this.generator = generator;
			this.configurations = configurations;
		}

		/// <summary>
		/// Creates a proxy object that implements the specified interface and duck types the provided
		/// target.
		/// </summary>
		/// <typeparam name="T">Interface to proxy.</typeparam>
		/// <param name="target">Object to intercept calls to.</param>
		/// <returns>Proxied representation of the target.</returns>
		public T Create<T>(object target) where T : class
		{
			// A null target cannot be duck typed, so it is rejected before a proxy is generated.
			if(target == null) throw new ArgumentNullException("target");

			Type proxyType = typeof(T);
			Type targetType = target.GetType();

			// Only a configuration matching both the interface and the exact runtime target type
			// applies; subclasses of a configured target get none. The first match wins if several
			// are registered.
			return generator.CreateInterfaceProxyWithoutTarget<T>(new DuckTypeInterceptor(target, configurations.FirstOrDefault(x => x.ProxyType == proxyType && x.TargetType == targetType)));
		}
	}
}
