// Stand-in for the D3COMSvr COM server (no COM here): the records a business location is given.
// Each record keeps the id set by Create and the value of every property that was set, and writes
// them as one XML element (a property "HomePhone" becomes the attribute "homePhone").
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Xml.Linq;

namespace D3COMSvr
{
    public abstract class DFRecord
    {
        private readonly List<KeyValuePair<string, object>> values = new List<KeyValuePair<string, object>>();

        public string ID { get; private set; }

        /// <summary>Sets the record's id; an empty id is refused.</summary>
        public bool Create(string ID)
        {
            if (string.IsNullOrEmpty(ID))
                return false;
            this.ID = ID;
            return true;
        }

        protected T Get<T>([CallerMemberName] string name = null)
        {
            var entry = values.FirstOrDefault(v => v.Key == name);
            return entry.Key == null ? default(T) : (T)entry.Value;
        }

        protected void Set(object value, [CallerMemberName] string name = null)
        {
            values.RemoveAll(v => v.Key == name);
            values.Add(new KeyValuePair<string, object>(name, value));
        }

        internal virtual XElement ToXml()
        {
            var element = new XElement(GetType().Name.Substring(2), new XAttribute("id", ID));
            foreach (var v in values.Where(v => v.Value != null))
                element.Add(new XAttribute(char.ToLowerInvariant(v.Key[0]) + v.Key.Substring(1).TrimEnd('_'), v.Value));
            return element;
        }
    }

    [ProgId("D3COMSvr.DFCustomer")]
    public class DFCustomer : DFRecord, IDFCustomer
    {
        internal readonly List<DFAppointment> Appointments = new List<DFAppointment>();
        internal readonly List<DFTransaction> Transactions = new List<DFTransaction>();

        public string LastName { get { return Get<string>(); } set { Set(value); } }
        public string FirstName { get { return Get<string>(); } set { Set(value); } }
        public DateTime FirstVisit { get { return Get<DateTime>(); } set { Set(value); } }
        public DateTime LastVisit { get { return Get<DateTime>(); } set { Set(value); } }
        public string Type_ { get { return Get<string>(); } set { Set(value); } }
        public string Entity { get { return Get<string>(); } set { Set(value); } }
        public string Salutation { get { return Get<string>(); } set { Set(value); } }
        public DateTime Birthday { get { return Get<DateTime>(); } set { Set(value); } }
        public sbyte BirthdayMonth { get { return Get<sbyte>(); } set { Set(value); } }
        public sbyte BirthdayDay { get { return Get<sbyte>(); } set { Set(value); } }
        public string Address1 { get { return Get<string>(); } set { Set(value); } }
        public string Address2 { get { return Get<string>(); } set { Set(value); } }
        public string City { get { return Get<string>(); } set { Set(value); } }
        public string State { get { return Get<string>(); } set { Set(value); } }
        public string Zip { get { return Get<string>(); } set { Set(value); } }
        public string Email { get { return Get<string>(); } set { Set(value); } }
        public string Website { get { return Get<string>(); } set { Set(value); } }
        public string HomePhone { get { return Get<string>(); } set { Set(value); } }
        public string WorkPhone { get { return Get<string>(); } set { Set(value); } }
        public string CellPhone { get { return Get<string>(); } set { Set(value); } }
        public string Pager { get { return Get<string>(); } set { Set(value); } }

        internal override XElement ToXml()
        {
            var element = base.ToXml();
            element.Add(Appointments.Select(a => a.ToXml()), Transactions.Select(t => t.ToXml()));
            return element;
        }
    }

    public interface IDFAppointment
    {
        bool Create(string ID);
        string Code { get; set; }
        bool Confirmed { get; set; }
        string Provider { get; set; }
        string ProviderName { get; set; }
        DateTime ComfirmDate { get; set; }
        DateTime Date { get; set; }
        string Description { get; set; }
        int Duration { get; set; }
        string Facility { get; set; }
    }

    [ProgId("D3COMSvr.DFAppointment")]
    public class DFAppointment : DFRecord, IDFAppointment
    {
        public string Code { get { return Get<string>(); } set { Set(value); } }
        public bool Confirmed { get { return Get<bool>(); } set { Set(value); } }
        public string Provider { get { return Get<string>(); } set { Set(value); } }
        public string ProviderName { get { return Get<string>(); } set { Set(value); } }
        public DateTime ComfirmDate { get { return Get<DateTime>(); } set { Set(value); } }
        public DateTime Date { get { return Get<DateTime>(); } set { Set(value); } }
        public string Description { get { return Get<string>(); } set { Set(value); } }
        public int Duration { get { return Get<int>(); } set { Set(value); } }
        public string Facility { get { return Get<string>(); } set { Set(value); } }
    }

    public interface IDFTransaction
    {
        bool Create(string ID);
        string Category { get; set; }
        string SubCategory { get; set; }
        decimal Charge { get; set; }
        int Type_ { get; set; }
        string Provider { get; set; }
        string ProviderName { get; set; }
        DateTime Date { get; set; }
        string Description { get; set; }
        string Code { get; set; }
        string AppointmentId { get; set; }
    }

    [ProgId("D3COMSvr.DFTransaction")]
    public class DFTransaction : DFRecord, IDFTransaction
    {
        public string Category { get { return Get<string>(); } set { Set(value); } }
        public string SubCategory { get { return Get<string>(); } set { Set(value); } }
        public decimal Charge { get { return Get<decimal>(); } set { Set(value); } }
        public int Type_ { get { return Get<int>(); } set { Set(value); } }
        public string Provider { get { return Get<string>(); } set { Set(value); } }
        public string ProviderName { get { return Get<string>(); } set { Set(value); } }
        public DateTime Date { get { return Get<DateTime>(); } set { Set(value); } }
        public string Description { get { return Get<string>(); } set { Set(value); } }
        public string Code { get { return Get<string>(); } set { Set(value); } }
        public string AppointmentId { get { return Get<string>(); } set { Set(value); } }
    }
}
