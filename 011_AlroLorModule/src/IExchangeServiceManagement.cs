using System;
using System.Collections.Generic;
using Microsoft.Exchange.WebServices.Data;
using AlroLor.Module.Models;

namespace AlroLor.Module
{
    /// <summary>
    /// The service's connections to the employees' mailboxes: one entry per employee in
    /// exchangeServices, shared by the transport handler and the sync jobs.
    /// </summary>
    public interface IExchangeServiceManagement
    {
        ThreadSafeDictionary<int, EmployeeExchangeInformation> exchangeServices { get; }

        OMXUtility.OMXAuthenticationStatus CreateExchangeServiceForEmployee(EmployeeModel employee, EmployeeEWSLoginCredentials employeeCredentials);

        OMXUtility.OMXAuthenticationStatus TestEmployeeConnectionToExchange(EmployeeModel employee, EmployeeEWSLoginCredentials employeeExchangeCredentials);

        bool DisposeExchangeServiceForEmployee(int employeeID, bool removeHidden = false);

        ExchangeCredentials RefreshExchangeOAuthTokenSilently(EmployeeModel employee);

        List<Folder> GetAllDesiredFolders(ExchangeService exchangeService, OMXUtility.FolderType typeOfFoldersToObtain);

        EmployeeEWSLoginCredentials AssembleEmployeeLoginCredentials(EmployeeModel employee);

        void LoadExchangeTokenCache(Func<LinqLayer.MyCompany.MyCompanyInfo2, bool> predicate = null);

        bool IsDMSAccessible(EmployeeModel employee, ref string errorMessage);
    }
}
