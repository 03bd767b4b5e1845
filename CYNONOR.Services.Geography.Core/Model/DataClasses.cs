/*
 * Holds lookup records for the geography service (County, DMA, StateProvince) and two plain
 * classes. County, DMA and StateProvince carry data-contract attributes. ExpirationDateRequest and
 * AddressServiceLog carry none. AddressServiceLog flattens an address request and its outcome into
 * one row with its own id and a ServiceLogID.
 */
namespace CYNONOR.Services.Geography.Core.Model
{
    using System.Runtime.Serialization;

    [DataContract]
    public class County
    {
        [DataMember]
        public string State { get; set; }

        [DataMember]
        public string Code { get; set; }

        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public string FIPS { get; set; }
    }

    [DataContract]
    public class DMA
    {
        [DataMember]
        public int DMA_Id { get; set; }

        [DataMember]
        public string DMAName { get; set; }

        [DataMember]
        public string State { get; set; }
    }

    /// <summary>
    /// Holds the same kind of integer ResultProvider that AddressProcessResult reports.
    /// </summary>
    public class ExpirationDateRequest
    {
        public int ResultProvider { get; set; }
    }

    public class PostalCodeInfoRequest
    {
        [DataMember]
        public string CountryCode { get; set; }

        [DataMember]
        public string[] PostalCodes { get; set; }
    }

    [DataContract]
    public class StateProvince
    {
        [DataMember]
        public string Code { get; set; }

        [DataMember]
        public string Name { get; set; }

        /// <summary>
        /// Excluded from serialization, so clients receive only Code and Name, while server-side
        /// code can still read the country and the territory flag.
        /// </summary>
        [IgnoreDataMember]
        public string CountryCode { get; set; }

        [IgnoreDataMember]
        public bool IsTerritory { get; set; }
    }

    public class AddressServiceLog
    {
        public int AddressServiceLogID { get; set; }

        public int ServiceLogID { get; set; }

        public int Validator { get; set; }

        public int Geocoder { get; set; }

        public bool ValidateSuite { get; set; }

        public bool IsValid { get; set; }

        public string Address { get; set; }

        public string City { get; set; }

        public string StateProvince { get; set; }

        public string PostalCode { get; set; }

        public string PostalCodeExtended { get; set; }

        public string CountryCode { get; set; }

        /// <summary>
        /// Nullable, unlike the decimals of GeocodeResult, so a log row can hold no coordinates at
        /// all.
        /// </summary>
        public decimal? Latitude { get; set; }

        public decimal? Longitude { get; set; }
    }
}
