/*
 * Defines the data contracts exchanged by the address, geocode, street and postal-code operations.
 * An AddressRequest wraps a raw Address plus integer Validator and Geocoder selectors. The reply,
 * AddressResult, returns an AddressCleansed with a GeocodeResult and lists of AddressProcessResult
 * entries, each of which can nest further results. Request types and several address shapes
 * implement ICountry, so their country code can be read the same way. The classes are property
 * bags with no logic, except AddressRequest.CountryCode, which reads through to the wrapped
 * Address.
 */
namespace CYNONOR.Services.Geography.Core.Model
{
    using System.Collections.Generic;
    using System.Runtime.Serialization;

    /// <summary>
    /// Address as a caller submits it, with the street kept as one free-text line; AddressCleansed
    /// and ParsedAddress also carry it split into number, directionals, name, suffix and unit.
    /// </summary>
    [DataContract]
    public class Address : ICountry
    {
        [DataMember]
        public string StreetAddress { get; set; }

        [DataMember]
        public string City { get; set; }

        [DataMember]
        public string StateProvince { get; set; }

        [DataMember]
        public string PostalCode { get; set; }

        [DataMember]
        public string CountryCode { get; set; }
    }

    /// <summary>
    /// Address after validation: it keeps the full StreetAddress line alongside its split parts,
    /// plus postal and delivery attributes.
    /// </summary>
    [DataContract]
    public class AddressCleansed : ICountry
    {
        [DataMember]
        public string StreetAddress { get; set; }

        [DataMember]
        public string StreetNumber { get; set; }

        [DataMember]
        public string StreetPreDir { get; set; }

        [DataMember]
        public string StreetName { get; set; }

        [DataMember]
        public string StreetSuffix { get; set; }

        [DataMember]
        public string StreetPostDir { get; set; }

        [DataMember]
        public string UnitType { get; set; }

        [DataMember]
        public string UnitNumber { get; set; }

        [DataMember]
        public string City { get; set; }

        [DataMember]
        public string StateProvince { get; set; }

        [DataMember]
        public string PostalCode { get; set; }

        [DataMember]
        public string PostalCodeExtended { get; set; }

        [DataMember]
        public string DeliveryPoint { get; set; }

        [DataMember]
        public string CheckDigit { get; set; }

        [DataMember]
        public string CountryCode { get; set; }

        [DataMember]
        public string AddressType { get; set; }

        /// <summary>
        /// IsCMRA and IsValid are plain bools, so a payload that omits them deserializes as false
        /// rather than as unknown.
        /// </summary>
        [DataMember]
        public bool IsCMRA { get; set; }

        [DataMember]
        public string FootNote { get; set; }

        [DataMember]
        public string CarrierRoute { get; set; }

        [DataMember]
        public string CountyFIPS { get; set; }

        [DataMember]
        public bool IsValid { get; set; }

        [DataMember]
        public string DeliveryType { get; set; }
    }

    /// <summary>
    /// Outcome of one step, identified by the integer ResultProvider and ResultType; AddressResult
    /// uses this same shape for both its validation and its geocode entries.
    /// </summary>
    [DataContract]
    public class AddressProcessResult
    {
        [DataMember]
        public AddressCleansed Address { get; set; }

        [DataMember]
        public GeocodeResult LatLong { get; set; }

        [DataMember]
        public int ResultProvider { get; set; }

        [DataMember]
        public int ResultType { get; set; }

        [DataMember]
        public bool IsValid { get; set; }

        [DataMember]
        public System.DateTime ResultDate { get; set; }

        /// <summary>
        /// Refers back to this same type, so results can form a tree; it stays null unless a
        /// producer assigns a list.
        /// </summary>
        [DataMember]
        public List<AddressProcessResult> SubResults { get; set; }

        [DataMember]
        public string ResultProviderVersion { get; set; }

        [DataMember]
        public string ResultCode { get; set; }

        [DataMember]
        public string StatusCode { get; set; }

        [DataMember]
        public string DPVFootnotes { get; set; }

        /// <summary>
        /// A char, so an unset value reads as '\0' rather than null.
        /// </summary>
        [DataMember]
        public char DPVResult { get; set; }

        [DataMember]
        public double TopScore { get; set; }

        [DataMember]
        public string MethodCode { get; set; }

        [DataMember]
        public string ResultDescription { get; set; }
    }

    /// <summary>
    /// Input to ValidateAndGeocode: the raw address, the integer Validator and Geocoder selectors,
    /// and two optional flags.
    /// </summary>
    [DataContract]
    public class AddressRequest : ICountry
    {
        /// <summary>
        /// IsRequired makes deserialization fail when the member is missing from the body, so
        /// Address, Validator and Geocoder must always be sent, even when a selector is 0.
        /// </summary>
        [DataMember(IsRequired = true)]
        public Address Address { get; set; }

        [DataMember(IsRequired = true)]
        public int Validator { get; set; }

        [DataMember(IsRequired = true)]
        public int Geocoder { get; set; }

        /// <summary>
        /// Optional flags: when the body omits them they stay false.
        /// </summary>
        [DataMember(IsRequired = false)]
        public bool ValidateSuite { get; set; }

        [DataMember(IsRequired = false)]
        public bool IdentifyRooftopLatLongs { get; set; }

        /// <summary>
        /// Not serialized and has no setter; it reads Address.CountryCode to satisfy ICountry, so
        /// Address must be non-null or the getter throws NullReferenceException.
        /// </summary>
        [IgnoreDataMember]
        public string CountryCode
        {
            get { return Address.CountryCode; }
        }
    }

    /// <summary>
    /// Reply to ValidateAndGeocode: the Validator and Geocoder selectors, the resulting cleansed
    /// address and coordinates, the per-step result lists, and separate error text for validation,
    /// for geocoding and for the call as a whole.
    /// </summary>
    [DataContract]
    public class AddressResult
    {
        [DataMember]
        public AddressCleansed Address { get; set; }

        [DataMember]
        public GeocodeResult LatLong { get; set; }

        [DataMember]
        public int Validator { get; set; }

        [DataMember]
        public int Geocoder { get; set; }

        [DataMember]
        public List<AddressProcessResult> ValidateResultList { get; set; }

        [DataMember]
        public List<AddressProcessResult> GeocodeResultList { get; set; }

        [DataMember]
        public string ValidateErrorString { get; set; }

        [DataMember]
        public string GeocodeErrorString { get; set; }

        [DataMember]
        public string ErrorMessage { get; set; }
    }

    [DataContract]
    public class CityStateResult : ICountry
    {
        [DataMember]
        public string CountryCode { get; set; }

        [DataMember]
        public string PostalCode { get; set; }

        [DataMember]
        public string City { get; set; }

        [DataMember]
        public string State { get; set; }
    }

    /// <summary>
    /// All three members are required, so the PostalCodeExtended key must appear in the body even
    /// when a caller has only a base code.
    /// </summary>
    [DataContract]
    public class GeocodeRequest : ICountry
    {
        [DataMember(IsRequired = true)]
        public string CountryCode { get; set; }

        [DataMember(IsRequired = true)]
        public string PostalCode { get; set; }

        [DataMember(IsRequired = true)]
        public string PostalCodeExtended { get; set; }
    }

    /// <summary>
    /// Coordinates are decimal rather than double; an unset result reads as 0, 0 with LatLongSource
    /// '\0'.
    /// </summary>
    [DataContract]
    public class GeocodeResult
    {
        [DataMember]
        public decimal Latitude { get; set; }

        [DataMember]
        public char LatLongSource { get; set; }

        [DataMember]
        public decimal Longitude { get; set; }
    }

    /// <summary>
    /// Reply of ParseAddress: it has the same split street fields as AddressCleansed but no
    /// validation flags, and it does not implement ICountry even though it has a CountryCode.
    /// </summary>
    [DataContract]
    public class ParsedAddress
    {
        [DataMember]
        public string City { get; set; }

        [DataMember]
        public string CountryCode { get; set; }

        [DataMember]
        public string PostalCode { get; set; }

        [DataMember]
        public string PostalCodeExtended { get; set; }

        [DataMember]
        public string StateProvince { get; set; }

        [DataMember]
        public string StreetAddress { get; set; }

        [DataMember]
        public string StreetName { get; set; }

        [DataMember]
        public string StreetNumber { get; set; }

        [DataMember]
        public string StreetPostDir { get; set; }

        [DataMember]
        public string StreetPreDir { get; set; }

        [DataMember]
        public string StreetSuffix { get; set; }

        [DataMember]
        public string UnitNumber { get; set; }

        [DataMember]
        public string UnitType { get; set; }
    }

    [DataContract]
    public class PostalCodeRequest : ICountry
    {
        [DataMember]
        public string CountryCode { get; set; }

        [DataMember]
        public string PostalCode { get; set; }
    }

    /// <summary>
    /// Takes many codes as an array, while PostalCodeValidateResult reports back one string each
    /// for the list, the bad codes and the duplicates.
    /// </summary>
    [DataContract]
    public class PostalCodeValidateRequest : ICountry
    {
        [DataMember]
        public string CountryCode { get; set; }

        [DataMember]
        public string[] PostalCodes { get; set; }
    }

    [DataContract]
    public class PostalCodeValidateResult
    {
        [DataMember]
        public string PostalCodeList { get; set; }

        [DataMember]
        public string PostalCodeListBad { get; set; }

        [DataMember]
        public string PostalCodeListDuplicate { get; set; }

        [DataMember]
        public string ErrorMessage { get; set; }
    }

    [DataContract]
    public class StreetDataRequest : ICountry
    {
        [DataMember]
        public string StreetName { get; set; }

        [DataMember]
        public string PostalCode { get; set; }

        [DataMember]
        public string CountryCode { get; set; }
    }

    /// <summary>
    /// Echoes the three lookup keys of StreetDataRequest and holds a list of StreetRange rows; the
    /// list is null unless it is assigned.
    /// </summary>
    [DataContract]
    public class StreetDataResult
    {
        [DataMember]
        public string StreetName { get; set; }

        [DataMember]
        public string PostalCode { get; set; }

        [DataMember]
        public string CountryCode { get; set; }

        [DataMember]
        public List<StreetRange> StreetRangeList { get; set; }
    }

    /// <summary>
    /// Low and high bounds and odd-even markers are all strings, so any numeric comparison or
    /// ordering of them is left to the consumer.
    /// </summary>
    [DataContract]
    public class StreetRange
    {
        [DataMember]
        public string AddressType { get; set; }

        [DataMember]
        public string CarrierRoute { get; set; }

        [DataMember]
        public string Company { get; set; }

        [DataMember]
        public string CountyFips { get; set; }

        [DataMember]
        public string StreetName { get; set; }

        [DataMember]
        public string StreetNumberHigh { get; set; }

        [DataMember]
        public string StreetNumberLow { get; set; }

        [DataMember]
        public string StreetNumberOddEven { get; set; }

        [DataMember]
        public string StreetPostDir { get; set; }

        [DataMember]
        public string StreetPreDir { get; set; }

        [DataMember]
        public string StreetSuffix { get; set; }

        [DataMember]
        public string UnitNumberHigh { get; set; }

        [DataMember]
        public string UnitNumberLow { get; set; }

        [DataMember]
        public string UnitNumberOddEven { get; set; }

        [DataMember]
        public string UnitType { get; set; }

        [DataMember]
        public string Zip4High { get; set; }

        [DataMember]
        public string Zip4Low { get; set; }

        [DataMember]
        public string ZipCode { get; set; }
    }
}
