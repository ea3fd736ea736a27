using System;
using cytelor.Data;
using cytelor.Http;
using Newtonsoft.Json.Linq;

namespace cytelor.Business
{
	public interface IUserAuthenticator
	{
		/// <summary>The bearer token for the firm's API key; null while no one has signed in.</summary>
		string GetToken();

		/// <summary>Drops the token held, so the next call asks the portal again.</summary>
		void Forget();
	}

	/// <summary>
	/// Trades the firm's API key (stored at sign-in) for a token and holds it until a minute before it lapses.
	/// </summary>
	public class UserAuthenticator : IUserAuthenticator
	{
		private readonly PortalDatabase database;
		private readonly IHttpClient http = new HttpClient(null);
		private readonly object sync = new object();
		private string token;
		private string tokenKey;
		private DateTime expires;

		public UserAuthenticator(PortalDatabase database)
		{
			this.database = database;
		}

		public string GetToken()
		{
			string apiKey = database.ApiKey;
			if(String.IsNullOrEmpty(apiKey)) return null;
			lock(sync)
			{
				if(token == null || tokenKey != apiKey || DateTime.UtcNow >= expires)
				{
					var reply = http.Send<JObject>("POST", "token", new { api_key = apiKey });
					token = (string)reply["token"];
					tokenKey = apiKey;
					expires = DateTime.UtcNow.AddSeconds((int)reply["expires_in"] - 60);
				}
				return token;
			}
		}

		public void Forget()
		{
			lock(sync) token = null;
		}
	}
}
