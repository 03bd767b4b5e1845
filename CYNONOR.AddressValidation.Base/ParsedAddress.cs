/*
 * Carries an address already split into street parts, unit and locality, and implements IAddress
 * so it can go straight to a validator or geocoder. Unlike AddressCleansed, its auto-properties
 * have no initializers, so unset parts read null rather than empty strings.
 */
namespace CYNONOR.AddressValidation.Base
{
    using System;
    using System.Runtime.Serialization;

    [DataContract]
    [Serializable]
    public class ParsedAddress : IAddress
    {
        /// <summary>
        /// StreetAddress and the split-out street parts are independent properties; nothing here
        /// keeps them consistent with each other.
        /// </summary>
        [DataMember(Name="StreetAddress")]
        public string StreetAddress { get; set; }

        [DataMember(Name="StreetNumber")]
        public string StreetNumber { get; set; }

        [DataMember(Name = "StreetPreDir")]
        public string StreetPreDir { get; set; }

        [DataMember(Name = "StreetName")]
        public string StreetName { get; set; }

        [DataMember(Name="StreetSuffix")]
        public string StreetSuffix { get; set; }

        [DataMember(Name = "StreetPostDir")]
        public string StreetPostDir { get; set; }

        [DataMember(Name = "UnitType")]
        public string UnitType { get; set; }

        [DataMember(Name = "UnitNumber")]
        public string UnitNumber { get; set; }

        [DataMember(Name = "City")]
        public string City { get; set; }

        [DataMember(Name = "StateProvince")]
        public string StateProvince { get; set; }

        [DataMember(Name="PostalCode")]
        public string PostalCode { get; set; }

        [DataMember(Name="PostalCodeExtended")]
        public string PostalCodeExtended { get; set; }

        [DataMember(Name = "CountryCode")]
        public string CountryCode { get; set; }
    }
}
