/*
 * Copies contact records from the LinqLayer data model onto Exchange Web Services contact items,
 * using AutoMapper maps for three source types: Contact, AltContact and ContactDependant. Each map
 * first sets the plain fields: names, notes as the body, job title and home page. It ignores the
 * address, phone and email collections, and an AfterMap step fills those collections through their
 * enum-keyed indexers once member mapping is done. The three maps write the same destination
 * slots: the Home address, business fax, home, mobile and business phones, and the first email.
 * Only the Contact map also sets a contact picture.
 */
using System;
using AutoMapper;
using LinqLayer;
using Microsoft.Exchange.WebServices.Data;
using Contact = LinqLayer.Contact;

namespace AlroLor.Module.Mappings.Contact_Mappings
{
  public class OTToEWSMappings : Profile
  {
    /// <summary>
    /// AutoMapper reads these CreateMap calls when the profile is added to a mapper configuration,
    /// so all three maps exist once this constructor has run.
    /// </summary>
    public OTToEWSMappings()
    {
      // A null source string maps to null. Notes are wrapped in a MessageBody only when non-null,
      // so an empty Notes string still produces a body with empty text.
      CreateMap<Contact, Microsoft.Exchange.WebServices.Data.Contact>()
        .ForMember(dest => dest.GivenName, opt => opt.MapFrom(src => src.FirstName ?? null))
        .ForMember(dest => dest.Surname, opt => opt.MapFrom(src => src.LastName ?? null))
        .ForMember(dest => dest.MiddleName, opt => opt.MapFrom(src => src.ContactMiddleInitial ?? null))
        .ForMember(dest => dest.Body, opt => opt.MapFrom(src => src.Notes != null ? new MessageBody() {Text = src.Notes} : null))
        .ForMember(dest => dest.JobTitle, opt => opt.MapFrom(src => src.Title ?? null))
        .ForMember(dest => dest.BusinessHomePage, opt => opt.MapFrom(src => src.WebAddress ?? null))
        .ForMember(dest => dest.Profession, opt => opt.Ignore())
        .ForMember(dest => dest.PhysicalAddresses, opt => opt.Ignore())
        .ForMember(dest => dest.PhoneNumbers, opt => opt.Ignore())
        .ForMember(dest => dest.EmailAddresses, opt => opt.Ignore())
      .AfterMap((src, dest) =>
        {
          //•	Street – combine Line1 & Line2 with a [CR] in between
          //•	Suburb/City/Town = City
          //•	State = StateName
          //•	PostCode = ZipCode
          //•	Country/region = Country

          if (!dest.PhysicalAddresses.Contains(PhysicalAddressKey.Home))
          {
            // The Home entry is created only when it is missing. A destination that already holds
            // one keeps that entry, and the lines below overwrite its fields.
            dest.PhysicalAddresses[PhysicalAddressKey.Home] = new PhysicalAddressEntry();
          }

          // Street is null only when both lines are null or empty. Otherwise the lines are joined
          // with Environment.NewLine. For example, Line1 "1 Main St" with Line2 null gives "1 Main
          // St" followed by a trailing newline.
          dest.PhysicalAddresses[PhysicalAddressKey.Home].Street =
            string.IsNullOrEmpty(src.AddressLine1) && string.IsNullOrEmpty(src.AddressLine2)
            ? null
            : string.Format("{0}{1}{2}", src.AddressLine1, Environment.NewLine, src.AddressLine2);
          // City, state, postcode and country are copied as they are, so an empty string stays
          // empty rather than becoming null.
          dest.PhysicalAddresses[PhysicalAddressKey.Home].City = src.City ?? null;
          dest.PhysicalAddresses[PhysicalAddressKey.Home].State = src.StateName ?? null;
          dest.PhysicalAddresses[PhysicalAddressKey.Home].PostalCode = src.ZipCode ?? null;
          dest.PhysicalAddresses[PhysicalAddressKey.Home].CountryOrRegion = src.Country ?? null;

          //Note: A comma is needed after the phone number defines where to show the text after the extension
          // Field1,Field2,Field3,pause,X  where X = Extension Number
          dest.PhoneNumbers[PhoneNumberKey.BusinessFax] = string.IsNullOrEmpty(src.FaxPhone) ? null : src.FaxPhone;
          // In this map an empty phone string is turned into null, not stored as an empty number.
          dest.PhoneNumbers[PhoneNumberKey.HomePhone] = string.IsNullOrEmpty(src.HomePhone) ? null : src.HomePhone;
          dest.PhoneNumbers[PhoneNumberKey.MobilePhone] = string.IsNullOrEmpty(src.MobilePhone) ? null : src.MobilePhone;
          // Four commas separate the number from the extension. WorkPhone "555-0100" with
          // WorkExtension "12" gives "555-0100,,,,12", and with no extension it gives "555-0100".
          // A null phone with extension "12" gives ",,,,12".
          dest.PhoneNumbers[PhoneNumberKey.BusinessPhone] = string.IsNullOrEmpty(src.WorkPhone) && string.IsNullOrEmpty(src.WorkExtension) ? null : string.Format("{0}{1}", src.WorkPhone, string.IsNullOrEmpty(src.WorkExtension) ? string.Empty : string.Format(",,,,{0}", src.WorkExtension));

          // An EmailAddress object is built only for a non-empty address; otherwise the first
          // email slot is set to null.
          dest.EmailAddresses[EmailAddressKey.EmailAddress1] = string.IsNullOrEmpty(src.EmailAddress) ? null : new EmailAddress(src.EmailAddress);

          // A picture is set only when the image holds at least one byte; it is passed on as a
          // byte array.
          if (src.ContactImage != null && src.ContactImage.Length > 0)
          {
            // Any exception from SetContactPicture is discarded, so the mapped contact is still
            // returned, just without a picture.
            try
            {
              dest.SetContactPicture(src.ContactImage.ToArray());
            }
            catch (Exception)
            {
            }
          }
        });

      // Unlike the Contact map, this one sets CompanyName from MainCompanyName and leaves
      // MiddleName and BusinessHomePage unmapped. It has no picture step.
      CreateMap<AltContact, Microsoft.Exchange.WebServices.Data.Contact>()
        .ForMember(dest => dest.CompanyName, opt => opt.MapFrom(src => src.MainCompanyName ?? null))
        .ForMember(dest => dest.GivenName, opt => opt.MapFrom(src => src.FirstName ?? null))
        .ForMember(dest => dest.Surname, opt => opt.MapFrom(src => src.LastName ?? null))
        .ForMember(dest => dest.MiddleName, opt => opt.Ignore())
        .ForMember(dest => dest.Body, opt => opt.MapFrom(src => src.Notes != null ? new MessageBody() { Text = src.Notes } : null))
        .ForMember(dest => dest.JobTitle, opt => opt.MapFrom(src => src.Title ?? null))
        .ForMember(dest => dest.BusinessHomePage, opt => opt.Ignore())
        .ForMember(dest => dest.Profession, opt => opt.Ignore())
        .ForMember(dest => dest.PhysicalAddresses, opt => opt.Ignore())
        .ForMember(dest => dest.PhoneNumbers, opt => opt.Ignore())
        .ForMember(dest => dest.EmailAddresses, opt => opt.Ignore())
      .AfterMap((src, dest) =>
      {
        //•	Street – combine Line1 & Line2 with a [CR] in between
        //•	Suburb/City/Town = City
        //•	State = StateAbbr
        //•	PostCode = Zip
        //•	Country/region = Country

        if (!dest.PhysicalAddresses.Contains(PhysicalAddressKey.Home))
        {
          dest.PhysicalAddresses[PhysicalAddressKey.Home] = new PhysicalAddressEntry();
        }

        // The street rule is the same as in the Contact map: null only when both lines are empty,
        // otherwise the lines joined by a newline.
        dest.PhysicalAddresses[PhysicalAddressKey.Home].Street =
          string.IsNullOrEmpty(src.AddressLine1) && string.IsNullOrEmpty(src.AddressLine2)
            ? null
            : string.Format("{0}{1}{2}", src.AddressLine1, Environment.NewLine, src.AddressLine2);
        dest.PhysicalAddresses[PhysicalAddressKey.Home].City = src.City ?? null;
        // State comes from StateAbbr and the postcode from Zip, not from StateName and ZipCode as
        // in the Contact map.
        dest.PhysicalAddresses[PhysicalAddressKey.Home].State = src.StateAbbr ?? null;
        dest.PhysicalAddresses[PhysicalAddressKey.Home].PostalCode = src.Zip ?? null;
        dest.PhysicalAddresses[PhysicalAddressKey.Home].CountryOrRegion = src.Country ?? null;

        //Note: A comma is needed after the phone number defines where to show the text after the extension
        // Field1,Field2,Field3,pause,X  where X = Extension Number
        dest.PhoneNumbers[PhoneNumberKey.BusinessFax] = src.Fax ?? null;
        // Here only null maps to null. An empty fax, home or mobile string is stored as it is,
        // unlike in the Contact map.
        dest.PhoneNumbers[PhoneNumberKey.HomePhone] = src.HomePhone ?? null;
        dest.PhoneNumbers[PhoneNumberKey.MobilePhone] = src.Mobile ?? null;
        // The business phone uses the same four-comma format, built from WorkPhone and WorkExt.
        dest.PhoneNumbers[PhoneNumberKey.BusinessPhone] = string.IsNullOrEmpty(src.WorkPhone) && string.IsNullOrEmpty(src.WorkExt) ? null : string.Format("{0}{1}", src.WorkPhone, string.IsNullOrEmpty(src.WorkExt) ? string.Empty : string.Format(",,,,{0}", src.WorkExt));

        // As in the other maps, a null or empty address leaves the first email slot null.
        dest.EmailAddresses[EmailAddressKey.EmailAddress1] = string.IsNullOrEmpty(src.EmailAddress) ? null : new EmailAddress(src.EmailAddress);
      });

      // Dependants get CompanyName from MainCompanyName and a middle name from MiddleInitial.
      // JobTitle is ignored, so it is not set from the source.
      CreateMap<ContactDependant, Microsoft.Exchange.WebServices.Data.Contact>()
        .ForMember(dest => dest.CompanyName, opt => opt.MapFrom(src => src.MainCompanyName ?? null))
        .ForMember(dest => dest.GivenName, opt => opt.MapFrom(src => src.FirstName ?? null))
        .ForMember(dest => dest.Surname, opt => opt.MapFrom(src => src.LastName ?? null))
        .ForMember(dest => dest.MiddleName, opt => opt.MapFrom(src => src.MiddleInitial ?? null))
        .ForMember(dest => dest.Body, opt => opt.MapFrom(src => src.Notes != null ? new MessageBody() { Text = src.Notes } : null))
        .ForMember(dest => dest.JobTitle, opt => opt.Ignore())
        .ForMember(dest => dest.BusinessHomePage, opt => opt.Ignore())
        .ForMember(dest => dest.Profession, opt => opt.Ignore())
        .ForMember(dest => dest.PhysicalAddresses, opt => opt.Ignore())
        .ForMember(dest => dest.PhoneNumbers, opt => opt.Ignore())
        .ForMember(dest => dest.EmailAddresses, opt => opt.Ignore())
      .AfterMap((src, dest) =>
      {
        //•	Street – combine Line1 & Line2 with a [CR] in between
        //•	Suburb/City/Town = City
        //•	State = StateAbbr
        //•	PostCode = ZipCode
        //•	Country/region = Country

        if (!dest.PhysicalAddresses.Contains(PhysicalAddressKey.Home))
        {
          dest.PhysicalAddresses[PhysicalAddressKey.Home] = new PhysicalAddressEntry();
        }

        // Same street rule as the other maps; the fields below read StateAbbr and ZipCode.
        dest.PhysicalAddresses[PhysicalAddressKey.Home].Street =
          string.IsNullOrEmpty(src.AddressLine1) && string.IsNullOrEmpty(src.AddressLine2)
            ? null
            : string.Format("{0}{1}{2}", src.AddressLine1, Environment.NewLine, src.AddressLine2);
        dest.PhysicalAddresses[PhysicalAddressKey.Home].City = src.City ?? null;
        dest.PhysicalAddresses[PhysicalAddressKey.Home].State = src.StateAbbr ?? null;
        dest.PhysicalAddresses[PhysicalAddressKey.Home].PostalCode = src.ZipCode ?? null;
        dest.PhysicalAddresses[PhysicalAddressKey.Home].CountryOrRegion = src.Country ?? null;

        //Note: A comma is needed after the phone number defines where to show the text after the extension
        // Field1,Field2,Field3,pause,X  where X = Extension Number
        dest.PhoneNumbers[PhoneNumberKey.BusinessFax] = src.FaxNumber ?? null;
        // Fax, home and mobile values pass through unchanged, so empty strings are kept as they
        // are.
        dest.PhoneNumbers[PhoneNumberKey.HomePhone] = src.HomePhone ?? null;
        dest.PhoneNumbers[PhoneNumberKey.MobilePhone] = src.MobileNumber ?? null;
        // The business phone joins WorkPhone and WorkPhoneExt with four commas; it is null only
        // when both are empty.
        dest.PhoneNumbers[PhoneNumberKey.BusinessPhone] = string.IsNullOrEmpty(src.WorkPhone) && string.IsNullOrEmpty(src.WorkPhoneExt) ? null : string.Format("{0}{1}", src.WorkPhone, string.IsNullOrEmpty(src.WorkPhoneExt) ? string.Empty : string.Format(",,,,{0}", src.WorkPhoneExt));

        // The email comes from the Email property and is left null when that is empty.
        dest.EmailAddresses[EmailAddressKey.EmailAddress1] = string.IsNullOrEmpty(src.Email) ? null : new EmailAddress(src.Email);
      });
    }
  }
}
