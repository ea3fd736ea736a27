/*
 * Registers AutoMapper maps that turn local LinqLayer records (firms, contacts, documents,
 * document categories, invoices and payment applications) into the DTOs sent to the portal, plus
 * one map in the other direction that turns a portal payment application back into a local
 * PortalPayment. The constructor runs Configure, so every map exists as soon as the profile is
 * built and added to a mapper configuration. Most maps rename fields one to one. The exceptions
 * are the firm address, which is assembled after member mapping, and the contact phone numbers,
 * which have formatting stripped. The incoming payment map also looks up the matching invoice to
 * fill its owner and its single application.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using AutoMapper;
using LinqLayer;
using PortalServiceModel.ViewModels;

namespace Portal2.Mappings
{
    /// <summary>
    /// Mappings for models.
    /// </summary>
    public class CoreMappings : AutoMapper.Profile
    {

        /// <summary>
        /// Initializes a new instance of the <see cref="CoreMappings"/> class.
        /// </summary>
        public CoreMappings()
        {
            // AutoMapper only holds maps declared on a Profile while it is being constructed, so
            // Configure has to run here; if this call were removed, the profile would add no maps.
            Configure();
        }

        /// <summary>
        /// Configure core mappings
        /// </summary>
        protected void Configure()
        {
            // Firm name and phone come from MyCompany1, and the subdomain and APXUrl come from
            // MyCompany2. AccountNumber and Email are ignored, so this map leaves them unset.
            // Address is also ignored at this stage so that name matching cannot fill it; the
            // AfterMap below builds it instead.
            CreateMap<MyCompany, CreateFirmDTO>()
                .ForMember(dest => dest.AccountNumber, opt => opt.Ignore())
                .ForMember(dest => dest.FirmName, opt => opt.MapFrom(src => src.MyCompany1.CompanyName))
                .ForMember(dest => dest.Address, opt => opt.Ignore())
                .ForMember(dest => dest.Email, opt => opt.Ignore())
                .ForMember(dest => dest.Phone, opt => opt.MapFrom(src => src.MyCompany1.VoicePhone1))
                .ForMember(dest => dest.SubDomain, opt => opt.MapFrom(src => src.MyCompany2.Portal2SubDomain))
                .ForMember(dest => dest.APXUrl, opt => opt.MapFrom(src => src.MyCompany2.APXURL))
                .AfterMap((src, dest) =>
                {
                    // AfterMap runs after member mapping. Unlike MapFrom expressions, its code
                    // gets no null handling from AutoMapper, so MyCompany1 must be non-null here.
                    // Each part that is not null or empty is followed by ", ", except Zip, which
                    // comes last. For example, AddressLine1 "1 Main St", empty AddressLine2 and
                    // AddressLine3, City "Springfield", State "IL" and Zip "62701" produce "1 Main
                    // St, Springfield, IL, 62701".
                    dest.Address = $"{(string.IsNullOrEmpty(src.MyCompany1.AddressLine1) ? string.Empty : $"{src.MyCompany1.AddressLine1}, ")}" +
                                    $"{(string.IsNullOrEmpty(src.MyCompany1.AddressLine2) ? string.Empty : $"{src.MyCompany1.AddressLine2}, ")}" +
                                    $"{(string.IsNullOrEmpty(src.MyCompany1.AddressLine3) ? string.Empty : $"{src.MyCompany1.AddressLine3}, ")}" +
                                    $"{(string.IsNullOrEmpty(src.MyCompany1.City) ? string.Empty : $"{src.MyCompany1.City}, ")}" +
                                    $"{(string.IsNullOrEmpty(src.MyCompany1.State) ? string.Empty : $"{src.MyCompany1.State}, ")}" +
                                    $"{(string.IsNullOrEmpty(src.MyCompany1.Zip) ? string.Empty: $"{src.MyCompany1.Zip}")}";
                });

            // Maps a contact to the portal's create-client object. Each phone keeps only digits
            // and '+', so "(555) 123-4567" becomes "5551234567". A null phone field maps to an
            // empty string. ContactTable must also be loaded for
            // APXSurchargeClient.
            CreateMap<Contact, CreateTaxEntityDTO>()
                .ForMember(dest => dest.FileAs, opt => opt.MapFrom(src => src.FullName))
                .ForMember(dest => dest.PrintAs, opt => opt.MapFrom(src => src.PrintAs))
                .ForMember(dest => dest.Firm_AccountNumber, opt => opt.Ignore())
                .ForMember(dest => dest.APXPayerID, opt => opt.MapFrom(src => src.APXPayerID))
                .ForMember(dest => dest.ContactAccountNumber, opt => opt.MapFrom(src => src.AccountNumber))
                .ForMember(dest => dest.State, opt => opt.MapFrom(src => src.StateName))
                .ForMember(dest => dest.Email, opt => opt.MapFrom(src => src.EmailAddress))
                .ForMember(dest => dest.Website, opt => opt.MapFrom(src => src.WebAddress))
                .ForMember(dest => dest.Facebook, opt => opt.MapFrom(src => src.FacebookPage))
                .ForMember(dest => dest.LinkedIn, opt => opt.MapFrom(src => src.LinkedInPage))
                .ForMember(dest => dest.Twitter, opt => opt.MapFrom(src => src.TwitterPage))
                .ForMember(dest => dest.WorkPhone, opt => opt.MapFrom(src => Regex.Replace(src.WorkPhone ?? "", @"[^0-9+]", "")))
                .ForMember(dest => dest.HomePhone, opt => opt.MapFrom(src => Regex.Replace(src.HomePhone ?? "", @"[^0-9+]", "")))
                .ForMember(dest => dest.Fax, opt => opt.MapFrom(src => Regex.Replace(src.FaxPhone ?? "", @"[^0-9+]", "")))
                .ForMember(dest => dest.MobilePhone, opt => opt.MapFrom(src => Regex.Replace(src.MobilePhone ?? "", @"[^0-9+]", "")))
                .ForMember(dest => dest.AltPhone, opt => opt.MapFrom(src => Regex.Replace(src.ExtraPhone1 ?? "", @"[^0-9+]", "")))
                .ForMember(dest => dest.InternationalPhone, opt => opt.MapFrom(src => Regex.Replace(src.IntPhone ?? "", @"[^0-9+]", "")))
                .ForMember(dest => dest.APXSurchargeClient, opt => opt.MapFrom(src => src.ContactTable.APXSurchargeClient));

            // This is the update form of the contact map above. It adds ID from TaxEntityID so the
            // portal record can be matched. Firm_AccountNumber is not listed here and is left to
            // AutoMapper's name matching. The phone numbers are cleaned the same way, and
            // ContactTable must again be loaded.
            CreateMap<Contact, UpdateTaxEntityDTO>()
                .ForMember(dest => dest.ID, opt => opt.MapFrom(src => src.TaxEntityID))
                .ForMember(dest => dest.FileAs, opt => opt.MapFrom(src => src.FullName))
                .ForMember(dest => dest.PrintAs, opt => opt.MapFrom(src => src.PrintAs))
                .ForMember(dest => dest.APXPayerID, opt => opt.MapFrom(src => src.APXPayerID))
                .ForMember(dest => dest.ContactAccountNumber, opt => opt.MapFrom(src => src.AccountNumber))
                .ForMember(dest => dest.State, opt => opt.MapFrom(src => src.StateName))
                .ForMember(dest => dest.Email, opt => opt.MapFrom(src => src.EmailAddress))
                .ForMember(dest => dest.Website, opt => opt.MapFrom(src => src.WebAddress))
                .ForMember(dest => dest.Facebook, opt => opt.MapFrom(src => src.FacebookPage))
                .ForMember(dest => dest.LinkedIn, opt => opt.MapFrom(src => src.LinkedInPage))
                .ForMember(dest => dest.Twitter, opt => opt.MapFrom(src => src.TwitterPage))
                .ForMember(dest => dest.WorkPhone, opt => opt.MapFrom(src => Regex.Replace(src.WorkPhone ?? "", @"[^0-9+]", "")))
                .ForMember(dest => dest.HomePhone, opt => opt.MapFrom(src => Regex.Replace(src.HomePhone ?? "", @"[^0-9+]", "")))
                .ForMember(dest => dest.Fax, opt => opt.MapFrom(src => Regex.Replace(src.FaxPhone ?? "", @"[^0-9+]", "")))
                .ForMember(dest => dest.MobilePhone, opt => opt.MapFrom(src => Regex.Replace(src.MobilePhone ?? "", @"[^0-9+]", "")))
                .ForMember(dest => dest.AltPhone, opt => opt.MapFrom(src => Regex.Replace(src.ExtraPhone1 ?? "", @"[^0-9+]", "")))
                .ForMember(dest => dest.InternationalPhone, opt => opt.MapFrom(src => Regex.Replace(src.IntPhone ?? "", @"[^0-9+]", "")))
                .ForMember(dest => dest.APXSurchargeClient, opt => opt.MapFrom(src => src.ContactTable.APXSurchargeClient));

            // MediaType receives the file extension as stored, and the category link comes from
            // FileTypeID. No ID is mapped, because this map is for creating a document.
            CreateMap<Document, CreateDocumentDTO>()
                .ForMember(dest => dest.FileName, opt => opt.MapFrom(src => src.FileName))
                .ForMember(dest => dest.MediaType, opt => opt.MapFrom(src => src.FileExtension))
                .ForMember(dest => dest.DocumentCategory_ID, opt => opt.MapFrom(src => src.FileTypeID));

            // This matches the create map, plus ID from Portal2ID, which ties the update to the
            // document that already exists in the portal.
            CreateMap<Document, UpdateDocumentDTO>()
                .ForMember(dest => dest.ID, opt => opt.MapFrom(src => src.Portal2ID))
                .ForMember(dest => dest.FileName, opt => opt.MapFrom(src => src.FileName))
                .ForMember(dest => dest.MediaType, opt => opt.MapFrom(src => src.FileExtension))
                .ForMember(dest => dest.DocumentCategory_ID, opt => opt.MapFrom(src => src.FileTypeID));

            // Even in this create map, ID is taken from PortalID, so the category keeps its known
            // portal identifier.
            CreateMap<DocCategory, CreateDocumentCategoryDTO>()
                .ForMember(dest => dest.ID, opt => opt.MapFrom(src => src.PortalID))
                .ForMember(dest => dest.Description, opt => opt.MapFrom(src => src.Description));

            // This has the same two fields as the create-category map and also takes ID from
            // PortalID.
            CreateMap<DocCategory, DocumentCategoryDTO>()
                .ForMember(dest => dest.ID, opt => opt.MapFrom(src => src.PortalID))
                .ForMember(dest => dest.Description, opt => opt.MapFrom(src => src.Description));

            // TaxEntity_ID is read through ContactObject, so the invoice's contact must be loaded.
            // InvoiceNumber is passed through Convert.ToInt64, so it must hold a value that
            // converts to a 64-bit integer, or the map throws.
            CreateMap<Invoice, CreateInvoiceDTO>()
                .ForMember(dest => dest.TaxEntity_ID, opt => opt.MapFrom(src => src.ContactObject.TaxEntityID))
                .ForMember(dest => dest.Balance, opt => opt.MapFrom(src => src.Balance))
                .ForMember(dest => dest.InvoiceDate, opt => opt.MapFrom(src => src.InvoiceDate))
                .ForMember(dest => dest.InvoiceNumber, opt => opt.MapFrom(src => Convert.ToInt64(src.InvoiceNumber)))
                .ForMember(dest => dest.InvoiceTotal, opt => opt.MapFrom(src => src.Invoice_Total))
                .ForMember(dest => dest.PayNowURL, opt => opt.MapFrom(src => src.APXPayNowLink))
                .ForMember(dest => dest.PayNowExpirationDate, opt => opt.MapFrom(src => src.PayNowExpiryDate));

            // This is the update form of the invoice map. It adds ID from Portal2ID, and the
            // contact's entity key goes into TaxEntityID (no underscore) instead of TaxEntity_ID.
            CreateMap<Invoice, UpdateInvoiceDTO>()
                .ForMember(dest => dest.ID, opt => opt.MapFrom(src => src.Portal2ID))
                .ForMember(dest => dest.TaxEntityID, opt => opt.MapFrom(src => src.ContactObject.TaxEntityID))
                .ForMember(dest => dest.Balance, opt => opt.MapFrom(src => src.Balance))
                .ForMember(dest => dest.InvoiceDate, opt => opt.MapFrom(src => src.InvoiceDate))
                .ForMember(dest => dest.InvoiceNumber, opt => opt.MapFrom(src => Convert.ToInt64(src.InvoiceNumber)))
                .ForMember(dest => dest.InvoiceTotal, opt => opt.MapFrom(src => src.Invoice_Total))
                .ForMember(dest => dest.PayNowURL, opt => opt.MapFrom(src => src.APXPayNowLink))
                .ForMember(dest => dest.PayNowExpirationDate, opt => opt.MapFrom(src => src.PayNowExpiryDate));

            // Only the amount and the applied date are mapped by name here; any other matching
            // members are left to AutoMapper's conventions.
            CreateMap<PaymentInvoice, CreatePaymentApplicationDTO>()
                .ForMember(dest => dest.PaymentAmount, opt => opt.MapFrom(src => src.PIAmount))
                .ForMember(dest => dest.AppliedDate, opt => opt.MapFrom(src => src.PIDate));

            // This is the same as the create map, plus ID from Portal2ID for the existing portal
            // record.
            CreateMap<PaymentInvoice, UpdatePaymentApplicationDTO>()
                .ForMember(dest => dest.ID, opt => opt.MapFrom(src => src.Portal2ID))
                .ForMember(dest => dest.PaymentAmount, opt => opt.MapFrom(src => src.PIAmount))
                .ForMember(dest => dest.AppliedDate, opt => opt.MapFrom(src => src.PIDate));

            // This map runs in the opposite direction: a payment application received from the
            // portal becomes a local PortalPayment. Source is always the constant "APX", and
            // IsPortal2Payment is always true, whatever the input says.
            CreateMap<PaymentApplicationDTO, LinqLayer.PortalPaymentUtility.PortalPayment>()
                .ForMember(dest => dest.Id, opt => opt.MapFrom(src => src.ID))
                .ForMember(dest => dest.InvoiceId, opt => opt.MapFrom(src => src.InvoiceID))
                .ForMember(dest => dest.Amount, opt => opt.MapFrom(src => src.PaymentAmount))
                .ForMember(dest => dest.Info, opt => opt.MapFrom(src => src.APXPaymentInfo))
                .ForMember(dest => dest.CreatedAt, opt => opt.MapFrom(src => src.AppliedDate))
                .ForMember(dest => dest.Source, opt => opt.MapFrom(src => "APX"))
                .ForMember(dest => dest.IsPortal2Payment, opt => opt.MapFrom(src => true))
                .AfterMap((src, dest) =>
                {
                    // The local invoice is looked up by the portal invoice ID, once for each
                    // object mapped.
                    var invoice = LinqLayer.PortalPaymentUtility.GetInvoiceFromPortalID(true, src.InvoiceID);

                    // If no invoice is found, UserId and Applications keep whatever values they
                    // had after member mapping.
                    if (invoice != null)
                    {
                        // The payment's owner is taken from the invoice's contact, so that contact
                        // must be loaded.
                        dest.UserId = invoice.ContactObject.TaxEntityID;

                        // This builds one application that reuses the portal record's ID and
                        // invoice ID. PaymentId is set to 0, and the amount is cast to decimal.
                        var app = new LinqLayer.PortalPaymentUtility.PaymentInvoiceResponse
                        {
                            Id = src.ID,
                            PaymentId = 0,
                            InvoiceId = src.InvoiceID,
                            Amount = (decimal)src.PaymentAmount
                        };

                        // Any existing Applications list is replaced by a list that holds only
                        // this one entry.
                        dest.Applications = new List<LinqLayer.PortalPaymentUtility.PaymentInvoiceResponse> { app };
                    }
                });

            // This map has no member rules, so every destination member is filled by AutoMapper
            // matching source members with the same names.
            CreateMap<APXPaymentInfo, CreateAPXPaymentMethodDTO>();
        }
    }
}
