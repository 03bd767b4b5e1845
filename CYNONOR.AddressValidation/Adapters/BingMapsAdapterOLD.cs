/*
 * Geocodes US and Canadian addresses through a SOAP geocode service, as the AddressFind step of a
 * CachingAddressProcessor. AddressFind maps the input address into a request, and AutoRetryGeocode
 * sends it with a configured number of attempts and delay and then closes the channel. The first
 * result is judged by IsResultGood. A good result fills the cleansed address, splits the postal
 * code and has GetLatLong pick the most precise location using AssignLatLongOrder, IsLatLongBetter
 * and GetLatLongSource. Match code, confidence and entity type are recorded for any non-empty
 * result list. Service failures surface as ApplicationException rather than as an invalid result.
 */
using System;
using System.Collections.Generic;
using System.ServiceModel.Channels;
using System.ServiceModel;
using BMGeoService = CYNONOR.AddressValidation.BingMapsGeocodeService;
using CYNONOR.AddressValidation.Logging;

namespace CYNONOR.AddressValidation.Adapters
{
    /// <summary>
    /// Geocodes through a SOAP service, asking for one result and setting a high minimum
    /// confidence.
    /// </summary>
    internal class BingMapsAdapterOLD : CachingAddressProcessor
    {
        #region Private Methods

        /// <summary>
        /// Binding and endpoint come from BingMapsBindingHelper, with the endpoint found under the
        /// setting name "BingMapsServiceUrl"; AutoRetryGeocode builds a fresh client this way on
        /// each call.
        /// </summary>
        private BMGeoService.IGeocodeService CreateBingGeocodeClient()
        {
            BingMapsBindingHelper bingHelper = new BingMapsBindingHelper();
            CustomBinding binding = bingHelper.GetCustomBinding();
            EndpointAddress endPoint = bingHelper.GetEndPoint("BingMapsServiceUrl");

            return new BMGeoService.GeocodeServiceClient(binding, endPoint);
        }

        protected override Base.AddressProcessResult AddressFind(Base.IAddress Address, Base.ResultType AddressResultType)
        {
            // The result stays invalid, with a null Address, unless the first result passes
            // IsResultGood.
            Base.AddressProcessResult addressResult = new Base.AddressProcessResult() { IsValid = false, ResultProvider = Base.ResultProvider.BingMaps, ResultType = AddressResultType };

            //call Bing geocode service
            BMGeoService.Address bingAddress = new BMGeoService.Address()
            {
                AddressLine = Address.StreetAddress,
                Locality = Address.City,
                AdminDistrict = Address.StateProvince,
                PostalCode = Address.PostalCode,
                CountryRegion = Address.CountryCode
            };

            // The filter array is typed as the base filter class, so the High minimum confidence
            // is set after construction through a cast on element 0.
            BMGeoService.GeocodeOptions options = new BMGeoService.GeocodeOptions
            {
                Filters = new BMGeoService.FilterBase[] { new BMGeoService.ConfidenceFilter() },
                Count = 1
            };
            ((BMGeoService.ConfidenceFilter)options.Filters[0]).MinimumConfidence = BMGeoService.Confidence.High;

            // The key is read from configuration on every call and sent as the credentials'
            // ApplicationId.
            string key = Base.AddressValidationConfig.GetSetting("BingMapsKey");

            BMGeoService.GeocodeRequest request = new BMGeoService.GeocodeRequest()
            {
                Address = bingAddress,
                Credentials = new BMGeoService.Credentials() { ApplicationId = key },
                Options = options
            };

            BMGeoService.GeocodeResponse response = AutoRetryGeocode(request);

            // A null response means every retry threw.
            if (response == null)
            {
                throw new ApplicationException("Bing Maps Service error");
            }
            else if (response.ResponseSummary.StatusCode == BMGeoService.ResponseStatusCode.Success)
            {
                // A success can carry no result list.
                if (response.Results != null && response.Results.Length > 0 && IsResultGood(response.Results[0]))
                {
                    // Only city, state and postal code come from the service; the street address
                    // and country code are copied from the input, so the service's street line is
                    // not kept.
                    BMGeoService.Address resultAddress = response.Results[0].Address;
                    addressResult.IsValid = true;
                    addressResult.Address = new Base.AddressCleansed
                    {
                        StreetAddress = Address.StreetAddress,
                        City = resultAddress.Locality,
                        StateProvince = resultAddress.AdminDistrict,
                        CountryCode = Address.CountryCode,
                        IsValid = true
                    };

                    //Postal code zone is in ZIP or ZIP + 4 format
                    //Postal code format: #####-####
                    //Canada Postal code format: A#A #A#
                    string postalCode = resultAddress.PostalCode;
                    // The postal code is split at the first separator when it is past position 0.
                    // For example, "12345-6789" gives "12345" and "6789", and "K1A 0B1" gives
                    // "K1A" and "0B1". A missing postal code stays null.
                    if ((Address.CountryCode == "US" || Address.CountryCode == "USA") && postalCode?.IndexOf('-') > 0)
                    {
                        addressResult.Address.PostalCodeExtended = postalCode.Substring(postalCode.IndexOf('-') + 1);
                        addressResult.Address.PostalCode = postalCode.Substring(0, postalCode.IndexOf('-'));
                    }
                    else if (Address.CountryCode == "CA" && postalCode?.IndexOf(' ') > 0)
                    {
                        addressResult.Address.PostalCodeExtended = postalCode.Substring(postalCode.IndexOf(' ') + 1);
                        addressResult.Address.PostalCode = postalCode.Substring(0, postalCode.IndexOf(' '));
                    }
                    else
                    {
                        addressResult.Address.PostalCode = postalCode;
                    }

                    GetLatLong(addressResult, response.Results[0].Locations, response.Results[0].EntityType);
                }

                //Capture results for address validation
                if (response.Results != null && response.Results.Length > 0)
                {
                    // This block runs for any non-empty result list, even one rejected by
                    // IsResultGood, so a rejected match still reports its match code, confidence
                    // and entity type.
                    if (response.Results[0].MatchCodes.Length > 0)
                    {
                        addressResult.ResultCode = response.Results[0].MatchCodes[0];
                    }

                    addressResult.MethodCode = response.Results[0].Confidence.ToString();

                    // Address is still null here when the result was not good, so an empty
                    // cleansed address is created only to carry the entity type.
                    if (addressResult.Address == null)
                    {
                        addressResult.Address = new Base.AddressCleansed();
                    }
                    addressResult.Address.AddressType = response.Results[0].EntityType;
                }


            }
            else
            {
                // Any status other than Success throws with the service's fault reason instead of
                // returning an invalid result.
                throw new ApplicationException("Bing Maps Service error: " + response.ResponseSummary.FaultReason);
            }
            return addressResult;
        }

        private BMGeoService.GeocodeResponse AutoRetryGeocode(BMGeoService.GeocodeRequest Request)
        {
            BMGeoService.IGeocodeService client = this.CreateBingGeocodeClient();
            BMGeoService.GeocodeResponse response = null;

            BingMapsRetryLogger logger = new BingMapsRetryLogger();

            int retryCounter = 0;
            // Convert.ToInt32 turns a missing (null) setting into 0, so a missing retry count
            // means no call and a missing delay means no pause; a non-numeric value throws
            // FormatException.
            int maxRetryCount = Convert.ToInt32(Base.AddressValidationConfig.GetSetting("BingMapsRetryCount"));
            int retryDelayMilliSeconds = Convert.ToInt32(Base.AddressValidationConfig.GetSetting("BingMapsRetryDelayMs"));

            // Each failure is logged. If BingMapsRetryCount is 0 or less, no call is made at all
            // and null is returned.
            for (int retryCount = 0; retryCount < maxRetryCount; retryCount++)
            {
                try
                {
                    response = client.Geocode(Request);
                    // Got a response, get out of the retry loop.
                    break;
                }
                catch (System.Exception ex)
                {
                    logger.Log(Request.Address.AddressLine, Request.Address.Locality, Request.Address.AdminDistrict, Request.Address.PostalCode, Request.Address.CountryRegion, ex.ToString());
                    // retryCounter counts failures, so the last allowed failure breaks out without
                    // sleeping. For example, with a count of 3 and a delay of 500, three failures
                    // sleep twice, for 1000 ms in all, and return null.
                    retryCounter++;

                    if (retryCounter >= maxRetryCount)
                    {
                        break;
                    }
                    System.Threading.Thread.Sleep(retryDelayMilliSeconds);
                }
            }

            // The client is closed, or aborted when a failed call left it faulted.
            ICommunicationObject channel = (ICommunicationObject)client;
            if (channel.State == CommunicationState.Faulted) channel.Abort(); else channel.Close();
            return response;
        }

        /// <summary>
        /// Good results, and high confidence Canadian results, are valid.
        /// </summary>
        /// <param name="Result"></param>
        /// <returns></returns>
        private bool IsResultGood(BMGeoService.GeocodeResult Result)
        {
            // The canadaPostalResult check compares against the country name "Canada", not the
            // code "CA".
            bool standardResult = (Result.MatchCodes.Length > 0 &&
                Result.MatchCodes[0] == "Good");

            bool canadaPostalResult = (Result.Address.CountryRegion == "Canada" &&
                        Result.Confidence == BMGeoService.Confidence.High);

            // Only Address and Postcode1 entity types can be valid, however high the confidence.
            return (standardResult || canadaPostalResult) &&
                 (Result.EntityType == "Address"
                || Result.EntityType == "Postcode1"
                );
        }

        private void GetLatLong(Base.AddressProcessResult Result, BMGeoService.GeocodeLocation[] Locations, string EntityType)
        {
            // The scan starts from the first location, and a later one replaces it only when
            // strictly more precise, so ties keep the earlier entry. For example, methods
            // [Interpolation, Rooftop, Rooftop] pick index 1.
            int best = 0;

            //determine priority of latlong returned based on LatLongSource
            for (int i = 1; i < Locations.Length; i++)
            {
                if (IsLatLongBetter(Locations[best].CalculationMethod, Locations[i].CalculationMethod))
                {
                    best = i;
                }
            }

            // The service's coordinates are converted to decimal for the result's LatLong.
            Result.LatLong.Latitude = Convert.ToDecimal(Locations[best].Latitude);
            Result.LatLong.Longitude = Convert.ToDecimal(Locations[best].Longitude);
            // The source label uses the chosen location's calculation method but the entity type
            // of the whole result.
            Result.LatLong.LatLongSource = GetLatLongSource(Locations[best].CalculationMethod, EntityType);
        }

        private int AssignLatLongOrder(string CalculationMethod)
        {
            // Lower numbers mean more precise. Rooftop is 1 and any method not listed is 4, so the
            // int.MaxValue start value is always overwritten.
            int returnValue = int.MaxValue;

            // Matching is exact and case-sensitive, so "rooftop" ranks as 4 like any unknown
            // method.
            switch (CalculationMethod)
            {
                case "Rooftop":
                    returnValue = 1;
                    break;
                case "InterpolationOffset":
                    returnValue = 2;
                    break;
                case "Interpolation":
                    returnValue = 3;
                    break;
                default:
                    returnValue = 4;
                    break;
            }
            return returnValue;
        }

        private Base.LatLongSource GetLatLongSource(string CalculationMethod, string EntityType)
        {
            // For example, Rooftop with entity type Address gives Rooftop, Interpolation gives
            // Address, and any method under Postcode1 gives PostalCode.
            Base.LatLongSource returnValue = Base.LatLongSource.Other;

            // Postcode1 results are labelled as postal code precision whatever calculation method
            // was used.
            if (EntityType == "Postcode1")
                returnValue = Base.LatLongSource.PostalCode;
            else
            {
                switch (CalculationMethod)
                {
                    case "Rooftop":
                        returnValue = Base.LatLongSource.Rooftop;
                        break;
                    case "InterpolationOffset":
                    case "Interpolation":
                        returnValue = Base.LatLongSource.Address;
                        break;
                    default:
                        returnValue = Base.LatLongSource.Other;
                        break;
                }
            }

            return returnValue;
        }

        private bool IsLatLongBetter(string CalculationMethod1, string CalculationMethod2)
        {
            int method1 = AssignLatLongOrder(CalculationMethod1);
            int method2 = AssignLatLongOrder(CalculationMethod2);

            // Equal ranks return false, which is what keeps the earlier location on a tie in
            // GetLatLong.
            return method2 < method1;
        }
        #endregion

        /// <summary>
        /// The base list gates CanValidate and CanGeocode, so only these exact codes reach
        /// AddressFind; "CA" is the only Canadian code accepted, while the US has two.
        /// </summary>
        public BingMapsAdapterOLD()
            : base(new string[] { "US", "USA", "CA" })
        {
            // The provider is set to BingMaps, the same value stamped on each result in
            // AddressFind.
            _resultProvider = Base.ResultProvider.BingMaps;
        }
    }
}
