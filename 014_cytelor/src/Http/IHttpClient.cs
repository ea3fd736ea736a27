using System;
using System.IO;

namespace cytelor.Http
{
	/// <summary>
	/// Calls the portal service at the configured endpoint. Errors the portal answers with come as
	/// <see cref="HttpException"/>; an unreachable portal as <see cref="System.Net.WebException"/>.
	/// </summary>
	public interface IHttpClient
	{
		/// <summary>Sends the body as JSON and reads the JSON answer (default for an empty one).</summary>
		T Send<T>(string method, string path, object body = null);

		/// <summary>Sends the content, reporting the bytes sent so far after each block.</summary>
		void Upload(string path, Stream content, Action<long> progress);

		Stream Download(string path);
	}
}
