using LinqLayer;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.AccessControl;
using System.Security.Principal;
using Common.Logging;

namespace AlneBex.DMS
{
    /// <summary>
    /// Per-company results are cached in static dictionaries for the life of the process, and each
    /// dictionary is its own lock. Only positive results stick; a false result is recomputed on the
    /// next call, so a drive or share that comes up later is picked up without a restart.
    /// </summary>
    public static class DMSCheck
    {
        const string OMXTestFileName = "OMXtemp.txt";

        /// <summary>
        /// Keyed by company ID. Each dictionary is read and written only while it is locked.
        /// </summary>
        static Dictionary<int, bool> canRead = new Dictionary<int, bool>();
        static Dictionary<int, bool> canWrite = new Dictionary<int, bool>();
        static Dictionary<int, string> driveLabel = new Dictionary<int, string>();
        static Dictionary<int, bool> isDriveMapped = new Dictionary<int, bool>();
        static Dictionary<int, bool> isDriveReady = new Dictionary<int, bool>();
        static Dictionary<int, string> rootPath = new Dictionary<int, string>();
        static Dictionary<int, bool> checkedCompany = new Dictionary<int, bool>();

        /// <summary>
        /// sees if there is read access to the omx dms directory
        /// </summary>
        /// <param name="companyID">
        /// int company id, 
        /// </param>
        /// <returns>
        /// bool true if there is read access false otherwise
        /// </returns>
        public static bool CanRead(int companyID)
        {
            // A missing entry is seeded with false so the check below always runs the first time.
            lock (canRead)
            {
                if (!canRead.ContainsKey(companyID))
                    canRead.Add(companyID, false);
                if (!canRead[companyID])
                {
                    // Throws if RootPath returns an empty or missing path, and the exception goes
                    // to the caller unchanged.
                    var acl = Directory.GetAccessControl(RootPath(companyID));
                    var rules = acl.GetAccessRules(true, true, typeof(SecurityIdentifier));
                    // Any single Allow rule that carries full Read rights sets the result to true.
                    // Deny rules are not taken into account.
                    foreach (FileSystemAccessRule rule in rules)
                        if ((rule.FileSystemRights & FileSystemRights.Read) == FileSystemRights.Read
                            && rule.AccessControlType == AccessControlType.Allow)
                            canRead[companyID] = true;
                }
                return canRead[companyID];
            }
        } // CanRead

        /// <summary>
        /// sees if there is write access to the omx dms directory
        /// </summary>
        /// <param name="companyID">
        /// int company id, 
        /// </param>
        /// <returns>
        /// bool true if there is write access false otherwise
        /// </returns>
        public static bool CanWrite(int companyID)
        {
            lock (canWrite)
            {
                if (!canWrite.ContainsKey(companyID))
                    canWrite.Add(companyID, false);
                if (!canWrite[companyID])
                {
                    // Write access is proven by creating and deleting a real file in the DMS
                    // folder rather than by reading the ACL. An existing OMXtemp.txt there is
                    // truncated and then removed.
                    try
                    {
                        File.Create(Path.Combine(RootPath(companyID), OMXTestFileName)).Close();
                        File.Delete(Path.Combine(RootPath(companyID), OMXTestFileName));
                    }
                    catch (Exception ex)
                    {
                        canWrite[companyID] = false;
                        // The failure is rethrown after being recorded. CheckDMSAccess looks for
                        // "error code 3" in the message to tell a missing mapping apart from a
                        // denied write.
                        throw ex;
                    }
                    canWrite[companyID] = true;
                }
                return canWrite[companyID];
            }
        } // CanWrite

        /// <summary>
        /// get drive label for the omx dms
        /// </summary>
        /// <param name="companyID">int company id</param>
        /// <returns>string label all caps</returns>
        public static string DriveLabel(int companyID)
        {
            lock (driveLabel)
            {
                if (!driveLabel.ContainsKey(companyID))
                    driveLabel.Add(companyID, string.Empty);
                // The empty string marks "not yet computed", so a root that resolves to empty is
                // looked up again on every call.
                if (driveLabel[companyID] == string.Empty)
                    driveLabel[companyID] = (Path.GetPathRoot(RootPath(companyID)) ?? string.Empty).ToUpper();
                return driveLabel[companyID];
            }
        } // DriveLabel

        /// <summary>
        /// checks to see if the dms base directory is connected
        /// </summary>
        /// <param name="companyID">int company id</param>
        /// <returns>bool true if it is false otherwise</returns>
        public static bool IsDriveMapped(int companyID)
        {
            lock (isDriveMapped)
            {
                if (!isDriveMapped.ContainsKey(companyID))
                    isDriveMapped.Add(companyID, false);
                if (!isDriveMapped[companyID])
                    isDriveMapped[companyID] = DriveInfo.GetDrives().Any(drive => drive.Name.ToUpper() == DriveLabel(companyID));
                return isDriveMapped[companyID];
            }
        } // IsDriveMapped

        /// <summary>
        /// checks to see if the dms base directory is ready
        /// </summary>
        /// <param name="companyID">int company id</param>
        /// <returns>
        /// bool true if the dms base directory is ready false otherwise
        /// </returns>
        public static bool IsDriveReady(int companyID)
        {
            lock (isDriveReady)
            {
                if (!isDriveReady.ContainsKey(companyID))
                    isDriveReady.Add(companyID, false);
                if (!isDriveReady[companyID])
                    isDriveReady[companyID] = DriveInfo.GetDrives()
                        .FirstOrDefault(drive => drive.Name.ToUpper() == DriveLabel(companyID))?.IsReady ?? false;
                return isDriveReady[companyID];
            }
        } // IsDriveReady

        /// <summary>
        /// grabs the root path for the dms directory if it exists
        /// </summary>
        /// <param name="companyID">int company id</param>
        /// <returns>string of full path if it exists string empty otherwise</returns>
        public static string RootPath(int companyID)
        {
            lock (rootPath)
            {
                if (!rootPath.ContainsKey(companyID))
                {
                    rootPath.Add(companyID, string.Empty);
                }

                // A null from the lookup, meaning no row or a null column, is not equal to
                // string.Empty. It is cached as null and never looked up again.
                if (rootPath[companyID] == string.Empty)
                {
                    try
                    {
                        rootPath[companyID] = Utility.DLookup("fldDocumentManageFoldersPath", "tblMyCompanyInfo",
                            $"fldCompanyID = {companyID}") as string;
                    }
                    catch
                    {
                        // A lookup failure leaves the entry empty, so the next call retries it.
                        rootPath[companyID] = string.Empty;
                    }
                }

                return rootPath[companyID];
            }
        } // RootPath

        public static bool isRootPathSet(int companyID)
        {
            // Treats null, empty and whitespace-only paths alike as not set.
            return !string.IsNullOrWhiteSpace(RootPath(companyID));
        }

        /// <summary>
        /// checks to see if the dms read and writes to the directory are valid
        /// </summary>
        /// <returns>bool true if the dms directory is valid false otherwise</returns>
        public static bool CheckDMSAccess(int companyID, ILog _logger, ref string errorMessage)
        {
            // The whole check runs under one lock, so concurrent callers for any company wait
            // here. The check runs in this order: path set, then write access. Read, mapped and
            // ready are not checked.
            lock (checkedCompany)
            {
                if (!checkedCompany.ContainsKey(companyID))
                {
                    checkedCompany.Add(companyID, false);
                }

                // Once a company passes, later calls return true without touching the disk. A
                // failure is never cached, so it is retried on every call.
                if (!checkedCompany[companyID])
                {
                    // The account name is only used in the error text. If it cannot be read, the
                    // messages show it as blank.
                    string serviceAccount = string.Empty;
                    try
                    { //try and get he service account for later error logging
                        serviceAccount = WindowsIdentity.GetCurrent().Name;
                        _logger.Trace($"[DMS] Service account is: {serviceAccount}");
                    }
                    catch (Exception ex)
                    {    //unable to get the service account...log exception
                        _logger.Error("[DMS] Failed to get service account.", ex);
                    }

                    try
                    {    //make sure the DMS path was set....
                        var pathSet = isRootPathSet(companyID);
                        _logger.Trace($"[DMS] Value of RootPathSet is: {pathSet}");
                        if (!pathSet)
                        {
                            errorMessage = $"The DMS path is not set." +
                                $"{Environment.NewLine}Please make sure the DMS is configured for the company with ID = {companyID}" +
                                $"{Environment.NewLine}or the email sync will not run.";
                            return false;
                        }
                    }
                    catch (Exception ex)
                    {
                        _logger.Error("[DMS] Failed to check if the DMS path is set.", ex);
                        errorMessage = $"Failed to check if the DMS path is set." +
                            $"{Environment.NewLine}Please make sure the DMS is configured for the company with ID = {companyID}" +
                            $"{Environment.NewLine}or the email sync will not run.";
                        return false;
                    }

                    try //check to see if we have write acess to the DMS
                    {   //pre-3.0.2 an exception with the phrase "Method failed with unexpected error code 3" 
                        //indicates XC/OTX does not have the dms drive properly mapped
                        var canWrite = DMSCheck.CanWrite(companyID);
                        _logger.Trace($"[DMS] Value of CanWrite is: {canWrite}");
                        if (!canWrite)
                        {
                            errorMessage = $"OTX does not have write access." +
                                $"{Environment.NewLine}Please ensure the service account, {serviceAccount}, has write access to the DMS path" +
                                $"{Environment.NewLine}or the email sync will not run.";
                            return false;
                        }
                    }
                    catch (Exception ex)
                    {
                        _logger.Error("[DMS] Failed to check DMS write access.", ex);
                        errorMessage = $"Failed to check if OTX has write access to the DMS." +
                            $"{Environment.NewLine}";

                        if (ex.Message.Contains("Method failed with unexpected error code 3"))
                        { //we failed to check access  and got an unexpected mapping error
                            errorMessage += $"OTX was unable to find the location of the DMS." +
                                $"{Environment.NewLine}Please ensure that the service account, {serviceAccount}, has the DMS path properly mapped" +
                                $"{Environment.NewLine}or the email sync will not run.";
                        }
                        else
                        { //we failed to check access  but still another DMS mapping error
                            errorMessage += $"Please ensure the service account, {serviceAccount}, has write access to the DMS path" +
                                $"{Environment.NewLine}or the email sync will not run.";
                        }
                        return false;
                    }

                    // This is reached only when every check above has passed. The errorMessage
                    // argument is left untouched on success.
                    checkedCompany[companyID] = true;
                }

                return checkedCompany[companyID];
            }
        }  // CheckDMSAccess


    } // DMSCheck
}
