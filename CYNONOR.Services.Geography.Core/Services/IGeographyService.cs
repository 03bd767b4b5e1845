/*
 * Read-only WCF REST lookups that return JSON lists of states or provinces, counties and DMAs,
 * taking the country and state from URI path segments whose names match the method parameters.
 */
namespace CYNONOR.Services.Geography.Core.Services
{
    using System;
    using System.Collections.Generic;
    using System.ServiceModel;
    using System.ServiceModel.Web;
    using Model;

    [ServiceContract(Namespace = "http://webservices.geoservice.example/geography")]
    public interface IGeographyService
    {
        [OperationContract]
        [WebGet(UriTemplate = "{CountryCode}/states", ResponseFormat = WebMessageFormat.Json)]
        List<StateProvince> GetStates(string CountryCode);

        /// <summary>
        /// Segments run country, then state; for example a GET on US/TX/counties binds CountryCode
        /// "US" and State "TX".
        /// </summary>
        [OperationContract]
        [WebGet(UriTemplate = "{CountryCode}/{State}/counties",
        ResponseFormat = WebMessageFormat.Json)]
        List<County> GetCounties(string CountryCode, string State);

        [OperationContract]
        [WebGet(UriTemplate = "{CountryCode}/{State}/dmas",
        ResponseFormat = WebMessageFormat.Json)]
        List<DMA> GetDMAs(string CountryCode, string State);
    }
}
