/*
 * Holds an untyped getter and setter for one mapped property and applies them to whatever target
 * object is passed in.
 */
using System;

namespace cytelor.Proxy
{
	public class ProxyProperty : IProxyProperty
	{
		private readonly Func<object, object> get;
		private readonly Action<object, object> set;

		public ProxyProperty(Func<object, object> get, Action<object, object> set)
		{
			this.get = get;
			this.set = set;
		}

		public object GetValue(object target)
		{
			return get(target);
		}

		public void SetValue(object target, object value)
		{
			set(target, value);
		}
	}
}
