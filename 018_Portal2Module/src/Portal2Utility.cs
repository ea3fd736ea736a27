/*
 * Reads the account number and whether a Portal 2 API key is set, logs both, and then calls
 * Manager.Instance.IsPortal2Enabled. Any exception is caught and logged at debug level, so
 * Portal2Program still goes on to start the jobs. nullDate exposes LinqLayer.Utility.NullDate,
 * which the PayNow job uses as its first next-run time.
 */
using System;
using Common.Logging;

namespace Portal2.Module
{
    public static class Portal2Utility
    {
        public static void InitializePortal2(ILog logger)
        {
            try
            {
                long acctNumber;
                acctNumber = System.Convert.ToInt64(LinqLayer.ScalarConnection.DLookup("prodCode", "tblMyCompanyInfo2", "fldCompanyID = " + "0"));
                string portal2APIKey = LinqLayer.MyCompany.get_Cache(0).MyCompany2.Portal2APIKey;
                logger.Trace(string.Format("Account number is: {0} and portal 2 api Key is set: {1}", acctNumber, !string.IsNullOrEmpty(portal2APIKey)));
                Manager.Instance.IsPortal2Enabled();
            }
            catch (Exception exception)
            {
                logger.Debug("Failed to Initialize Portal 2.", exception);
            }
        }

        public static System.DateTime nullDate = LinqLayer.Utility.NullDate;
    }
}
