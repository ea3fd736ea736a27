using System;
using System.Collections.Generic;

namespace cytelor.Data
{
	/// <summary>
	/// A payment on the portal with the invoices it is applied to. Lower-case property names match the
	/// portal's JSON field names.
	/// </summary>
	public class RemotePayment
	{
		public int id { get; set; }
		public int contact_id { get; set; }
		public int invoice_id { get; set; }
		public int user_id { get; set; }
		public decimal amount { get; set; }
		public string source { get; set; }
		public string info { get; set; }
		public DateTime created_at { get; set; }
		public List<RemotePaymentApplication> applications { get; set; }
	}

	public class RemotePaymentApplication
	{
		public int id { get; set; }
		public int payment_id { get; set; }
		public int invoice_id { get; set; }
		public decimal amount { get; set; }
	}
}
