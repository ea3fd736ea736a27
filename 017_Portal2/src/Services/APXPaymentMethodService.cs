using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using AutoMapper;
using Common.Logging;
using LinqLayer;
using static LinqLayer.PortalPaymentUtility;
using Newtonsoft.Json;
using PortalServiceModel.ViewModels;
using RestSharp;

namespace Portal2.Services
{
    /// <summary>
    /// Sends, lists and deletes card payment methods under the apxpaymentmethod route; failures are
    /// logged at Debug level and reported through return values, never thrown.
    /// </summary>
    public class APXPaymentMethodService : IAPXPaymentMethodService
    {
        #region Member Variables

        private readonly ILog logger = null;
        private readonly IMapper mapper;
        private readonly IRestClientService restClientService;
        private const string apxURLPrefix = "/apxpaymentmethod";

        #endregion

        #region Constructors

        /// <summary>
        /// The tax entity service parameter is accepted but not kept by this class.
        /// </summary>
        public APXPaymentMethodService(ILoggerFactoryAdapter loggerFactory, IMapper mapper, IRestClientService restClientService, ITaxEntityService taxEntityService)
        {
            this.logger = loggerFactory.GetLogger(GetType().Name);
            this.mapper = mapper;
            this.restClientService = restClientService;
        }

        #endregion

        #region Service Methods        

        /// <summary>
        /// Creates an APX payment method in Portal and returns its Portal ID.
        /// </summary>
        /// <param name="taxEntityID">The tax entity where the record will reside.</param>
        /// <param name="cardInfo">The card info to use in the APX card creation in Portal.</param>
        /// <returns></returns>
        public int CreateAPXPaymentMethod(int taxEntityID, APXPaymentInfo cardInfo)
        {
            try
            {
                // Create DTO object from the object used to send encrypted card info to Portal.
                CreateAPXPaymentMethodDTO viewModel = this.mapper.Map<CreateAPXPaymentMethodDTO>(cardInfo);
                // TaxEntityID is set after mapping so the caller's value overrides whatever the
                // mapping produced.
                viewModel.TaxEntityID = taxEntityID;

                // Send request to API endpoint to create payment method in Portal.
                IRestResponse createResponse = this.restClientService.SendRequestWithAPIAuthorization(
                                                    $"{apxURLPrefix}/createapxpaymentmethod",
                                                    Method.POST,
                                                    viewModel
                                                );

                // Validate response. Throw exception if fails.
                if (createResponse.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"CreateAPXPaymentMethod request failed with status {createResponse.StatusCode}: {createResponse.StatusDescription}");

                // Gather Portal payment method ID from HTTP response.
                APXPaymentMethodDTO paymentMethod = JsonConvert.DeserializeObject<APXPaymentMethodDTO>(createResponse.Content);

                // Return the ID from Portal.
                return paymentMethod.ID;
            }
            catch (Exception ex)
            {
                // Any failure, including a non-OK status or unparsable body, returns 0, so callers
                // must treat 0 as "not created" rather than as an ID.
                logger.Debug($"Failed to create payment method with ID = {cardInfo.ID}.", ex);
                return 0;
            }
        }

        /// <summary>
        /// Returns true when the method was deleted or was already gone.
        /// </summary>
        public bool DeleteAPXPaymentMethod(int portal2ID)
        {
            try
            {
                // Create DTO object from the object used to delete APX payment method from Portal.
                DeleteAPXPaymentMethodsDTO viewModel = new DeleteAPXPaymentMethodsDTO
                                                        {
                                                            PaymentMethodID = portal2ID
                                                        };

                // Send request to API endpoint to delete payment method in Portal.
                IRestResponse deleteResponse = this.restClientService.SendRequestWithAPIAuthorization(
                                                    $"{apxURLPrefix}/deleteapxpaymentmethod",
                                                    Method.DELETE,
                                                    viewModel
                                                );

                // Validate response. Throw exception if fails.
                if (deleteResponse.StatusCode != HttpStatusCode.OK &&
                    deleteResponse.StatusCode != HttpStatusCode.NoContent &&
                    deleteResponse.StatusCode != HttpStatusCode.NotFound) // If APX info is already deleted, skip it!
                    throw new Exception($"DeleteAPXPaymentMethod request failed with status {deleteResponse.StatusCode}: {deleteResponse.StatusDescription}");

                // Record was deleted.
                return true;
            }
            catch (Exception ex)
            {
                // False means the portal returned some status other than 200, 204 or 404, or the
                // request itself threw.
                logger.Debug($"Failed to delete APX Payment Method with ID = {portal2ID}", ex);
                return false;
            }
        }

        /// <summary>
        /// Returns null on any failure, unlike the billing fetches that return an empty list;
        /// callers must check for null.
        /// </summary>
        public List<APXPaymentMethodDTO> GetAllAPXPaymentMethods()
        {
            try
            {
                IRestResponse getAllPaymentApplicationsResponse = this.restClientService.SendRequestWithAPIAuthorization(
                                                                        $"{apxURLPrefix}/GetAllAPXPaymentMethods",
                                                                        Method.GET,
                                                                        null
                                                                    );

                if (getAllPaymentApplicationsResponse.StatusCode != HttpStatusCode.OK)
                    throw new Exception($"GetAllAPXPaymentMethods request failed with status {getAllPaymentApplicationsResponse.StatusCode}: {getAllPaymentApplicationsResponse.StatusDescription}");

                IEnumerable<APXPaymentMethodDTO> paymentApplicationDTOs = JsonConvert.DeserializeObject<IEnumerable<APXPaymentMethodDTO>>(getAllPaymentApplicationsResponse.Content);

                return paymentApplicationDTOs.ToList();
            }
            catch (Exception ex)
            {
                logger.Debug("Failed to get all APX Payment Methods", ex);
                return null;
            }
        }
        #endregion
    }
}
