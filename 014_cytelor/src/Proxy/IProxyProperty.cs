namespace cytelor.Proxy
{
	public interface IProxyProperty
	{
		object GetValue(object target);
		void SetValue(object target, object value);
	}
}
