// Stand-in for the Exchange Web Services managed API: items (contacts, appointments, messages), item
// views and the save/update/delete calls. An item is held as the JSON the mailbox stand-in keeps;
// times travel in UTC and read back in local time.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Newtonsoft.Json.Linq;

namespace Microsoft.Exchange.WebServices.Data
{
    public enum ConflictResolutionMode
    {
        NeverOverwrite,
        AutoResolve,
        AlwaysOverwrite,
    }

    public enum DeleteMode
    {
        HardDelete,
        SoftDelete,
        MoveToDeletedItems,
    }

    public enum SendInvitationsMode
    {
        SendToNone,
        SendOnlyToAll,
        SendToAllAndSaveCopy,
    }

    public enum SendInvitationsOrCancellationsMode
    {
        SendToNone,
        SendOnlyToAll,
        SendOnlyToChanged,
        SendToAllAndSaveCopy,
        SendToChangedAndSaveCopy,
    }

    public enum SendCancellationsMode
    {
        SendToNone,
        SendOnlyToAll,
        SendToAllAndSaveCopy,
    }

    public sealed class ItemId
    {
        public ItemId(string uniqueId)
        {
            UniqueId = uniqueId;
        }

        public string UniqueId { get; }

        public override bool Equals(object obj) => obj is ItemId other && other.UniqueId == UniqueId;

        public override int GetHashCode() => (UniqueId ?? string.Empty).GetHashCode();

        public override string ToString() => UniqueId;
    }

    public sealed class MessageBody
    {
        public MessageBody()
        {
        }

        public MessageBody(string text)
        {
            Text = text;
        }

        public string Text { get; set; }
    }

    public sealed class EmailAddress
    {
        public EmailAddress()
        {
        }

        public EmailAddress(string smtpAddress)
        {
            Address = smtpAddress;
        }

        public string Address { get; set; }

        public override string ToString() => Address;
    }

    public class Item
    {
        internal JObject Data;

        public Item(ExchangeService service) : this(service, new JObject())
        {
        }

        internal Item(ExchangeService service, JObject data)
        {
            Service = service;
            Data = data;
            if (Data["ItemClass"] == null)
            {
                Data["ItemClass"] = DefaultItemClass;
            }
        }

        internal virtual string DefaultItemClass => "IPM.Item";

        public ExchangeService Service { get; }

        public ItemId Id => Data["Id"] == null ? null : new ItemId((string)Data["Id"]);

        public FolderId ParentFolderId => Data["ParentFolderId"] == null ? null : new FolderId((string)Data["ParentFolderId"]);

        public string ItemClass => (string)Data["ItemClass"];

        public string Subject
        {
            get => (string)Data["Subject"];
            set => Data["Subject"] = value;
        }

        public MessageBody Body
        {
            get => Data["Body"]?.Type == JTokenType.String ? new MessageBody((string)Data["Body"]) : null;
            set => Data["Body"] = value?.Text;
        }

        public DateTime LastModifiedTime => GetTime("LastModifiedTime");

        public DateTime DateTimeReceived => GetTime("DateTimeReceived");

        public void SetExtendedProperty(ExtendedPropertyDefinition extendedPropertyDefinition, object value)
        {
            if (!(Data["ExtendedProperties"] is JObject properties))
            {
                Data["ExtendedProperties"] = properties = new JObject();
            }
            properties[extendedPropertyDefinition.Key] = SearchFilter.Value(value);
        }

        public bool TryGetProperty<T>(PropertyDefinitionBase propertyDefinition, out T value)
        {
            var token = propertyDefinition is ExtendedPropertyDefinition ? Data["ExtendedProperties"]?[propertyDefinition.Key] : Data[propertyDefinition.Key];
            if (token == null || token.Type == JTokenType.Null)
            {
                value = default(T);
                return false;
            }
            value = token.ToObject<T>();
            return true;
        }

        public void Save(FolderId parentFolderId)
        {
            BeforeSave();
            Data = (JObject)Service.Call("CreateItem", new JObject { ["ParentFolderId"] = parentFolderId.ToJson(), ["Item"] = Data });
            Loaded();
        }

        public virtual void Update(ConflictResolutionMode conflictResolutionMode)
        {
            BeforeSave();
            Data = (JObject)Service.Call("UpdateItem", new JObject { ["Item"] = Data });
            Loaded();
        }

        public virtual void Delete(DeleteMode deleteMode)
        {
            Service.Call("DeleteItem", new JObject { ["Id"] = Id.UniqueId, ["Mode"] = deleteMode.ToString() });
        }

        public static Item Bind(ExchangeService service, ItemId id)
        {
            if (Appointment.IsOccurrenceId(id.UniqueId))
            {
                return Appointment.Bind(service, id);
            }
            return FromJson(service, (JObject)service.Call("GetItem", new JObject { ["Id"] = id.UniqueId }));
        }

        internal static Item FromJson(ExchangeService service, JObject data)
        {
            switch ((string)data["ItemClass"])
            {
                case "IPM.Contact":
                    return new Contact(service, data);
                case "IPM.Appointment":
                    return new Appointment(service, data);
                case "IPM.Note":
                    return new EmailMessage(service, data);
                default:
                    return new Item(service, data);
            }
        }

        internal virtual void BeforeSave()
        {
        }

        internal virtual void Loaded()
        {
        }

        internal DateTime GetTime(string name)
        {
            var token = Data[name];
            return token == null || token.Type == JTokenType.Null ? DateTime.MinValue : token.ToObject<DateTime>().ToLocalTime();
        }

        internal void SetTime(string name, DateTime value)
        {
            Data[name] = value.ToUniversalTime();
        }
    }

    public sealed class ItemView
    {
        public ItemView(int pageSize)
        {
            PageSize = pageSize;
        }

        public int PageSize { get; }

        public int Offset { get; set; }

        public PropertySet PropertySet { get; set; }
    }

    public sealed class CalendarView
    {
        public CalendarView(DateTime startDate, DateTime endDate)
        {
            StartDate = startDate;
            EndDate = endDate;
        }

        public DateTime StartDate { get; }

        public DateTime EndDate { get; }
    }

    public sealed class FindItemsResults<T> : IEnumerable<T> where T : Item
    {
        internal FindItemsResults(List<T> items, bool moreAvailable)
        {
            Items = items;
            MoreAvailable = moreAvailable;
        }

        public List<T> Items { get; }

        public bool MoreAvailable { get; }

        public IEnumerator<T> GetEnumerator() => Items.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public enum PhysicalAddressKey
    {
        Business,
        Home,
        Other,
    }

    public enum PhoneNumberKey
    {
        BusinessPhone,
        BusinessFax,
        HomePhone,
        MobilePhone,
        OtherTelephone,
    }

    public enum EmailAddressKey
    {
        EmailAddress1,
        EmailAddress2,
        EmailAddress3,
    }

    public sealed class PhysicalAddressEntry
    {
        public string Street { get; set; }

        public string City { get; set; }

        public string State { get; set; }

        public string PostalCode { get; set; }

        public string CountryOrRegion { get; set; }
    }

    /// <summary>A contact's keyed entries (addresses, phone numbers, e-mail addresses).</summary>
    public class DictionaryProperty<TKey, TValue>
    {
        internal readonly Dictionary<TKey, TValue> Entries = new Dictionary<TKey, TValue>();

        public bool Contains(TKey key) => Entries.ContainsKey(key);

        public TValue this[TKey key]
        {
            get => Entries[key];
            set
            {
                if (value == null)
                {
                    Entries.Remove(key);
                }
                else
                {
                    Entries[key] = value;
                }
            }
        }
    }

    public sealed class PhysicalAddressDictionary : DictionaryProperty<PhysicalAddressKey, PhysicalAddressEntry>
    {
    }

    public sealed class PhoneNumberDictionary : DictionaryProperty<PhoneNumberKey, string>
    {
    }

    public sealed class EmailAddressDictionary : DictionaryProperty<EmailAddressKey, EmailAddress>
    {
    }

    public class Contact : Item
    {
        public Contact(ExchangeService service) : base(service)
        {
            Loaded();
        }

        internal Contact(ExchangeService service, JObject data) : base(service, data)
        {
            Loaded();
        }

        internal override string DefaultItemClass => "IPM.Contact";

        public string GivenName { get => (string)Data["GivenName"]; set => Data["GivenName"] = value; }

        public string Surname { get => (string)Data["Surname"]; set => Data["Surname"] = value; }

        public string MiddleName { get => (string)Data["MiddleName"]; set => Data["MiddleName"] = value; }

        public string CompanyName { get => (string)Data["CompanyName"]; set => Data["CompanyName"] = value; }

        public string JobTitle { get => (string)Data["JobTitle"]; set => Data["JobTitle"] = value; }

        public string BusinessHomePage { get => (string)Data["BusinessHomePage"]; set => Data["BusinessHomePage"] = value; }

        public string Profession { get => (string)Data["Profession"]; set => Data["Profession"] = value; }

        public PhysicalAddressDictionary PhysicalAddresses { get; private set; }

        public PhoneNumberDictionary PhoneNumbers { get; private set; }

        public EmailAddressDictionary EmailAddresses { get; private set; }

        public void SetContactPicture(byte[] content)
        {
            if (content == null || content.Length == 0)
            {
                throw new ServiceLocalException("The picture is empty.");
            }
            Data["ContactPicture"] = Convert.ToBase64String(content);
        }

        public static new Contact Bind(ExchangeService service, ItemId id) => (Contact)Item.Bind(service, id);

        internal override void Loaded()
        {
            PhysicalAddresses = new PhysicalAddressDictionary();
            PhoneNumbers = new PhoneNumberDictionary();
            EmailAddresses = new EmailAddressDictionary();
            foreach (var entry in (Data["PhysicalAddresses"] as JObject)?.Properties() ?? Enumerable.Empty<JProperty>())
            {
                PhysicalAddresses[(PhysicalAddressKey)Enum.Parse(typeof(PhysicalAddressKey), entry.Name)] = entry.Value.ToObject<PhysicalAddressEntry>();
            }
            foreach (var entry in (Data["PhoneNumbers"] as JObject)?.Properties() ?? Enumerable.Empty<JProperty>())
            {
                PhoneNumbers[(PhoneNumberKey)Enum.Parse(typeof(PhoneNumberKey), entry.Name)] = (string)entry.Value;
            }
            foreach (var entry in (Data["EmailAddresses"] as JObject)?.Properties() ?? Enumerable.Empty<JProperty>())
            {
                EmailAddresses[(EmailAddressKey)Enum.Parse(typeof(EmailAddressKey), entry.Name)] = new EmailAddress((string)entry.Value);
            }
        }

        internal override void BeforeSave()
        {
            Data["PhysicalAddresses"] = new JObject(PhysicalAddresses.Entries.Select(e => new JProperty(e.Key.ToString(), JObject.FromObject(e.Value))));
            Data["PhoneNumbers"] = new JObject(PhoneNumbers.Entries.Select(e => new JProperty(e.Key.ToString(), e.Value)));
            Data["EmailAddresses"] = new JObject(EmailAddresses.Entries.Select(e => new JProperty(e.Key.ToString(), e.Value.Address)));
        }
    }

    public sealed class EmailAddressCollection : List<EmailAddress>
    {
    }

    public sealed class MimeContent
    {
        internal MimeContent(byte[] content)
        {
            Content = content;
        }

        public byte[] Content { get; }
    }

    public class EmailMessage : Item
    {
        public EmailMessage(ExchangeService service) : base(service)
        {
        }

        internal EmailMessage(ExchangeService service, JObject data) : base(service, data)
        {
        }

        internal override string DefaultItemClass => "IPM.Note";

        public EmailAddress From
        {
            get => Data["From"] == null ? null : new EmailAddress((string)Data["From"]);
            set => Data["From"] = value?.Address;
        }

        public EmailAddressCollection ToRecipients
        {
            get
            {
                var list = new EmailAddressCollection();
                list.AddRange(((JArray)Data["ToRecipients"] ?? new JArray()).Select(x => new EmailAddress((string)x)));
                return list;
            }
        }

        public bool IsRead { get => (bool?)Data["IsRead"] ?? false; set => Data["IsRead"] = value; }

        /// <summary>The message as RFC 822 text: the stored MIME, or one composed from its fields.</summary>
        public MimeContent MimeContent
        {
            get
            {
                if (Data["MimeContent"] != null)
                {
                    return new MimeContent(Convert.FromBase64String((string)Data["MimeContent"]));
                }
                var text = new StringBuilder();
                text.Append("From: ").Append(From?.Address).Append("\r\n");
                text.Append("To: ").Append(string.Join(", ", ToRecipients.Select(x => x.Address))).Append("\r\n");
                text.Append("Subject: ").Append(Subject).Append("\r\n");
                text.Append("Date: ").Append(DateTimeReceived.ToUniversalTime().ToString("r")).Append("\r\n");
                text.Append("Content-Type: text/plain; charset=utf-8\r\n\r\n").Append(Body?.Text);
                return new MimeContent(Encoding.UTF8.GetBytes(text.ToString()));
            }
        }
    }
}
