/*
 * Geocodes and validates addresses whose country code is US, USA or CA against an Esri geocoding
 * REST endpoint, and supplies the lookup step that its base class calls through AddressFind.
 * AddressFind first builds a result that echoes the input as invalid. It then POSTs the address
 * fields as query parameters, adding an access token from GetToken or GetNewToken when configured.
 * The token and its expiry are static, so all instances in the process share and renew one token.
 * When the first candidate's Status is "M", its coordinates and address parts replace the echoed
 * input, and IsValid depends on the match type mapped by GetLatLongSource.
 */
using System;
using System.Linq;
using RestSharp;
using RestSharp.Deserializers;
using System.Net;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Adapters
{
    class EsriGeocoder:CachingAddressProcessor
    {
        #region Member Variables
        private readonly IHttpService _httpService;
        /// <summary>
        /// Static, so it is shared by every instance. A null value forces the first fetch
        /// regardless of _tokenExpiration, which starts at DateTime.MinValue.
        /// </summary>
        private static EsriTokenResponse _token;
        private static DateTime _tokenExpiration;
        #endregion

        #region Classes

        /// <summary>
        /// Newtonsoft.Json targets for the geocode response; property names mirror the response's
        /// field names, and any field without a property is ignored.
        /// </summary>
        private class EsriGeocodeResult
        {
            public EsriGeocodeCandidate[] candidates { get; set; }
        }
        private class EsriGeocodeCandidate
        {
            public string address { get; set; }
            public EsriLocation location { get; set; }
            public Double score { get; set; }
            public EsriAttribute attributes { get; set; }
        }
        private class EsriLocation
        {
            public decimal x { get; set; }
            public decimal y { get; set; }
        }
        /// <summary>
        /// Mirrors the outFields list requested in AddressFind; a field added there needs a
        /// matching property here before it can be read.
        /// </summary>
        private class EsriAttribute
        {
            public string Status { get; set; }
            public string Addr_type { get; set; }
            public string AddBldg { get; set; }
            public string AddNum { get; set; }
            public string AddRange { get; set; }
            public string Side { get; set; }
            public string StPreDir { get; set; }
            public string StPreType { get; set; }
            public string StName { get; set; }
            public string StType { get; set; }
            public string StDir { get; set; }
            public string BldgName { get; set; }
            public string BldgType { get; set; }
            public string LevelType { get; set; }
            public string LevelName { get; set; }
            public string UnitType { get; set; }
            public string UnitName { get; set; }
            public string SubAddr { get; set; }
            public string StAddr { get; set; }
            public string City { get; set; }
            public string RegionAbbr { get; set; }
            public string Postal { get; set; }
            public string PostalExt { get; set; }
            public string Country { get; set; }
            public decimal X { get; set; }
            public decimal Y { get; set; }
            public decimal DisplayX { get; set; }
            public decimal DisplayY { get; set; }
            public string ExInfo { get; set; }
        }

        /// <summary>
        /// Filled by RestSharp's JsonDeserializer; GetNewToken treats expires_in as a lifetime in
        /// seconds.
        /// </summary>
        private class EsriTokenResponse
        {
            public string access_token { get; set; }
            public int expires_in { get; set; }
        }

        #endregion

        #region Base Implementation
        protected override AddressProcessResult AddressFind(IAddress Address, ResultType AddressResultType)
        {
            // These defaults describe a failed lookup: IsValid false, an empty LatLong and the
            // caller's own address echoed back. That is what is returned when there is no
            // candidate, or when the first candidate's Status is not "M".
            AddressProcessResult addressResult = new AddressProcessResult();
            addressResult.IsValid = false;
            addressResult.ResultProvider = ResultProvider.EsriNALocator;
            addressResult.ResultType = AddressResultType;
            addressResult.LatLong = new LatLong();
            addressResult.Address = new AddressCleansed
            {
                StreetAddress = Address.StreetAddress,
                City = Address.City,
                StateProvince = Address.StateProvince,
                PostalCode = Address.PostalCode,
                CountryCode = Address.CountryCode
            };


            #region Call API to do the geocode

            Uri tempUri = new Uri(Base.AddressValidationConfig.GetSetting("EsriGeocodeUrl"));
            // Only the scheme and host go to the client and the path goes to the request. A
            // non-default port or a query string in EsriGeocodeUrl is therefore not carried over.
            RestClient client = new RestClient(tempUri.Scheme + "://" + tempUri.Host);
            RestRequest request = new RestRequest(tempUri.AbsolutePath, Method.POST);
            // Every value is sent with AddQueryParameter, so despite the POST method they travel
            // in the URL, not the body.
            request.AddQueryParameter("f", "json");
            request.AddQueryParameter("address", Address.StreetAddress);
            request.AddQueryParameter("city", Address.City);
            request.AddQueryParameter("region", Address.StateProvince);
            request.AddQueryParameter("postal", Address.PostalCode);
            request.AddQueryParameter("countryCode", Address.CountryCode);
            request.AddQueryParameter("outFields", "Status,Addr_type,AddBldg,AddNum,AddRange,Side,StPreDir,StPreType,StName,StType,StDir,BldgName,BldgType,LevelType,LevelName,UnitType,UnitName,SubAddr,StAddr,City,RegionAbbr,Postal,PostalExt,Country,X,Y,DisplayX,DisplayY,ExInfo");
            request.AddQueryParameter("locationType", "rooftop");

            // Only for store locator and addr validation
            if (Base.AddressValidationConfig.GetSetting("EsriForStorage").ToLower() == "true")
            {
                // Get token from cache or request new if needed
                string newToken = this.GetToken();
                // The setting is lowercased before the comparison, so "True" or "TRUE" also adds
                // the token; any other value sends the request without one.
                request.AddQueryParameter("token", newToken);
            }

            IRestResponse response = client.Execute(request);

            // If unauthorized, get new token and try again
            if (!string.IsNullOrWhiteSpace(response.Content) && response.Content.ToLower().Contains("invalid token"))
            {
                // A new token is fetched unconditionally rather than through GetToken, because the
                // cached one can still look unexpired locally after the server has rejected it.
                string newToken = this.GetNewToken();
                // Overwrites the value of the token parameter already on the request and resends
                // it once. A second rejection is not retried and passes on to the status check
                // below.
                request.Parameters.Where(p => p.Name == "token").Single().Value = newToken;
                response = client.Execute(request);
            }

            EsriGeocodeResult result = null;
            // Only HTTP 200 is parsed. Any other status, including one returned after the retry,
            // becomes an ApplicationException that carries the status and body.
            if (response.StatusCode == System.Net.HttpStatusCode.OK)
            {
                result = Newtonsoft.Json.JsonConvert.DeserializeObject<EsriGeocodeResult>(response.Content);

                if (result.candidates != null && result.candidates.Length > 0)
                {
                    // Only the first candidate is examined; its score is not checked.
                    EsriGeocodeCandidate candidate = result.candidates[0];

                    // Coordinates and the cleansed address are taken only when Status is "M". For
                    // any other status the echoed input and empty LatLong remain, but ResultCode
                    // and ResultDescription are still set from this candidate below.
                    if (candidate.attributes.Status == "M")
                    {
                        // The location's y value becomes Latitude and its x value becomes
                        // Longitude.
                        addressResult.LatLong = new LatLong()
                        {
                            Latitude = candidate.location.y,
                            Longitude = candidate.location.x,
                            LatLongSource = GetLatLongSource(candidate.attributes.Addr_type)
                        };

                        // Only street level and rooftop geocodes are treated as valid.
                        LatLongSource[] validSources = { LatLongSource.Address, LatLongSource.Rooftop };
                        // For example, Addr_type "PointAddress" maps to Rooftop and yields true,
                        // while "Postal" maps to PostalCode and leaves IsValid false even though
                        // Status is "M".
                        addressResult.IsValid = validSources.Contains(addressResult.LatLong.LatLongSource);

                        // The cleansed address is marked valid whenever Status is "M", regardless
                        // of the result-level IsValid set just above.
                        addressResult.Address = new AddressCleansed()
                        {
                            CountryCode = candidate.attributes.Country,
                            IsValid = true,
                            PostalCode = candidate.attributes.Postal,
                            PostalCodeExtended = candidate.attributes.PostalExt,
                            StateProvince = candidate.attributes.RegionAbbr,
                            StreetAddress = candidate.attributes.StAddr,
                            StreetName = candidate.attributes.StName,
                            StreetNumber = candidate.attributes.AddNum,
                            StreetPostDir = candidate.attributes.StDir,
                            StreetPreDir = candidate.attributes.StPreDir,
                            StreetSuffix = candidate.attributes.StType,
                            UnitNumber = candidate.attributes.UnitName,
                            UnitType = candidate.attributes.UnitType,
                            City = candidate.attributes.City
                        };
                    }

                    addressResult.ResultCode = candidate.attributes.Status;
                    addressResult.ResultDescription = candidate.attributes.Addr_type;
                }
            }
            else
            {
                throw new ApplicationException("Error getting ESRI geocode result: (HTTP " + response.StatusCode + ") " + response.Content);
            }
            #endregion


            return addressResult;
        }

       

        /// <summary>
        /// Reduces the candidate's Addr_type to a coarser LatLongSource. Values not listed in the
        /// switch, including null or a name in a different letter case, fall through to Other.
        /// </summary>
        private LatLongSource GetLatLongSource(string AddrType)
        {
            //convert Addr_type to LatLongSource

            //Addr_type: Possible values and their scores:

            //TZ - Time Zone -	80
            //State - State or Province -	75
            //County - County or District -	70
            //LocalAdmin - Local admin -	65
            //Locality - Locality -	60
            //PostalExt - Extended postal -	50
            //Subaddress - Sub address such as the apartment or other secondary unit -	20
            //FuelLayer -	20
            //ATM -	20
            //PointAddress - Point address -	20
            //BusinessName - Business names -	20
            //Neighborhood - Boundary geometry - 10
            //POI - Point of Interest -	20
            //StreetAddress - Street address -	10
            //UnknownMB - Match outside the bounds of the area - 10
            //StreetAddressExt- address with PreDir or Suffix added -	10
            //PostalZone -	5
            //Route -	5
            //Postal - 5

            switch (AddrType)
            {
                case "PointAddress":
                case "Subaddress":
                    return LatLongSource.Rooftop;
                // PostalExt is grouped with StreetAddress, so an extended-postal match counts as
                // Address and passes the validity check in AddressFind.
                case "StreetAddress":
                case "PostalExt":
                    return LatLongSource.Address;
                case "Postal":
                    return LatLongSource.PostalCode;

                default:
                    return LatLongSource.Other;
            }
        }

        private IRestResponse ExecuteRequest(RestClient client, RestRequest request)
        {
            return client.Execute(request);
        }

        /// <summary>
        /// Reuses the static token until the locally computed expiry passes, then fetches and
        /// stores a new one through GetNewToken.
        /// </summary>
        private string GetToken()
        {
            if (_token == null || _tokenExpiration < DateTime.Now)
            {
                return GetNewToken();
            }
            else
            {
                return _token.access_token;
            }
        }
        private string GetNewToken()
        {
            Uri tempUri = new Uri(Base.AddressValidationConfig.GetSetting("EsriTokenUrl"));
            RestClient client = new RestClient(tempUri.Scheme + "://" + tempUri.Host);
            // Registers the JSON deserializer for text/plain responses, so
            // Execute<EsriTokenResponse> can fill Data when the body arrives with that content
            // type.
            client.AddHandler("text/plain", new JsonDeserializer());
            RestRequest request = new RestRequest(tempUri.AbsolutePath, Method.POST);
            // Unlike the geocode call, these use AddParameter, which RestSharp sends as form
            // fields in the POST body.
            request.AddParameter("f", "json");
            request.AddParameter("client_id", Base.AddressValidationConfig.GetSetting("EsriClientID"));
            request.AddParameter("client_secret", Base.AddressValidationConfig.GetSetting("EsriClientSecret"));
            request.AddParameter("grant_type", "client_credentials");

            IRestResponse<EsriTokenResponse> response = client.Execute<EsriTokenResponse>(request);
            if (response.StatusCode == HttpStatusCode.OK)
            {
                _token = response.Data;
                // Sets the expiry 60 seconds early; with expires_in 7200 the token is reused for
                // 7140 seconds before GetToken fetches another. An expires_in below 60 gives a
                // time already past, so the next call refreshes at once.
                _tokenExpiration = DateTime.Now.AddSeconds(response.Data.expires_in - 60);
                return response.Data.access_token;
            }
            else
            {
                // A failed token request is not retried; the exception propagates out of
                // AddressFind to its caller.
                throw new ApplicationException("Unable to get ArcGIS access token: " + response.Content);
            }
        }
        #endregion




        /// <summary>
        /// Restricts this geocoder to addresses whose CountryCode is exactly "US", "USA" or "CA".
        /// </summary>
        public EsriGeocoder(IHttpService HttpService) : base(new string[] { "US", "USA", "CA" })
        {
            this._httpService = HttpService;

            // _resultProvider is set on this class as the Base class to get the cached static variable results.
            // This is where we set it for this class.
            this._resultProvider = ResultProvider.EsriNALocator;
        }
    }
}
