// Stand-in for the D3COMSvr COM server (no COM here): a business location collects customers with
// their appointments and transactions, saves them as XML and "posts" them: nothing leaves this
// machine; each post is recorded in Posted (the business XML, its attribute "server" naming the
// target) and, unless DebugLevel is NONE, as a line in the log file at LogFileLocation.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml.Linq;

namespace D3COMSvr
{
    [ProgId("D3COMSvr.DFBusinessLocation")]
    public class DFBusinessLocation : IDFBusinessLocation
    {
        /// <summary>Every business posted (PRODUCTION or SANDBOX) in this process, oldest first.</summary>
        public static readonly List<XElement> Posted = new List<XElement>();

        private readonly List<DFCustomer> customers = new List<DFCustomer>();

        public string UserName { get; set; }
        public string License { get; set; }
        public string ManagementSystemName { get; set; }
        public string ManagementSystemVersion { get; set; }
        public DFEnums_DebugLevel DebugLevel { get; set; }
        public string LogFileLocation { get; set; }
        public string Password { get; set; }
        public bool PostToServer_KeepXML { get; set; }

        /// <summary>Starts an empty business.</summary>
        public void Init()
        {
            customers.Clear();
        }

        public bool AddCustomer(DFCustomer Customer, ref string ErrMsg)
        {
            if (Customer == null || string.IsNullOrEmpty(Customer.ID))
                return Fail("The customer has no id.", ref ErrMsg);
            if (Find(Customer.ID) != null)
                return Fail(string.Format("Customer {0} was already added.", Customer.ID), ref ErrMsg);
            customers.Add(Customer);
            return true;
        }

        public bool AddCustomerAppointment(string CustomerID, DFAppointment Appointment, ref string ErrMsg)
        {
            return Add(CustomerID, Appointment, c => c.Appointments, ref ErrMsg);
        }

        public bool AddCustomerTransaction(string CustomerID, DFTransaction Transaction, ref string ErrMsg)
        {
            return Add(CustomerID, Transaction, c => c.Transactions, ref ErrMsg);
        }

        /// <summary>Writes the business to filePath, or to DemandForce.xml in it when it names a folder
        /// (ends with a separator); an empty path means the log file's folder.</summary>
        public void SaveAsXML(string filePath = "")
        {
            if (string.IsNullOrEmpty(filePath))
                filePath = Path.GetDirectoryName(LogFileLocation ?? "") + "/";
            if (filePath.EndsWith("\\") || filePath.EndsWith("/") || Directory.Exists(filePath))
                filePath = Path.Combine(filePath.TrimEnd('\\', '/'), "DemandForce.xml");
            ToXml().Save(filePath);
        }

        public void PostToServer(DFEnums_PostToServer Option, ref string ReturnMsg)
        {
            if (Option == DFEnums_PostToServer.NO_UPLOAD)
                return;
            if (string.IsNullOrEmpty(License) || string.IsNullOrEmpty(UserName) || string.IsNullOrEmpty(Password))
            {
                Fail("Upload refused: the license key, user name and password must be set.", ref ReturnMsg);
                return;
            }
            var business = ToXml();
            business.SetAttributeValue("server", Option.ToString());
            lock (Posted)
                Posted.Add(business);
            Log(string.Format("Posted {0} customers, {1} appointments, {2} transactions to {3}.", customers.Count,
                customers.Sum(c => c.Appointments.Count), customers.Sum(c => c.Transactions.Count), Option));
        }

        private bool Add<T>(string customerID, T record, Func<DFCustomer, List<T>> list, ref string errMsg) where T : DFRecord
        {
            var customer = Find(customerID);
            if (customer == null)
                return Fail(string.Format("Customer {0} was not added.", customerID), ref errMsg);
            if (record == null || string.IsNullOrEmpty(record.ID))
                return Fail(string.Format("The {0} has no id.", typeof(T).Name.Substring(2).ToLower()), ref errMsg);
            list(customer).Add(record);
            return true;
        }

        private DFCustomer Find(string id)
        {
            return customers.FirstOrDefault(c => c.ID == id);
        }

        private bool Fail(string message, ref string errMsg)
        {
            errMsg = message;
            Log(message);
            return false;
        }

        private void Log(string message)
        {
            if (DebugLevel != DFEnums_DebugLevel.NONE && !string.IsNullOrEmpty(LogFileLocation))
                File.AppendAllText(LogFileLocation, string.Format("{0:s} {1}{2}", DateTime.Now, message, Environment.NewLine));
        }

        private XElement ToXml()
        {
            return new XElement("Business",
                new XAttribute("managementSystemName", ManagementSystemName ?? ""),
                new XAttribute("managementSystemVersion", ManagementSystemVersion ?? ""),
                customers.Select(c => c.ToXml()));
        }
    }
}
