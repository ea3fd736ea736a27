namespace cytelor.Proxy
{
	/// <summary>
	/// Makes objects that implement an interface out of objects that only have its members by name.
	/// </summary>
	public interface IProxyEngine
	{
		T Create<T>(object target) where T : class;
	}
}
