using System;
using System.IO;
using System.Net;
using System.Text;
using cytelor.Business;
using LinqLayer;
using Newtonsoft.Json;

namespace cytelor.Http
{
	/// <summary>
	/// HTTP client of the portal service. The endpoint is the company's PortalEndpoint setting, read on
	/// every call; each call carries the authenticator's bearer token when there is one.
	/// </summary>
	public class HttpClient : IHttpClient
	{
		public const string DefaultEndpoint = "https://api.hosted-gateway.example";
		private const int BlockSize = 81920;
		private readonly IUserAuthenticator auth;

		/// <param name="auth">Gives the token; null for the calls that get one.</param>
		public HttpClient(IUserAuthenticator auth)
		{
			this.auth = auth;
		}

		public T Send<T>(string method, string path, object body = null)
		{
			HttpWebRequest request = Create(method, path);
			if(method == "POST" || method == "PUT")
			{
				byte[] json = Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(body ?? new object()));
				request.ContentType = "application/json";
				request.ContentLength = json.Length;
				using(Stream stream = request.GetRequestStream()) stream.Write(json, 0, json.Length);
			}
			using(WebResponse response = Respond(request))
			using(var reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
			{
				string text = reader.ReadToEnd();
				return text.Length == 0 ? default(T) : JsonConvert.DeserializeObject<T>(text);
			}
		}

		public void Upload(string path, Stream content, Action<long> progress)
		{
			HttpWebRequest request = Create("PUT", path);
			request.ContentType = "application/octet-stream";
			request.ContentLength = content.Length;
			request.AllowWriteStreamBuffering = false;
			using(Stream stream = request.GetRequestStream())
			{
				var buffer = new byte[BlockSize];
				long sent = 0;
				int read;
				while((read = content.Read(buffer, 0, buffer.Length)) > 0)
				{
					stream.Write(buffer, 0, read);
					sent += read;
					progress(sent);
				}
			}
			Respond(request).Close();
		}

		public Stream Download(string path)
		{
			return Respond(Create("GET", path)).GetResponseStream();
		}

		private HttpWebRequest Create(string method, string path)
		{
			string endpoint = RegistrySettings.GetRegistryValue<string>("PortalEndpoint", DefaultEndpoint).TrimEnd('/');
			var request = (HttpWebRequest)WebRequest.Create(endpoint + "/" + path);
			request.Method = method;
			string token = auth == null ? null : auth.GetToken();
			if(!String.IsNullOrEmpty(token)) request.Headers[HttpRequestHeader.Authorization] = "Bearer " + token;
			return request;
		}

		private static WebResponse Respond(HttpWebRequest request)
		{
			try
			{
				return request.GetResponse();
			}
			catch(WebException e) when(e.Response is HttpWebResponse)
			{
				using(var response = (HttpWebResponse)e.Response)
				using(var reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
				{
					throw new HttpException(response.StatusCode, reader.ReadToEnd());
				}
			}
		}
	}
}
