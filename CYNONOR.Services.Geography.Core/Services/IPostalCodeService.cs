/*
 * WCF REST operations for postal codes, each keyed by a country code in the URI path.
 */
namespace CYNONOR.Services.Geography.Core.Services
{
    using System;
    using System.ServiceModel;
    using System.ServiceModel.Web;
    using Model;

    [ServiceContract(Namespace = "http://webservices.geoservice.example/geography")]
    public interface IPostalCodeService
    {
        /// <summary>
        /// A GET that returns a single CityStateResult for the code in the path.
        /// </summary>
        [OperationContract]
        [WebGet(UriTemplate = "{CountryCode}/postalcodes/{PostalCode}/state/city",
            ResponseFormat = WebMessageFormat.Json)]
        CityStateResult CityStateGet(string CountryCode, string PostalCode);

        /// <summary>
        /// CountryCode comes from the path and the PostalCodes array from the JSON body; the
        /// default bare style allows only one parameter in the body, and this pairing stays within
        /// that limit.
        /// </summary>
        [OperationContract]
        [WebInvoke(UriTemplate = "{CountryCode}/postalcodes",
            RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        PostalCodeResult[] PostalCodeGet(string CountryCode, string[] PostalCodes);

        [OperationContract]
        [WebInvoke(UriTemplate = "{CountryCode}/postalcodevalidate",
            RequestFormat = WebMessageFormat.Json, ResponseFormat = WebMessageFormat.Json)]
        PostalCodeValidateResult PostalCodeValidate(string CountryCode, string[] PostalCodes);
    }
}
