using static LinqLayer.MyCompany;
using static LinqLayer.Utility;
using Common.Logging;
using Microsoft.Exchange.WebServices.Autodiscover;
using Microsoft.Exchange.WebServices.Data;
using Microsoft.IdentityModel.Clients.ActiveDirectory;
using AlroLor.Module.Exchange_Web_Service;
using AlroLor.Module.Models;
using AlroLor.Module.Services;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using static AlroLor.Module.OMXUtility;

namespace AlroLor.Module
{
    public class ExchangeServiceManagement : IExchangeServiceManagement
    {
        #region Class Variables and Constructor

        private readonly ILog _logger;

        private readonly IMyCompany2Service _myCompany2Service;

        private readonly IDocumentService _documentService;

        public ThreadSafeDictionary<int, EmployeeExchangeInformation> exchangeServices
        {
            get { return _exchangeServices; }
        }

        private readonly IEWSTraceListener _ewsTraceListener;

        private ThreadSafeDictionary<int, EmployeeExchangeInformation> _exchangeServices = new ThreadSafeDictionary<int, EmployeeExchangeInformation>();
        private ThreadSafeDictionary<int, TokenCache> _exchangeTokenCaches = new ThreadSafeDictionary<int, TokenCache>();
        public ExchangeServiceManagement(ILoggerFactoryAdapter loggerFactory, IMyCompany2Service myCompany2Service, IDocumentService documentService, IEWSTraceListener ewsTraceListener)
        {
            _logger = loggerFactory.GetLogger(GetType());
            _myCompany2Service = myCompany2Service;
            _documentService = documentService;
            _ewsTraceListener = ewsTraceListener;

            LoadExchangeTokenCache();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Obtains the Exchange ServerVersion of a given Exchange Server and creates a new Exchange service for the given employee if the given information is correct and the service isn't already present.
        /// </summary>
        public OMXAuthenticationStatus CreateExchangeServiceForEmployee(EmployeeModel employee, EmployeeEWSLoginCredentials employeeCredentials)
        {
            int employeeID = employeeCredentials.ExchangeEmployeeID;

            //Add the employee info to the collection if necessary
            if (!exchangeServices.IsInCollection(employeeID)) exchangeServices.AddToCollection(employeeID, new EmployeeExchangeInformation());

            // Resets the last error, so the stored exception always belongs to this attempt.
            exchangeServices[employeeID].EmployeeExcahngeException = null;

            //Test the employee's connection to Exchange
            _logger.Trace("[OMX] [Exchange Service Management] Checking connection to Exchange.");
            OMXAuthenticationStatus authStatus = TestEmployeeConnectionToExchange(employee, employeeCredentials);

            //If the connection fails (possibly because the connection info was cached at a time when the credentials were wrong but have since changed), try again with the AutoDiscover enabled.
            //It may fail still because the user may not have access to the specified Exchange URL.
            if (authStatus == OMXAuthenticationStatus.Failed)
            {
                _logger.Trace("[Exchange Service Management] Failed connecting to Exchange. Trying again with forced AutoDiscovery.");

                //Stop using the cached Exchange URL if the connection fails.
                employeeCredentials.ExchangeServerURL = String.Empty;
                authStatus = TestEmployeeConnectionToExchange(employee, employeeCredentials);
            }

            exchangeServices[employeeID].EmployeeExchangeAuthenticationStatus = authStatus;

            //Only create the service if the connection test was successful.
            if (authStatus == OMXAuthenticationStatus.Success)
            {
                _logger.Trace("[OMX] [Exchange Service Management] Connection Successful. Checking if Exchange service is already created.");
                //Only go through the rest of this code if the Exchange service isn't already present.
                if (exchangeServices[employeeID].EmployeeExchangeService != null)
                {
					_logger.Trace("[OMX] [Exchange Service Management] Exchange service already created. Updating exchange credentials if necessary.");
                    //If the Exchange service is present, the Exchange user credentials and the Exchange URL may have been updated/changed.
                    exchangeServices[employeeID].EmployeeExchangeService.Credentials = employeeCredentials.ExchangeCredentials;
                    exchangeServices[employeeID].EmployeeExchangeService.Url = new Uri(exchangeServices[employeeID].EmployeeExchangeServerURL);

                    return authStatus;
                }
                    
				_logger.Trace("[OMX] [Exchange Service Management] Exchange service not created. Creating Exchange service now.");

                //Inspect server to obtain version
                int MajorVersion = 0;
                int MinorVersion = 0;

                _logger.Trace("[Exchange Service Management] Getting server verison.");
                // If GetServerVersion fails, it logs and leaves both values at 0. The mapping
                // below then falls back to Exchange2007_SP1, so creating the service still
                // continues.
                GetServerVersion(employeeCredentials.ExchangeCredentials, exchangeServices[employeeID].EmployeeExchangeServerURL, ref MajorVersion, ref MinorVersion);

                // A few mappings: 14.1 becomes Exchange2010_SP1, 15.0 becomes Exchange2013, 15.2
                // becomes Exchange2013_SP1, and 8.0 or an unreadable 0.0 fall through to
                // Exchange2007_SP1.
                ExchangeVersion ServerVersion = MapExchangeVersionToEWSVersion(MajorVersion, MinorVersion);

                exchangeServices[employeeID].EmployeeExchangeVersion = ServerVersion;

                //Create service object
                ExchangeService service = new ExchangeService(ServerVersion);

                //Restore saved user variables to service object
                _ewsTraceListener.SetTracer(service);
                service.Credentials = employeeCredentials.ExchangeCredentials;
                // Uses the URL that the connection test just stored, which has already been
                // discovered or corrected. It does not use the raw value from the credentials.
                service.Url = new Uri(exchangeServices[employeeID].EmployeeExchangeServerURL);

                //Save the service to this employee's ExchangeInformation
                exchangeServices[employeeID].EmployeeExchangeService = service;

				_logger.Trace("[OMX] [Exchange Service Management] Exchange service created.");
            }
            else
            {
				_logger.Trace("[OMX] [Exchange Service Management] Connection Unsuccessful. Reporting back any errors. Removing previous Exchange service if present.");
                //Null the URL when connection fails. There may be a case where the URL was correct but the failure is due to the credentials being wrong, and IIS gets locked from being overloaded from the connection attempts being made too quickly.
                employee.ExchangeServerURL = null;
            }

            return authStatus;
        }

        /// <summary>
        /// Checks the user's domain and uses AutoDiscover if neccessary in order to connect to Exchange and test the connection for the given employee.
        /// </summary>
        public OMXAuthenticationStatus TestEmployeeConnectionToExchange(EmployeeModel employee, EmployeeEWSLoginCredentials employeeExchangeCredentials)
        {
            int employeeID = employeeExchangeCredentials.ExchangeEmployeeID;

            //Add the employee info to the collection if necessary
            if (!exchangeServices.IsInCollection(employeeID)) exchangeServices.AddToCollection(employeeID, new EmployeeExchangeInformation());             

            // This default is returned only if none of the branches below change it. TestEWSURL
            // returns Success or throws.
            OMXAuthenticationStatus authStatus = OMXAuthenticationStatus.Wrong_Exchange_Credentials;

            string exchangeServerURL = employeeExchangeCredentials.ExchangeServerURL;

            //If the user is using OAuth, ensure that the OAuth token is refreshed after it expires
            if (employeeExchangeCredentials.ExchangeCredentials is OAuthCredentials && IsOAuthTokenExpired(employee.ExchangeUserOAuthExpirationDate))
            {
                _logger.Trace("[OMX] [Exchange Service Management] Refreshing OAuth token.");
                // Reloads only this company's token cache from the database before the silent
                // refresh, so a cache saved since start-up is picked up.
                LoadExchangeTokenCache(x => x.CompanyID == employee.CompanyID);
                try
                {
                    employeeExchangeCredentials.ExchangeCredentials = RefreshExchangeOAuthTokenSilently(employee);
                }
                catch (Exception ex)
                {
                    _logger.Debug("[Exchange Service Management] Failed to refresh OAuth token.", ex);
                    authStatus = OMXAuthenticationStatus.Failed_Refresh_Of_OAuth;
                    exchangeServices[employeeID].EmployeeExcahngeException = ex;

                    return authStatus;
                }
            }

            //Accept only valid SSL certificates
            ServicePointManager.ServerCertificateValidationCallback = (obj, certificate, chain, sslPolicyErrors) => sslPolicyErrors == SslPolicyErrors.None;

            //If the user has no exchange sever URL they will need AutoDiscover to figure out what the URL is and test it
            if (string.IsNullOrWhiteSpace(exchangeServerURL))
            {
                try
                {
                    _logger.Trace("[OMX] [Exchange Service Management] Auto Discovering EWS URL.");
                    exchangeServerURL = GetAutoDiscoverURI(employeeExchangeCredentials.ExchangeCredentials, employeeExchangeCredentials.ExchangeUserEmail).ToString();
                }
                catch (Exception ex)
                {
                    _logger.Debug("[OMX] [Exchange Service Management] Failed to AutoDiscover Exchange URL. Exception should be logged.", ex);
                    authStatus = OMXAuthenticationStatus.Failed_At_AutoDiscovery;
                    exchangeServices[employeeID].EmployeeExcahngeException = ex;

                    return authStatus;
                }
            }
            else
            {
				_logger.Trace("[OMX] [Exchange Service Management] EWS URL was supplied. Correcting if necessary.");
                exchangeServerURL = AdjustExchangeServerUrl(exchangeServerURL);
            }

            //Save the new URL to the employee to reflect the new value
            employee.ExchangeServerURL = exchangeServerURL;

            //Save the URL to this employee's ExchangeInformation
            exchangeServices[employeeID].EmployeeExchangeServerURL = exchangeServerURL;

            //Test the URL and fail out if it doesn't work
			_logger.Trace("[OMX] [Exchange Service Management] Testing EWS URL.");
            try
            {
                authStatus = TestEWSURL(employeeExchangeCredentials.ExchangeCredentials, exchangeServices[employeeID].EmployeeExchangeServerURL);
            }
            catch (Exception ex)
            {
                    _logger.Debug("[OMX] [Exchange Service Management] Failed to test Exchange URL. If user is using OAuth, will retry connection test after OAuth refresh.", ex);

                //For OAuth users, try refreshing the token and test the URL again.
                if (employeeExchangeCredentials.ExchangeCredentials is OAuthCredentials)
                {
                    _logger.Trace("[OMX] [Exchange Service Management] User is using OAuth, trying connection again.");
					// The retry reuses the URL stored above and refreshes the token at most once.
					// A second failure is reported as Failed, not retried again.
					authStatus = TryTestEmployeeConnectioToExchangeAgainWithOAuthRefresh(employee, employeeExchangeCredentials);
                    return authStatus;
                }
                else
                {
                    _logger.Trace("[OMX] [Exchange Service Management] User is not using OAuth. Will not retry connection test. Either the credentials are incorrect or expired or the URL is wrong. Exception should be logged.");
                    authStatus = OMXAuthenticationStatus.Failed;
                    exchangeServices[employeeID].EmployeeExcahngeException = ex;
                    return authStatus;
                }
            }

            return authStatus;
        }
					
		/// <summary>
		/// Refreshes the OAuth token once and retests the already stored URL. Any exception is
		/// turned into a status, and the exception is recorded on the employee info.
		/// </summary>
		private OMXAuthenticationStatus TryTestEmployeeConnectioToExchangeAgainWithOAuthRefresh(EmployeeModel employee, EmployeeEWSLoginCredentials employeeExchangeCredentials)
		{
			int employeeID = employeeExchangeCredentials.ExchangeEmployeeID;
            OMXAuthenticationStatus authStatus = OMXAuthenticationStatus.Wrong_Exchange_Credentials;

            _logger.Trace("[OMX] [Exchange Service Management] Refreshing OAuth token.");
			try
			{
				employeeExchangeCredentials.ExchangeCredentials = RefreshExchangeOAuthTokenSilently(employee);
			}
			catch (Exception ex)
			{
                _logger.Debug("[Exchange Service Management] Failed to refresh OAuth token.", ex);
				authStatus = OMXAuthenticationStatus.Failed_Refresh_Of_OAuth;
                exchangeServices[employeeID].EmployeeExcahngeException = ex;
				return authStatus;
			}

			//Test the URL again
			_logger.Trace("[OMX] [Exchange Service Management] Testing EWS URL again.");
			try
			{
				authStatus = TestEWSURL(employeeExchangeCredentials.ExchangeCredentials, exchangeServices[employeeID].EmployeeExchangeServerURL);
			}
			catch (Exception ex)
			{
                _logger.Debug("[OMX] [Exchange Service Management] Failed to test Exchange URL. Either the credentials are incorrect or expired or the URL is wrong. Exception should be logged.", ex);
                authStatus = OMXAuthenticationStatus.Failed;
                exchangeServices[employeeID].EmployeeExcahngeException = ex;
                return authStatus;
			}

            return authStatus;
		}

        /// <summary>
        /// Clears all variables in memory pertaining to the employee's Exchange connection
        /// </summary>
        /// <remarks>There is no need to Dispose of the service.</remarks>
        public bool DisposeExchangeServiceForEmployee(int employeeID, bool removeHidden = false)
        {
            bool success = false;
            try
            {
                //Remove the object from memory completely when removing hidden employee.
                if (removeHidden)
                {
                    _logger.Trace("[Exchange Service Management] Removing hidden employee.");

                    exchangeServices.RemoveFromCollection(employeeID);
                }
                else
                {
                    if (exchangeServices.IsInCollection(employeeID))
                    {
                        _logger.Trace($"[Exchange Service Management] Disposing of Exchange service + info for employee with ID = {employeeID}.");
                        //Clear the stored connection info
                        exchangeServices[employeeID].EmployeeExchangeServerURL = null;
                        exchangeServices[employeeID].EmployeeExchangeService = null;
                        // Resets to the same version that version mapping falls back to.
                        exchangeServices[employeeID].EmployeeExchangeVersion = ExchangeVersion.Exchange2007_SP1;
                    }
                }

                success = true;
            }
            catch (Exception ex)
            {
                _logger.Debug("[OMX] [Exchange Service Management] Failed to remove employee's Exchange service. Unexpected Exception Thrown.", ex);
            }

            return success;
        }

        /// <summary>
        /// AutoDiscovers the EWS URI for the given email address
        /// </summary>
        private Uri GetAutoDiscoverURI(ExchangeCredentials exchangeCrendtials, string exchangeUserEmail)
        {
            //Don't do anything if the email address is null
            if (string.IsNullOrWhiteSpace(exchangeUserEmail))
            {
                throw new Exception("Email address is null. Cannot AutoDiscover without an email address.");
            }
            else
            {
                _logger.Trace("[Exchange Service Management] AutoDiscovering EWS URI.");
            }

            ExchangeService autoService = new ExchangeService();

            //Use Tracer to Trace requests
            _ewsTraceListener.SetTracer(autoService);

            autoService.Credentials = exchangeCrendtials;
            try
            {
                autoService.AutodiscoverUrl(exchangeUserEmail, ValidateRedirectionCallback);

                //If the Autodiscover failed still, throw an exception
                if (string.IsNullOrWhiteSpace(autoService.Url.ToString()))
                {
                    throw new Exception("[OMX] [Exchange Service Management] AutoDiscovered URL is null.");
                }
                else
                {
                    return autoService.Url;
                }
            }
            //AutoDiscover can fail if the exchange is busy. Try again after some time
            catch (ServerBusyException ex)
            {
				_logger.Debug($"[OMX] [Exchange Service Management] Failed to AutoDiscover Exchange URL because Exchange is busy. Will retry after {ex.BackOffMilliseconds} ms. Server Busy Exception Thrown.", ex);
                // Waits for the back-off the server asked for, then tries exactly once more. A
                // second busy response is rethrown.
                System.Threading.Thread.Sleep(ex.BackOffMilliseconds);

                try
                {
                    autoService.AutodiscoverUrl(exchangeUserEmail, ValidateRedirectionCallback);
                }
                //If again it fails back off
                catch (ServerBusyException exx)
                {
					_logger.Debug("[OMX] [Exchange Service Management] Failed to AutoDiscover Exchange URL again because Exchange is busy. Backing off. Server Busy Exception Thrown.", exx);
                    throw exx;
                }


                //If it works the second time return the URL
                if (!string.IsNullOrWhiteSpace(autoService.Url.ToString()))
                {
                    return autoService.Url;
                }
                //if it's null still then log the error and throw the original exception
                else
                {
                    _logger.Debug("[Exchange Service Management] Failed to AutoDiscover again. Logging exception", ex);
                    // Throws the first ServerBusyException, not a new one.
                    throw ex;
                }
            }
            //Catch any unknown exception
            catch (Exception ex)
            {
				_logger.Debug("[OMX] [Exchange Service Management] Failed to AutoDiscover Exchange URL. Unknown Exception Thrown in GetAutoDiscoverURI.", ex);
                throw ex;
            }

        }

        /// <summary>
        /// Callback for AutoDiscover to try to handle redirection
        /// </summary>
        bool ValidateRedirectionCallback(string url)
        {
            //Accept only redirections to HTTPS endpoints
            Uri redirectionUri;
            return Uri.TryCreate(url, UriKind.Absolute, out redirectionUri)
                && redirectionUri.Scheme == Uri.UriSchemeHttps;
        }

        /// <summary>
        /// Tests the EWS URL by trying to access to the user's inbox folder
        /// </summary>
        /// <exception cref="Exception">Thrown when the EWS URL is not correct</exception>
        private OMXAuthenticationStatus TestEWSURL(ExchangeCredentials exchangeCredentials, string exchangeServerURL)
        {
			_logger.Trace("[Exchange Service Management] Testing EWS URL by trying to get the user's inbox folder.");
            try
            {
                OMXAuthenticationStatus authStatus;
                ExchangeService service = new ExchangeService(ExchangeVersion.Exchange2007_SP1);

                //Use Tracer to Trace requests
                _ewsTraceListener.SetTracer(service);

                service.Credentials = exchangeCredentials;
                service.Url = new Uri(exchangeServerURL);

                //Attempt to access the inbox folder
                if (ReliableWellKnownFolderBind(service, WellKnownFolderName.Inbox) != null)
                {
                    authStatus = OMXAuthenticationStatus.Success;
                }
                else
                {
                    throw new Exception("[OMX] [Exchange Service Management] Failed to test EWS URL. Exception should be logged.");
                }

                return authStatus;
            }
            catch (Exception ex)
            {
                _logger.Debug("[OMX] [Exchange Service Management] Failed to test Exchange URL. Unknown Exception Thrown in TestEWSURL.", ex);
                throw;
            }
        }

        private Folder ReliableWellKnownFolderBind(ExchangeService service, WellKnownFolderName id)
        {
            //This method should retry the Folder.Bind method until the value is not null. The hope is that if the user does exist, but either the EWS service account is locked, or the server is overloaded, EWS will fail our code the first time, but then succeed later
            return RetryHelper.RunAction<Folder>(() => Folder.Bind(service, id), _logger, 3);
        }

        /// <summary>
        /// Gets the Exchange server version of the given Exchange server
        /// </summary>
        private void GetServerVersion(ExchangeCredentials exchangeCredentials, string exchangeServerURL, ref int MajorVersion, ref int MinorVersion)
        {
			_logger.Trace("[Exchange Service Management] Getting the employee's Exchange server verison.");

            try
            {
                ExchangeService Service = new ExchangeService(ExchangeVersion.Exchange2007_SP1, TimeZoneInfo.Local);
                //Use Tracer to Trace requests
                _ewsTraceListener.SetTracer(Service);

                Service.Credentials = exchangeCredentials;
                Service.Url = new Uri(exchangeServerURL);

                // A second Inbox bind, without retries. The version is read from the response
                // headers of this call.
                Microsoft.Exchange.WebServices.Data.Folder inboxFolder = Microsoft.Exchange.WebServices.Data.Folder.Bind(Service, WellKnownFolderName.Inbox);

                if (inboxFolder != null)
                {
                    MajorVersion = inboxFolder.Service.ServerInfo.MajorVersion;
                    MinorVersion = inboxFolder.Service.ServerInfo.MinorVersion;
                }
            }
            catch (Exception ex)
            {
                _logger.Debug("[OMX] [Exchange Service Management] Failed to obtain Exchange Server Version. Unknown Exception Thrown in GetServerVersion.", ex);
            }
        }

        private ExchangeVersion MapExchangeVersionToEWSVersion(int majorVersion, int minorVersion)
        {
            //Check Exchange 2007 SP1
            if (majorVersion == 8 && minorVersion >= 1)
            {
				_logger.Trace("[Exchange Service Management] Exchange verison is being mapped to Exchange2007_SP1.");
                return ExchangeVersion.Exchange2007_SP1;
            }

            //Check Exchange 2010
            if (majorVersion == 14 && minorVersion == 0)
            {
				_logger.Trace("[Exchange Service Management] Exchange verison is being mapped to Exchange2010.");
                return ExchangeVersion.Exchange2010;
            }

            //Check Exchange 2010 SP1
            if (majorVersion == 14 && minorVersion == 1)
            {
				_logger.Trace("[Exchange Service Management] Exchange verison is being mapped to Exchange2010_SP1.");
                return ExchangeVersion.Exchange2010_SP1;
            }

            //Check Exchange 2010_SP2
            if (majorVersion == 14 && minorVersion >= 2)
            {
				_logger.Trace("[Exchange Service Management] Exchange verison is being mapped to Exchange2010_SP2.");
                return ExchangeVersion.Exchange2010_SP2;
            }

            //Check Exchange 2013
            if (majorVersion == 15 && minorVersion == 0)
            {
				_logger.Trace("[Exchange Service Management] Exchange verison is being mapped to Exchange2013+.");
                return ExchangeVersion.Exchange2013;
            }

            //Check Exchange 2013_SP1 (or higher, but default to SP1 when not precisely known)
            if (majorVersion >= 15)
            {
				_logger.Trace("[Exchange Service Management] Exchange verison is being mapped to Exchange2013_SP1.");
                return ExchangeVersion.Exchange2013_SP1;
            }

			_logger.Trace("[Exchange Service Management] Exchange verison is being mapped to Exchange2007_SP1.");
            return ExchangeVersion.Exchange2007_SP1;
        }

        /// <summary>
        /// Handles checking if the URL has all the necessary parts to connect to the EWS
        /// </summary>
        private string AdjustExchangeServerUrl(string exchangeServerURL)
        {
            //Check other cases before we continue with the rest of the code. Avoid doing extra work
            if (exchangeServerURL.ToUpper().StartsWith("HTTPS://") && exchangeServerURL.ToUpper().EndsWith("EXCHANGE.ASMX"))
            {
				_logger.Trace("[Exchange Service Management] No need to adjust EWS URL.");
                return exchangeServerURL;
            }

			_logger.Trace("[Exchange Service Management] Adjusting EWS URL.");

            //Add https if it isn't already there
            if (!exchangeServerURL.ToUpper().StartsWith("HTTPS://"))
            {
				_logger.Trace("[Exchange Service Management] Adding HTTPS to the URL.");

                if (exchangeServerURL.ToUpper().StartsWith("HTTP://"))
                {
                    // Upper-casing the whole string before the replace means the returned URL is
                    // upper case throughout. Only the first "HTTP" needs to change, and it is
                    // always at the start here.
                    exchangeServerURL = exchangeServerURL.ToUpper().Replace("HTTP", "HTTPS");
                }
                else
                {
                    exchangeServerURL = "HTTPS://" + exchangeServerURL;
                }
            }

            //Add EXCHANGE.ASMX
            if (!exchangeServerURL.ToUpper().EndsWith("EXCHANGE.ASMX"))
            {
				_logger.Trace("[Exchange Service Management] Adding EXCHANGE.ASMX to the end of the URL.");

                if (exchangeServerURL.ToUpper().EndsWith("OWA"))
                {
                    exchangeServerURL = exchangeServerURL.ToUpper().Substring(0, exchangeServerURL.Length - 3) + "EWS/EXCHANGE.ASMX";
                }
                else
                {
                    exchangeServerURL = exchangeServerURL.EndsWith("/") ? exchangeServerURL + "EWS/EXCHANGE.ASMX" : exchangeServerURL + "/EWS/EXCHANGE.ASMX";
                }
            }

			_logger.Trace("[Exchange Service Management] Returning adjusted EWS URL.");
            return exchangeServerURL;
        }

        /// <summary>
        /// Refreshes the employee's exchange OAuth token and returns it
        /// </summary>
        public ExchangeCredentials RefreshExchangeOAuthTokenSilently(EmployeeModel employee)
        {
			_logger.Trace("[Exchange Service Management] Refreshing OAuth token silently.");
            try
            {
                // Indexing by CompanyID assumes LoadExchangeTokenCache has added an entry for this
                // company.
                AuthenticationContext OAuthAuthContext = new AuthenticationContext(OMXUtility.authority, _exchangeTokenCaches[employee.CompanyID]);
                UserIdentifier user = new UserIdentifier(employee.ExchangeUserUniqueID, UserIdentifierType.UniqueId);

                Task<AuthenticationResult> authResult = OAuthAuthContext.AcquireTokenSilentAsync(OMXUtility.resource, OMXUtility.clientID, user);
                // Blocks the calling thread until ADAL answers. A failure comes out as an
                // AggregateException wrapping the ADAL error.
                authResult.Wait();
                employee.ExchangeUserOAuthToken = authResult.Result.AccessToken;
                employee.ExchangeUserOAuthExpirationDate = authResult.Result.ExpiresOn.UtcDateTime;
                employee.ExchangeUserUniqueID = authResult.Result.UserInfo.UniqueId;

                OAuthCredentials credentials = new OAuthCredentials(authResult.Result.AccessToken);

                //Save the cached exchange token to the database. We can refresh the exchange user's token if we can get to it any time we want.
                _exchangeTokenCaches[employee.CompanyID] = OAuthAuthContext.TokenCache;
                var myCompany2 = _myCompany2Service.GetMyCompany2Record(x => x.CompanyID == employee.CompanyID);
                myCompany2.ExchangeTokenCache = OAuthAuthContext.TokenCache.Serialize();
                _myCompany2Service.UpdateMyCompany2Record(myCompany2);
				_logger.Trace($"[OMX] [Exchange Service Management] OAuth token obtained. The token will expire at {employee.ExchangeUserOAuthExpirationDate} UTC.");

                return credentials;
            }
            catch (Exception ex)
            {
                _logger.Debug("[OMX] [Exchange Service Management] Failed to refresh OAuth token. Unknown Exception Thrown in RefreshExchangeOAuthTokenSilently.", ex);
                throw;
            }
        }

        /// <summary>
        /// Finds all folders of a given type in the given employee's exchange mailbox.
        /// </summary>
        public List<Folder> GetAllDesiredFolders(ExchangeService exchangeService, FolderType typeOfFoldersToObtain)
        {
            //This will search the user's whole mailbox for the chosen type of folder. 
            bool more = true;
            //These should be hardcoded settings and not changable by the VSA
            Int32 viewSize = 1000;
            Int32 offset = 0;

            List<Folder> listOfFolders = new List<Folder>();

            //Define searching properties
            FindFoldersResults fResults;
            // MAPI property 0x10F4 is used as a boolean. Filtering on false keeps only folders
            // where it is false.
            ExtendedPropertyDefinition PidTagAttributeHiddenPropDef =
                new ExtendedPropertyDefinition(0x10F4, MapiPropertyType.Boolean);

            FolderView fView = new FolderView(viewSize, offset, OffsetBasePoint.Beginning);

            //Get Search Properties
            fView.PropertySet = new PropertySet(BasePropertySet.IdOnly);
            fView.PropertySet.Add(PidTagAttributeHiddenPropDef);
            fView.PropertySet.Add(FolderSchema.ParentFolderId);
            fView.PropertySet.Add(FolderSchema.DisplayName);
            fView.PropertySet.Add(FolderSchema.FolderClass);
            fView.PropertySet.Add(FolderSchema.TotalCount);

            // A deep traversal returns nested folders too, so the parent-ID filters below only see
            // direct children.
            fView.Traversal = FolderTraversal.Deep;

            //Get data sync issues folder
            _logger.Trace("[Exchange Service Management] Trying to get sync issues folder.");
            // If binding fails, this stays empty. The filters then match only folders whose IDs
            // are empty strings.
            string syncIssuesFolderID = string.Empty;
            try
            {
                syncIssuesFolderID = Folder.Bind(exchangeService, WellKnownFolderName.SyncIssues).Id.UniqueId;
            }
            catch (Exception ex)
            {
                _logger.Debug("[Exchange Service Management] Failed to obtain sync issues folder...", ex);
            }

            //Get deleted items folder
            _logger.Trace("[Exchange Service Management] Trying to get deleted items folder.");
            string deletedItemsFolderID = string.Empty;
            try
            {
                deletedItemsFolderID = Folder.Bind(exchangeService, WellKnownFolderName.DeletedItems).Id.UniqueId;
            }
            catch (Exception ex)
            {
                _logger.Debug("[Exchange Service Management] Failed to obtain deleted items folder...", ex);
            }

            //Get all the desired folders from Exchange
            _logger.Trace("[Exchange Service Management] Getting all Exchange folders.");
            try
            {
                while (more)
                {
                    //Specify where to search for folders and search terms
                    SearchFilter.SearchFilterCollection searchFilterCollection = null;
                    SearchFilter searchFilterNotHiddenFolders = new SearchFilter.IsEqualTo(PidTagAttributeHiddenPropDef, false);
                    // A FolderType without a case leaves the filter null, and FindFolders is then
                    // called without a search filter.
                    switch (typeOfFoldersToObtain)
                    {
                        case FolderType.Calendar:
                            searchFilterCollection = new SearchFilter.SearchFilterCollection(LogicalOperator.And,
                                searchFilterNotHiddenFolders,
                                new SearchFilter.IsEqualTo(FolderSchema.FolderClass, "IPF.Appointment"));
                            break;
                        case FolderType.Contacts:
                            searchFilterCollection = new SearchFilter.SearchFilterCollection(LogicalOperator.And,
                                searchFilterNotHiddenFolders,
                                new SearchFilter.IsEqualTo(FolderSchema.FolderClass, "IPF.Contact"));
                            break;
                        case FolderType.Mail:
                            searchFilterCollection = new SearchFilter.SearchFilterCollection(LogicalOperator.And,
                                searchFilterNotHiddenFolders,
                                new SearchFilter.IsEqualTo(FolderSchema.FolderClass, "IPF.Note"));
                            break;
                        case FolderType.Tasks:
                            searchFilterCollection = new SearchFilter.SearchFilterCollection(LogicalOperator.And,
                                searchFilterNotHiddenFolders,
                                new SearchFilter.IsEqualTo(FolderSchema.FolderClass, "IPF.Task"));
                            break;
                    }

                    fResults = exchangeService.FindFolders(WellKnownFolderName.MsgFolderRoot, searchFilterCollection, fView);

                    listOfFolders.AddRange(fResults.Folders);

                    more = fResults.MoreAvailable;

                    if (more)
                        fView.Offset += viewSize;
                }

                //Remove the sync issues folder and its subfolders from the list of Mail folders
                if (typeOfFoldersToObtain == FolderType.Mail)
                {
                    _logger.Trace("[Exchange Service Management] Removing all folders that are not mail folders.");
                    // Only the sync issues folder and its direct children are removed. Deeper
                    // descendants stay in the list.
                    listOfFolders.RemoveAll(folder => folder.Id.UniqueId == syncIssuesFolderID || folder.ParentFolderId.UniqueId == syncIssuesFolderID);
                }

                //Remove all subfolders of deleted items folder from the list of folders
                _logger.Trace("[Exchange Service Management] Removing deleted folders.");
                // Only direct children of Deleted Items are removed. Deeper subfolders are kept.
                listOfFolders.RemoveAll(folder => folder.ParentFolderId.UniqueId == deletedItemsFolderID);
            }
            catch (Exception ex)
            {
                // Errors are swallowed, so the caller gets whatever pages were collected, possibly
                // an empty list.
                _logger.Debug("[Exchange Service Management] Unknown exception thrown in GetAllDesiredFolders.", ex);
            }

            //Return built list
            _logger.Trace("[Exchange Service Management] Returning requested folders.");
            return listOfFolders;
        }

        /// <summary>
        /// Assembles the exchange credentials for a given employee
        /// </summary>
        public EmployeeEWSLoginCredentials AssembleEmployeeLoginCredentials(EmployeeModel employee)
        {
			_logger.Trace("[Exchange Service Management] Assembling Exchange credentials.");

            EmployeeEWSLoginCredentials employeeCredentials = new EmployeeEWSLoginCredentials();
            employeeCredentials.ExchangeEmployeeID = employee.EmployeeID;

            // A URL already found for this employee in memory takes priority over the one stored
            // on the employee model.
            string exchangeServerURL = exchangeServices.IsInCollection(employee.EmployeeID) ? exchangeServices[employee.EmployeeID].EmployeeExchangeServerURL : string.Empty;
            employeeCredentials.ExchangeServerURL = string.IsNullOrWhiteSpace(exchangeServerURL) ? employee.ExchangeServerURL : exchangeServerURL;

            //Get raw information
            string exchangeUserLogin = employee.ExchangeUserLogin;
            ExchangeCredentials exchangeCredentials = null;

            //Check if the user is an OAuth user
            if (!string.IsNullOrWhiteSpace(employee.ExchangeUserOAuthToken))
            {
				_logger.Trace("[OMX] [Exchange Service Management] Employee is an OAuth user.");

                //If the login has a domain and the email is specified
                if (exchangeUserLogin.Contains("\\") && exchangeUserLogin.Contains("@"))
                {
                    //Obtain email
                    string userEmail = exchangeUserLogin.Substring(exchangeUserLogin.IndexOf("\\") + 1);

                    //Save email
                    employeeCredentials.ExchangeUserEmail = userEmail;
                }
                //If the login doesn't have a domain but the email is specified
                else if (!exchangeUserLogin.Contains("\\") && exchangeUserLogin.Contains("@"))
                {
                    employeeCredentials.ExchangeUserEmail = exchangeUserLogin;
                }

                //Create OAuth credentials
                exchangeCredentials = new OAuthCredentials(employee.ExchangeUserOAuthToken);
            }
            //If the user is a not an OAuth user
            else
            {
                //If the login has a domain
                if (exchangeUserLogin.Contains("\\"))
                {
					_logger.Trace("[OMX] [Exchange Service Management] Employee is a domain user.");

                    //Obtain domain and username
                    string userDomain = exchangeUserLogin.Substring(0, exchangeUserLogin.IndexOf("\\"));
                    string userName = exchangeUserLogin.Substring(exchangeUserLogin.IndexOf("\\") + 1);

                    //If the username is actually an email, save it to the credentials
                    if (userName.Contains("@"))
                    {
                        employeeCredentials.ExchangeUserEmail = userName;
                    }

                    exchangeCredentials = new WebCredentials(userName, employee.ExchangeUserPassword, userDomain);
                }
                //If the login has no domain, but has an email address
                else if (exchangeUserLogin.Contains("@"))
                {
					_logger.Trace("[OMX] [Exchange Service Management] Employee is an email user.");
                    employeeCredentials.ExchangeUserEmail = exchangeUserLogin;
                    exchangeCredentials = new WebCredentials(exchangeUserLogin, employee.ExchangeUserPassword);
                }
            }

            employeeCredentials.ExchangeCredentials = exchangeCredentials;

            return employeeCredentials;
        }

        /// <summary>
        /// Gets all the companies' Exchange token caches
        /// </summary>
        public void LoadExchangeTokenCache(Func<LinqLayer.MyCompany.MyCompanyInfo2, bool> predicate = null)
        {
			_logger.Trace("[Exchange Service Management] Getting saved Exchange token cache if present.");

            //Get all records from my_company_2
            var myCompany2s = _myCompany2Service.GetMyCompany2Records(predicate);

            //For each record, get the exchange token cache and deserialize it if it's present
            foreach (var myCompany2 in myCompany2s)
            {
                // Each company gets a fresh cache. A saved cache is loaded into it only when the
                // stored value is non-empty.
                _exchangeTokenCaches.AddToCollection(myCompany2.CompanyID, new TokenCache());

                if (myCompany2.ExchangeTokenCache.Length > 0)
                {
                    _exchangeTokenCaches[myCompany2.CompanyID].Deserialize(myCompany2.ExchangeTokenCache);
                }
            }
        }

        /// <summary>
        /// Checks whether the employee's company can reach DMS
        /// </summary>
        public bool IsDMSAccessible(EmployeeModel employee, ref string errorMessage)
        {
			_logger.Trace("[Exchange Service Management] Checking DMS access.");
            return AlneBex.DMS.DMSCheck.CheckDMSAccess(employee.CompanyID, _logger, ref errorMessage);
        }
        #endregion
    }
}
