/*
 * Geocodes and validates US and Canadian addresses through the Bing Maps REST location service, as
 * a provider behind CachingAddressProcessor. AddressFind builds a query URL from the configured
 * service URL and key, fetches JSON through the injected IHttpService and deserializes it into
 * BingLocationResult. Only the first resource of the first resource set is read. IsResultGood
 * decides whether that resource counts as a validated address, and GetLatLong with
 * GetLatLongSource then picks its coordinates and grades their precision.
 */
using System;
using System.Linq;
using Newtonsoft.Json;
using CYNONOR.Data;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Adapters
{
    public class BingMapsRestAdapter : CachingAddressProcessor
    {
        private readonly IHttpService _httpService;
        /// <summary>
        /// Placeholders 0 to 5 are filled in this order: country, state, city, postal code, street
        /// line, key.
        /// </summary>
        private const string URL_TEMPLATE = "?countryRegion={0}&adminDistrict={1}&locality={2}&postalCode={3}" +
                                            "&addressLine={4}&userIp=127.0.0.1&key={5}";

        /// <summary>
        /// The base class receives the accepted countries, and the provider value set here is what
        /// the base class uses to read and write the cache.
        /// </summary>
        public BingMapsRestAdapter(IHttpService HttpService) : base(new string[] { "US", "USA", "CA"})
        {
            _httpService = HttpService;
            _resultProvider = ResultProvider.BingMaps;
        }

        protected override AddressProcessResult AddressFind(IAddress Address, ResultType AddressResultType)
        {
            // The result starts invalid and stays so unless the first location passes
            // IsResultGood; its match code, confidence and entity type are still recorded for any
            // location found.
            AddressProcessResult result = new AddressProcessResult() { IsValid = false, ResultProvider = ResultProvider.BingMaps, ResultType = AddressResultType };

            string url, key;

            key = AddressValidationConfig.GetSetting("BingMapsKey");
            url = AddressValidationConfig.GetSetting("BingMapsServiceUrl");
            // The address values are escaped; a missing country, state, city or postal code is sent
            // empty.
            url += String.Format(URL_TEMPLATE, Uri.EscapeDataString(Address.CountryCode ?? ""), Uri.EscapeDataString(Address.StateProvince ?? ""),
                Uri.EscapeDataString(Address.City ?? ""), Uri.EscapeDataString(Address.PostalCode ?? ""), Uri.EscapeDataString(Address.StreetAddress), key);

            var json = _httpService.HttpGet(url);
            var response = JsonConvert.DeserializeObject<BingLocationResult>(json);

            // The status is read from the JSON body, and any value other than 200 throws with the
            // service's description.
            if (response.statusCode != 200)
            {
                throw new ApplicationException("Bing Maps Service error: " + response.statusDescription);
            }
            else
            {
                // An estimatedTotal of at least 1 is taken to mean that resources[0] exists.
                if (response.resourceSets != null && response.resourceSets.Length > 0 &&
                    response.resourceSets[0].estimatedTotal >= 1)
                {
                    BingLocation location = response.resourceSets[0].resources[0];
                    if (IsResultGood(response.resourceSets[0].resources[0]))
                    {
                        result.IsValid = true;

                        // The street address and country are kept from the input; only the
                        // locality and the admin district come from Bing.
                        result.Address = new AddressCleansed()
                                             {
                                                 StreetAddress = Address.StreetAddress,
                                                 City = location.address.locality,
                                                 StateProvince = location.address.adminDistrict,
                                                 CountryCode = Address.CountryCode,
                                                 IsValid = true
                                             };

                        // US codes are split at the first hyphen, so 12345-6789 gives PostalCode
                        // 12345 and PostalCodeExtended 6789. Canadian codes are split at the first
                        // space, so 'A1A 1A1' gives A1A and 1A1. Any other code, including one
                        // whose separator sits at index 0, is stored whole.
                        string zipCode = location.address.postalCode;
                        if ((Address.CountryCode == "US" || Address.CountryCode == "USA") && (!String.IsNullOrEmpty(zipCode)) &&
                            (zipCode.IndexOf('-') > 0))
                        {
                            result.Address.PostalCodeExtended = zipCode.Substring(zipCode.IndexOf('-') + 1);
                            result.Address.PostalCode = zipCode.Substring(0, zipCode.IndexOf('-'));
                        }
                        else if ((Address.CountryCode == "CA") && (!String.IsNullOrEmpty(zipCode)) &&
                            (zipCode.IndexOf(' ') > 0))
                        {
                            result.Address.PostalCodeExtended = zipCode.Substring(zipCode.IndexOf(' ') + 1);
                            result.Address.PostalCode = zipCode.Substring(0, zipCode.IndexOf(' '));
                        }
                        else
                            result.Address.PostalCode = zipCode;

                        GetLatLong(result, location);
                    }

                    // The match code and confidence are recorded whether or not the location
                    // passed IsResultGood.
                    if (location.matchCodes.Length > 0)
                        result.ResultCode = location.matchCodes[0];
                    result.MethodCode = location.confidence;

                    // A rejected match still returns an address object that carries only the
                    // entity type.
                    if (result.Address == null)
                        result.Address = new AddressCleansed();
                    result.Address.AddressType = location.entityType;
                }
            }

            return result;
        }

        /// <summary>
        /// A location is good when its first match code is 'Good', or when its country is 'Canada'
        /// with High confidence, and in both cases its entity type must be 'Address'. A Canadian
        /// match with High confidence passes even without a 'Good' code, while a 'Good' match on a
        /// postcode entity fails.
        /// </summary>
        private bool IsResultGood(BingLocation Location)
        {
            return (((Location.matchCodes.Length > 0) && (Location.matchCodes[0] == "Good")) ||
                   ((Location.address.countryRegion == "Canada") && (Location.confidence == "High"))) &&
                   (Location.entityType == "Address");
        }

        private void GetLatLong(AddressProcessResult Result, BingLocation Location)
        {
            // Points are sorted ascending by GetScore, and the lowest score is taken; First throws
            // if the location has no geocode points. coordinates[0] is read as latitude and
            // coordinates[1] as longitude.
            var orderedPoints = from p in Location.geocodePoints
                                orderby p.GetScore()
                                select p;

            var point = orderedPoints.First();
            Result.LatLong.Latitude = Convert.ToDecimal(point.coordinates[0]);
            Result.LatLong.Longitude = Convert.ToDecimal(point.coordinates[1]);
            Result.LatLong.LatLongSource = GetLatLongSource(point.calculationMethod, Location.entityType);
        }

        private LatLongSource GetLatLongSource(string CalculationMethod, string EntityType)
        {
            LatLongSource result = LatLongSource.Other;

            // A Postcode1 entity is always Other, whatever its method. Otherwise Rooftop maps to
            // Rooftop, both interpolation methods map to Address, and any other method maps to
            // Other.
            if (EntityType == "Postcode1")
                result = LatLongSource.Other;
            else
            {
                switch (CalculationMethod)
                {
                    case "Rooftop":
                        result = LatLongSource.Rooftop;
                        break;
                    case "InterpolationOffset":
                    case "Interpolation":
                        result = LatLongSource.Address;
                        break;
                    default:
                        result = LatLongSource.Other;
                        break;
                }
            }

            return result;
        }
    }
}
