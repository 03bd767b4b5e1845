/*
 * Declares a WCF REST contract for address work: validating and geocoding an address, geocoding a
 * postal code, listing street ranges, parsing an address and reading a provider's expiration date.
 * The four WebInvoke operations use the default POST verb and exchange JSON, with the single
 * parameter bound as the whole request body. All three service contracts share one contract
 * namespace.
 */
namespace CYNONOR.Services.Geography.Core.Services
{
    using System;
    using System.Runtime.Serialization.Json;
    using System.ServiceModel;
    using System.ServiceModel.Web;
    using Model;

    [ServiceContract(Namespace = "http://webservices.geoservice.example/geography")]
    public interface IAddressService
    {
        [OperationContract]
        [WebInvoke(
            UriTemplate = "addresses",
            RequestFormat = WebMessageFormat.Json,
            ResponseFormat = WebMessageFormat.Json)]
        AddressResult ValidateAndGeocode(AddressRequest Request);

        [OperationContract]
        [WebInvoke(
            UriTemplate = "latlongs",
            RequestFormat = WebMessageFormat.Json,
            ResponseFormat = WebMessageFormat.Json)]
        GeocodeResult Geocode(GeocodeRequest Request);

        [OperationContract]
        [WebInvoke(
            UriTemplate = "streets",
            RequestFormat = WebMessageFormat.Json,
            ResponseFormat = WebMessageFormat.Json)]
        StreetDataResult StreetDataGet(StreetDataRequest Request);

        [OperationContract]
        [WebInvoke(
            UriTemplate = "addresses/parsed",
            RequestFormat = WebMessageFormat.Json,
            ResponseFormat = WebMessageFormat.Json)]
        ParsedAddress ParseAddress(Address Address);

        /// <summary>
        /// UriTemplate path variables must be strings, so the provider id arrives as text; with no
        /// ResponseFormat the reply uses the default XML format, and the result may be null.
        /// </summary>
        [OperationContract]
        [WebGet(UriTemplate = "expirations/{ResultProviderID}")]
        DateTime? ExpirationDateGet(string ResultProviderID);
    }
}
