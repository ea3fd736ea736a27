using AutoMapper;
using cytelor.Business;
using cytelor.Data;
using LinqLayer;

namespace cytelor.ObjectMapping
{
	/// <summary>
	/// Maps the portal's records (lower-case names with underscores, as its JSON has them) onto the
	/// library's and LinqLayer's types.
	/// </summary>
	public class PortalMappings : Profile
	{
		public PortalMappings()
		{
			SourceMemberNamingConvention = new LowerUnderscoreNamingConvention();
			CreateMap<RemoteFile, PortalFile>();
			CreateMap<UnreadPortalMessage, PortalMessage>();
			CreateMap<RemotePayment, PortalPaymentUtility.PortalPayment>();
			CreateMap<RemotePaymentApplication, PortalPaymentUtility.PaymentInvoiceResponse>();
		}
	}
}
