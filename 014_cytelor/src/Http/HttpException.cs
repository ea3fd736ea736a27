using System;
using System.Net;

namespace cytelor.Http
{
	/// <summary>
	/// The portal answered with an error status; the message is the portal's own text.
	/// </summary>
	public class HttpException : Exception
	{
		public HttpException(HttpStatusCode statusCode, string message) : base(message)
		{
			StatusCode = statusCode;
		}

		public HttpStatusCode StatusCode { get; }
	}
}
