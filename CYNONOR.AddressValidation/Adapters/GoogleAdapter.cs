/*
 * Geocodes US and Canadian addresses with the Google Geocoding JSON API, as a provider behind
 * CachingAddressProcessor. AddressFind joins the address parts into one line, fetches the JSON
 * with Download and deserializes it. It marks the address valid only when the first result is
 * typed street_address, and then fills the cleansed fields from that result's components through
 * GetComponent and the coordinates from its geometry. GoogleExtensions holds that component
 * lookup.
 */
using System;
using System.Linq;
using System.Web;
using System.Text;
using System.Net;
using System.IO;
using System.IO.Compression;
using Newtonsoft.Json;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Adapters
{
    class GoogleAdapter : CachingAddressProcessor
    {
        const string GEOCODING_URL = "http://maps.googleapis.com/maps/api/geocode/json?";
    
        public GoogleAdapter() :
            base(new string[] { "US", "USA", "CA" })
        {
            _resultProvider = ResultProvider.Google;
        }

        protected override AddressProcessResult AddressFind(IAddress Address, ResultType AddressResultType)
        {
            AddressProcessResult result = new AddressProcessResult() { IsValid = false, ResultProvider = ResultProvider.Google, ResultType = AddressResultType };
            string address, query;

            // The parts are joined as 'street, city, state postal' and URL-encoded as one value; a
            // null part becomes an empty string in the format.
            address = String.Format("{0}, {1}, {2} {3}", Address.StreetAddress, Address.City, Address.StateProvince,
                                        Address.PostalCode);
            address = HttpUtility.UrlEncode(address);
            query = String.Format("sensor=false&address={0}", address);

            string url = GEOCODING_URL + query;

            GoogleGeocodeResult geocodeResult = JsonConvert.DeserializeObject<GoogleGeocodeResult>(Download(url));

            // The comparison ignores letter case, and only an OK status is read any further; any
            // other status still reaches ResultCode below.
            if (geocodeResult.status.ToUpper() == "OK")
            {
                // A first result of any other type, such as route or locality, leaves IsValid
                // false and sets no coordinates.
                if (geocodeResult.results[0].types.Contains("street_address"))
                {
                    result.IsValid = true;
                    result.Address = GetAddressCleansed(Address, geocodeResult.results[0]);
                    result.LatLong = new LatLong()
                    {
                        Latitude = Convert.ToDecimal(geocodeResult.results[0].geometry.location.lat),
                        Longitude = Convert.ToDecimal(geocodeResult.results[0].geometry.location.lng),
                        LatLongSource = GetLatLongSource(geocodeResult.results[0].geometry.location_type)
                    };
                }
            }
            // The status is recorded for every response, including errors.
            result.ResultCode = geocodeResult.status;

            // result address may be valid, but an incomplete address so we don't geocode and don't return a cleansed address
            // fake a "cleansed" address here with the valid type
            if ((geocodeResult.results != null) && (geocodeResult.results.Length > 0))
            {
                if (result.Address == null)
                    result.Address = new AddressCleansed();
                // All types of the first result are joined with commas, so a route-only match
                // gives 'route'.
                result.Address.AddressType = String.Join(",", geocodeResult.results[0].types);
            }
            return result;
        }

        /// <summary>
        /// The street address is kept from the input. The parts are Google's short names, so state
        /// and country come back as codes, and a missing component gives null.
        /// </summary>
        private AddressCleansed GetAddressCleansed(IAddress Address, GoogleGeocodeResult.Result Result)
        {
            return new AddressCleansed()
                                    {
                                        StreetNumber = Result.address_components.GetComponent("street_number"),
                                        StreetName = Result.address_components.GetComponent("route"),
                                        UnitNumber = Result.address_components.GetComponent("subpremise"),
                                        StreetAddress = Address.StreetAddress,
                                        City = Result.address_components.GetComponent("locality"),
                                        StateProvince = Result.address_components.GetComponent("administrative_area_level_1"),
                                        PostalCode = Result.address_components.GetComponent("postal_code"),
                                        CountryCode = Result.address_components.GetComponent("country"),
                                        IsValid = true
                                    };
        }

        /// <summary>
        /// Case is ignored. ROOFTOP maps to Rooftop, the three other listed types map to Address,
        /// and any other value stays Other.
        /// </summary>
        private LatLongSource GetLatLongSource(string LocationType)
        {
            LatLongSource result = LatLongSource.Other;
            switch (LocationType.ToUpper())
            {
                case "ROOFTOP":
                    result = LatLongSource.Rooftop;
                    break;
                case "RANGE_INTERPOLATED":
                case "GEOMETRIC_CENTER":
                case "APPROXIMATE":
                    result = LatLongSource.Address;
                    break;
            }
            return result;
        }

        private string Download(string Url)
        {
            string result = null;

            // The response stream is unwrapped by its Content-Encoding: gzip and deflate get a
            // decompressing stream, and anything else is read raw.
            var request = (HttpWebRequest)HttpWebRequest.Create(Url);
            using (var webResponse = request.GetResponse())
            {
                // When HaveResponse is false, the method returns null.
                if (request.HaveResponse)
                {
                    Stream resultStream = webResponse.GetResponseStream();
                    if (((HttpWebResponse)webResponse).ContentEncoding.ToLower().Contains("gzip"))
                        resultStream = new GZipStream(resultStream, CompressionMode.Decompress);
                    else if (((HttpWebResponse)webResponse).ContentEncoding.ToLower().Contains("deflate"))
                        resultStream = new DeflateStream(resultStream, CompressionMode.Decompress);

                    // The geocode JSON is UTF-8.
                    using (StreamReader reader = new StreamReader(resultStream, Encoding.UTF8))
                    {
                        result = reader.ReadToEnd();
                    }

                    resultStream.Close();
                    resultStream.Dispose();
                }
            }
            return result;
        }
    }

    public static class GoogleExtensions
    {
        /// <summary>
        /// Returns the short name of the first component that lists ComponentName among its types,
        /// or null when none does.
        /// </summary>
        public static string GetComponent(this GoogleGeocodeResult.AddressComponent[] Components, string ComponentName)
        {
            var result = (from c in Components
                          where c.types.Contains(ComponentName)
                          select c).FirstOrDefault();
            if (result != null)
                return result.short_name;
            else
                return null;
        }
    }
}
