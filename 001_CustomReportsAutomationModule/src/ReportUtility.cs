/*
 * Static helpers for report output: a version banner, plus lookups of the customer identifier and
 * the main office ID through Utility.DLookup.
 */
using System;
using LinqLayer;
using System.Reflection;
using AlneBex.Client.Utilities;

namespace CustomReportsAutomation.Module
{
    public class ReportUtility
    {
        public const string newLine = "\r\n";

        public static readonly string REPORT_VERSION_STRING = string.Format("{0}{1}Printed with {2}", Assembly.GetExecutingAssembly().GetName().Version.ToString(),
                                                                                  newLine,
                                                                                  "PelriNor Exchange Service" +
                                                                                  Char.ConvertFromUtf32(0x2122));

        public static DateTime nullDate = Utility.NullDate;

        public static String GetCustomerIdentifier()
        {
            return Utility.DLookup("prodCode", "tblMyCompanyInfo2", "fldCompanyID = 0").ToString();
        }

        public static int GetMainCompanyOfficeID()
        {
            // The unboxing cast needs the looked-up value to be a boxed int; any other type throws
            // InvalidCastException.
            return (int)Utility.DLookup("fldCompanyID", "tblMyCompanyInfo", "");
        }
    }
}
