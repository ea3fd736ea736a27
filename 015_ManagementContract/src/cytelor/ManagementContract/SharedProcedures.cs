/*
 * Grants HTTP URL reservations on port 9011 for the TempURI and ManagementService paths to
 * LocalSystem, local Administrators and the current user. It writes netsh commands to a batch
 * file, runs that file elevated, and then deletes it. Fill is the string.Format shorthand used to
 * build both the commands and the SDDL.
 */
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Security.Principal;

namespace cytelor.ManagementContract
{
    public static class SharedProcedures
    {
        /// <summary>
        /// Static and unsynchronized; it is set before any work, so a failed or canceled attempt is
        /// not retried within the process.
        /// </summary>
        static bool alreadyAttempted = false;
        public static void AddCurrentUserToACLList()
        {
            // only attempt once
            if (alreadyAttempted) return;
            alreadyAttempted = true;
            string DeleteBase = "netsh http delete urlacl url=http://+:9011/{0}";
            string AddBase = "netsh http add urlacl url=http://+:9011/{0} D:{1}";
            // An SDDL access-allowed entry giving generic-all rights to the SID put in {0}.
            string SDDLBase = "(A;;GA;;;{0})";
            NTAccount userAccount = new NTAccount(System.Environment.UserName);
            List<SecurityIdentifier> ids = new List<SecurityIdentifier>();
            SecurityIdentifier LocalSystemSID = new SecurityIdentifier("S-1-5-18");
            SecurityIdentifier LocalAdministratorsSID = new SecurityIdentifier("S-1-5-32-544");
            // Translate runs outside the try, so an exception from it reaches the caller with the
            // flag already set.
            SecurityIdentifier UserSID = (SecurityIdentifier)userAccount.Translate(typeof(SecurityIdentifier));
            ids.Add(LocalSystemSID);
            ids.Add(LocalAdministratorsSID);
            if (!UserSID.IsEqualDomainSid(LocalSystemSID))
                ids.Add(UserSID);
            // With two SIDs this gives "(A;;GA;;;S-1-5-18)(A;;GA;;;S-1-5-32-544)", which AddBase
            // prefixes with "D:" to form a DACL.
            string CoreSDDL = string.Join("", ids.Select(x => SDDLBase.Fill(x.Value)));
            string tempfile = "AddHTTPACL.bat";
            using (FileStream fs = new FileStream(tempfile, FileMode.Create))
            {
                using (StreamWriter sw = new StreamWriter(fs))
                {
                    // The deletes run first so each add starts with no existing reservation for
                    // its path.
                    sw.WriteLine(DeleteBase.Fill("TempURI"));
                    sw.WriteLine(DeleteBase.Fill("ManagementService"));
                    sw.WriteLine(AddBase.Fill("TempURI", CoreSDDL));
                    sw.WriteLine(AddBase.Fill("ManagementService", CoreSDDL));
                }
            }
            ProcessStartInfo info = new ProcessStartInfo(tempfile);
            info.CreateNoWindow = true;
            // The runas verb requests elevation; declining the prompt makes Process.Start throw,
            // which the catch swallows.
            info.Verb = "runas";
            try
            {
                using (Process p = Process.Start(info))
                    p.WaitForExit();
            }
            catch (System.Exception)
            {
                // apparently the user canceled the rebind anyway, so just ignore it.
            }
            finally
            {
                // The batch file sits in the working directory under a fixed name and is removed
                // whether or not it ran.
                File.Delete(tempfile);
            }
        }

        /// <summary>
        /// helper method to perform string.Format in a non-wordy fashion
        /// </summary>
        /// <param name="s">string to call string.Format on</param>
        /// <param name="args">arguments</param>
        /// <returns>result of string.Format</returns>
        public static string Fill(this string s, params string[] args)
        {
            // A placeholder index beyond the args given makes string.Format throw FormatException.
            return string.Format(s, args);
        }
    }
}
