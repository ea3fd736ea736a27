/*
 * Starts and stops the Portal 2 module as part of the host's module lifecycle. The constructor
 * stores the injected logger, job scheduler and services. Initialize looks up the API endpoint in
 * the registry and falls back to a fixed URL on any exception. It then builds a Manager from the
 * services and that endpoint, and creates a Portal2Program that it starts with the scheduler.
 * Uninitialize stops that program through the same scheduler and then clears the program,
 * scheduler and logger.
 */
using Common.Logging;
using AlneBex.Client.Initialization;
using Portal2.Module.Jobs;
using Portal2.Services;
using ServiceRegistryHelper;
using System;
using System.Linq;

namespace Portal2.Module.Ioc
{
    /// <summary>
    /// Portal2 Startup class
    /// </summary>
    public class Portal2StartUpModule : OTXModuleInitializer
    {
        /// <summary>
        /// Created by Initialize and cleared by Uninitialize, so null means the program has not
        /// been started or has been stopped.
        /// </summary>
        private Portal2Program _portal2Program;
        private ILog _logger = null;
        private IPortal2JobScheduler _portal2JobScheduler = null;
        private IFirmService firmService = null;
        private ITaxEntityService taxEntityService = null;
        private ITaxEntityUserService taxEntityUserService = null;
        private IUserService userService = null;
        private IDocumentCategoryService documentCategoryService = null;
        private IDocumentService documentService = null;
        private IBillingService billingService = null;
        private IAPXPaymentMethodService apxPaymentMethodService = null;
        private IQuestionnaireService questionnaireService = null;
        private IRestClientService restClientService = null;

        /// <summary>
        /// Constructor that takes in all Portal Interfaces
        /// </summary>
        public Portal2StartUpModule(ILoggerFactoryAdapter loggerFactory,
            IPortal2JobScheduler portal2JobScheduler,
            IFirmService firmService,
            ITaxEntityService taxEntityService,
            ITaxEntityUserService taxEntityUserService,
            IUserService userService,
            IDocumentCategoryService documentCategoryService,
            IDocumentService documentService,
            IBillingService billingService,
            IAPXPaymentMethodService apxPaymentMethodService,
            IQuestionnaireService questionnaireService,
            IRestClientService restClientService)
        {
            // The logger is named after the runtime type, so a subclass logs under its own name.
            _logger = loggerFactory.GetLogger(GetType());
            _portal2JobScheduler = portal2JobScheduler;
            this.firmService = firmService;
            this.taxEntityService = taxEntityService;
            this.taxEntityUserService = taxEntityUserService;
            this.userService = userService;
            this.documentCategoryService = documentCategoryService;
            this.documentService = documentService;
            this.billingService = billingService;
            this.apxPaymentMethodService = apxPaymentMethodService;
            this.questionnaireService = questionnaireService;
            this.restClientService = restClientService;
        }

        /// <summary>
        /// Start up Code
        /// </summary>
        public override void Initialize()
        {
            _logger.Debug("[Portal 2 Module] ***************************************Starting Portal 2 Module.***************************************");

            string portal2Endpoint = string.Empty;
            try
            {
                // Takes the first company registry folder in sorted order; if there are none,
                // FirstOrDefault yields null, which is passed on unchanged.
                string registryLocation = ServiceRegistryHelper.RegistryHelper.CompanyRegistryFolders().OrderBy(x => x).FirstOrDefault();

                var registryValue = ServiceRegistryHelper.RegistryHelper.GetPortal2EndPoint(registryLocation);
                // A registry value "x" becomes "x/api"; a null value formats as empty and gives
                // just "/api".
                portal2Endpoint = string.Format("{0}/api", registryValue);
            }
            catch (Exception ex)
            {
                // Any exception from the lookup or the formatting, not only a missing entry, leads
                // to the built-in default endpoint.
                _logger.Debug("[Portal 2 Module] Failed to get Portal2Endpoint, using default URL.", ex);
                portal2Endpoint = "https://api.clientsite.example/api";
            }

            _logger.Trace("[Portal 2 Module] Initializing Portal 2 Manager.");

            // Receives every injected service plus the endpoint resolved above, so it has to come
            // after the registry lookup.
            Manager manager = new Manager(firmService, taxEntityService, taxEntityUserService, userService, documentCategoryService, documentService, billingService, apxPaymentMethodService, questionnaireService, restClientService, portal2Endpoint);


            _logger.Trace("[Portal 2 Module] Creating Portal 2 Module.");
            _portal2Program = new Portal2Program();
            // The scheduler passed here is the same instance that Uninitialize later hands to
            // Stop.
            _portal2Program.Start(_portal2JobScheduler, _logger);

            _logger.Trace("[Portal 2 Module] Portal 2 Module has started.");
        }


        /// <summary>
        /// Stopping Portal 2 Module
        /// </summary>
        public override void Uninitialize()
        {
            _logger.Trace("[Portal 2 Module] Stopping Portal 2 Module.");

            // Stop is skipped if Initialize never created the program, but the fields below are
            // still cleared.
            if (_portal2JobScheduler != null && _portal2Program != null)
                _portal2Program.Stop(_portal2JobScheduler);

            _portal2Program = null;
            _portal2JobScheduler = null;


            _logger.Debug("[Portal 2 Module] Portal 2 Module has stopped.");
            // Cleared only after the final log call, because every message above depends on it.
            _logger = null;
        }
    }
}
