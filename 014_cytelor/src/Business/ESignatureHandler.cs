using System.IO;
using cytelor.Http;

namespace cytelor.Business
{
	public interface IESignatureHandler
	{
		/// <summary>The signed document of the portal's e-signature request.</summary>
		Stream Download(int esigID);
	}

	public class ESignatureHandler : IESignatureHandler
	{
		private readonly IHttpClient http;

		public ESignatureHandler(IHttpClient http)
		{
			this.http = http;
		}

		public Stream Download(int esigID)
		{
			return http.Download("esignatures/" + esigID + "/content");
		}
	}
}
