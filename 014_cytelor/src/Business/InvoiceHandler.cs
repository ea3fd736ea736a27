using System;
using System.IO;
using cytelor.Data;
using cytelor.Http;
using Newtonsoft.Json.Linq;
using PortalService.ServiceModel;

namespace cytelor.Business
{
	public interface IInvoiceHandler
	{
		/// <summary>Puts the invoice and its PDF on the client's portal; returns the invoice's portal id.</summary>
		int Upload(IInvoice invoice, Func<Stream> pdf);
		void Update(IInvoice invoice, Func<Stream> pdf);
		void Delete(int portalInvoiceID);
	}

	/// <summary>
	/// Invoices with their PDFs on the portal; the portal's id is kept in tblInvoice.PortalID.
	/// </summary>
	public class InvoiceHandler : IInvoiceHandler
	{
		private readonly IHttpClient http;
		private readonly PortalDatabase database;

		public InvoiceHandler(IHttpClient http, PortalDatabase database)
		{
			this.http = http;
			this.database = database;
		}

		public int Upload(IInvoice invoice, Func<Stream> pdf)
		{
			int portalID = (int)http.Send<JObject>("POST", "invoices", Body(invoice))["id"];
			database.SetPortalID(PortalLink.Invoice, invoice.InvoiceID, portalID);
			UploadPdf(portalID, pdf);
			return portalID;
		}

		public void Update(IInvoice invoice, Func<Stream> pdf)
		{
			int portalID = database.GetPortalID(PortalLink.Invoice, invoice.InvoiceID);
			if(portalID == 0)
			{
				Upload(invoice, pdf);
				return;
			}
			http.Send<object>("PUT", "invoices/" + portalID, Body(invoice));
			UploadPdf(portalID, pdf);
		}

		public void Delete(int portalInvoiceID)
		{
			http.Send<object>("DELETE", "invoices/" + portalInvoiceID);
		}

		private void UploadPdf(int portalID, Func<Stream> pdf)
		{
			using(Stream stream = pdf()) http.Upload("invoices/" + portalID + "/content", stream, sent => { });
		}

		private object Body(IInvoice invoice)
		{
			return new
			{
				invoice_id = invoice.InvoiceID,
				contact_id = database.GetPortalID(PortalLink.Contact, invoice.ContactID),
				number = invoice.InvoiceNumber,
				date = invoice.InvoiceDate,
				amount = invoice.Amount,
				balance = invoice.Balance
			};
		}
	}
}
