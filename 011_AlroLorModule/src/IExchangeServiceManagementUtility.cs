/*
 * Declares Exchange Web Services helpers for finding and testing server URLs, reading the server
 * version and mapping it to an EWS version, binding folders, building and refreshing employee
 * credentials, caching tokens, and small date and directory helpers.
 */
using LinqLayer;
using Microsoft.Exchange.WebServices.Data;
using System;
using System.Collections.Generic;
using System.IO;
using System.Security.Cryptography.X509Certificates;

namespace AlroLor.Module
{
    public interface IExchangeServiceManagementUtility
    {
        PropertySet defaultPropertySet { get; }
        char[] InvalidOTFileChars { get; }       

        Uri GetAutoDiscoverURI(ExchangeCredentials exchangeCrendtials, string exchangeUserEmail);

        int TestEWSURL(ExchangeCredentials exchangeCredentials, string exchangeServerURL);

        Folder ReliableWellKnownFolderBind(ExchangeService service, WellKnownFolderName id);
       
        /// <summary>
        /// The version comes back through the two ref parameters. C# requires ref arguments to be
        /// assigned, so callers must set both ints before the call.
        /// </summary>
        void GetServerVersion(ExchangeCredentials exchangeCredentials, string exchangeServerURL, ref int MajorVersion, ref int MinorVersion);
       
        ExchangeVersion MapExchangeVersionToEWSVersion(int majorVersion, int minorVersion);

        string AdjustExchangeServerUrl(string exchangeServerURL);

        ExchangeCredentials RefreshExchangeOAuthTokenSilently(Employee employee);

        List<Folder> GetAllDesiredFolders(ExchangeService exchangeService, OMXUtility.FolderType typeOfFoldersToObtain);

        EmployeeEWSLoginCredentials AssembleEmployeeLoginCredentials(Employee employee);

        bool IsOAuthTokenExpired(DateTime oAuthExpiredDate);

        /// <summary>
        /// Because of params, callers may pass company IDs as separate arguments, as an array, or
        /// none at all.
        /// </summary>
        void LoadExchangeTokenCache(params int[] companyIDs);
   
        Dictionary<string, string> GenerateEWSPaths(List<Folder> foldersList);

        bool IsDate1Greater(DateTime date1, DateTime date2);

        bool IsDate1Equal(DateTime date1, DateTime date2);

        bool IsTime1Greater(DateTime time1, DateTime time2);

        DirectoryInfo CreateDirectory(string path);
    }
}
