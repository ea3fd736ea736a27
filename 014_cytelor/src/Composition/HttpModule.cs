using cytelor.Business;
using cytelor.Http;
using Ninject.Modules;

namespace cytelor.Composition
{
	/// <summary>
	/// Binds the portal's HTTP client, which signs its calls with the authenticator's token.
	/// </summary>
	public class HttpModule : NinjectModule
	{
		private readonly IUserAuthenticator auth;

		public HttpModule(IUserAuthenticator auth)
		{
			this.auth = auth;
		}

		public override void Load()
		{
			Bind<IHttpClient>().ToConstant(new HttpClient(auth));
		}
	}
}
