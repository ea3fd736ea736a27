using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using cytelor.Data;
using cytelor.Http;
using cytelor.Proxy;
using LinqLayer;
using Newtonsoft.Json.Linq;
using PortalService.ServiceModel;

namespace cytelor.Business
{
	public interface IPaymentHandler
	{
		/// <summary>Puts the payment's application to one invoice on the portal (the invoice first, when it is not there); returns its portal id.</summary>
		int Create(IPaymentInvoice paymentInvoice, int contactID, string checkCreditCardNumber, string source, Func<IInvoice, Func<Stream>> invoiceCreationFunction);
		void Update(IPaymentInvoice paymentInvoice, int contactID, string checkCreditCardNumber, string source, Func<IInvoice, Func<Stream>> invoiceCreationFunction);
		void Delete(int paymentPortalID);
		IEnumerable<RemotePayment> GetContactPayments(IContact contact);
		/// <summary>The payments clients made on the portal.</summary>
		IEnumerable<RemotePayment> GetAllNewPayments();
		IEnumerable<RemotePayment> GetPortalPaymentConflicts(List<int> portalIDs);
	}

	public class PaymentHandler : IPaymentHandler
	{
		private readonly IHttpClient http;
		private readonly PortalDatabase database;
		private readonly IInvoiceHandler invoices;
		private readonly IProxyEngine proxy;

		public PaymentHandler(IHttpClient http, PortalDatabase database, IInvoiceHandler invoices, IProxyEngine proxy)
		{
			this.http = http;
			this.database = database;
			this.invoices = invoices;
			this.proxy = proxy;
		}

		public int Create(IPaymentInvoice paymentInvoice, int contactID, string checkCreditCardNumber, string source, Func<IInvoice, Func<Stream>> invoiceCreationFunction)
		{
			return (int)http.Send<JObject>("POST", "payments", Body(paymentInvoice, contactID, checkCreditCardNumber, source, invoiceCreationFunction))["id"];
		}

		public void Update(IPaymentInvoice paymentInvoice, int contactID, string checkCreditCardNumber, string source, Func<IInvoice, Func<Stream>> invoiceCreationFunction)
		{
			http.Send<object>("PUT", "payments/" + paymentInvoice.PortalID, Body(paymentInvoice, contactID, checkCreditCardNumber, source, invoiceCreationFunction));
		}

		public void Delete(int paymentPortalID)
		{
			http.Send<object>("DELETE", "payments/" + paymentPortalID);
		}

		public IEnumerable<RemotePayment> GetContactPayments(IContact contact)
		{
			return http.Send<List<RemotePayment>>("GET", "payments?contact_id=" + database.GetPortalID(PortalLink.Contact, contact.ContactID));
		}

		public IEnumerable<RemotePayment> GetAllNewPayments()
		{
			return http.Send<List<RemotePayment>>("GET", "payments?is_new=true");
		}

		public IEnumerable<RemotePayment> GetPortalPaymentConflicts(List<int> portalIDs)
		{
			if(portalIDs.Count == 0) return new List<RemotePayment>();
			return http.Send<List<RemotePayment>>("GET", "payments?id=" + string.Join(",", portalIDs));
		}

		private object Body(IPaymentInvoice paymentInvoice, int contactID, string checkCreditCardNumber, string source, Func<IInvoice, Func<Stream>> invoiceCreationFunction)
		{
			int invoicePortalID = database.GetPortalID(PortalLink.Invoice, paymentInvoice.PIInvoiceID);
			if(invoicePortalID == 0)
			{
				using(var invoiceManager = new InvoiceManager(contactID, paymentInvoice.PIInvoiceID))
				{
					Invoice invoice = invoiceManager.FirstOrDefault();
					if(invoice == null) throw new InvalidOperationException("Invoice " + paymentInvoice.PIInvoiceID + " of contact " + contactID + " does not exist.");
					IInvoice portalInvoice = proxy.Create<IInvoice>(invoice);
					invoicePortalID = invoices.Upload(portalInvoice, invoiceCreationFunction(portalInvoice));
				}
			}
			return new
			{
				contact_id = database.GetPortalID(PortalLink.Contact, contactID),
				invoice_id = invoicePortalID,
				amount = paymentInvoice.PIAmount,
				date = paymentInvoice.PIDate,
				source,
				info = checkCreditCardNumber,
				applications = new[] { new { invoice_id = invoicePortalID, amount = paymentInvoice.PIAmount } }
			};
		}
	}
}
