/*
 * Data-contract record of a street range. It holds one street's name and direction parts, and low
 * and high bounds for street number, unit number and Zip4. It also holds odd/even markers for the
 * number and unit ranges, plus carrier route, county code, company, address type and ZIP code. It
 * does not implement IAddress and carries no city or state, so it cannot be passed to the
 * validator or geocoder interfaces. Unlike the other records it is not marked [Serializable], so
 * only DataContract serialization applies.
 */
namespace CYNONOR.AddressValidation.Base
{
    using System.Runtime.Serialization;

    [DataContract]
    public class StreetRange
    {
        /// <summary>
        /// No field has an initializer, so every member reads null until set, and deserialization
        /// leaves missing members null too.
        /// </summary>
        private string _addressType;
        private string _carrierRoute;
        private string _company;
        /// <summary>
        /// The contract name here is CountyFips, while AddressCleansed uses CountyFIPS; because the
        /// names differ in case, copying between the two types has to map these members by hand.
        /// </summary>
        private string _countyFips;
        /// <summary>
        /// Each High/Low pair is stored as two strings; the class neither checks that Low does not
        /// exceed High nor compares them, and an ordinal string comparison would put "9" after
        /// "10".
        /// </summary>
        private string _zip4High;
        private string _zip4Low;
        private string _streetPostDir;
        private string _streetPreDir;
        private string _streetNumberHigh;
        private string _streetNumberLow;
        /// <summary>
        /// The odd/even markers are opaque strings; this class does not define their allowed
        /// values.
        /// </summary>
        private string _streetNumberOddEven;
        private string _streetName;
        private string _streetSuffix;
        private string _unitType;
        private string _unitNumberHigh;
        private string _unitNumberLow;
        private string _unitNumberOddEven;
        private string _zipCode;

        [DataMember(Name="AddressType")]
        public string AddressType
        {
            get { return _addressType; }
            set { _addressType = value; }
        }

        [DataMember(Name="CarrierRoute")]
        public string CarrierRoute
        {
            get { return _carrierRoute; }
            set { _carrierRoute = value; }
        }

        [DataMember(Name="Company")]
        public string Company
        {
            get { return _company; }
            set { _company = value; }
        }

        [DataMember(Name="CountyFips")]
        public string CountyFips
        {
            get { return _countyFips; }
            set { _countyFips = value; }
        }

        [DataMember(Name="Zip4High")]
        public string Zip4High
        {
            get { return _zip4High; }
            set { _zip4High = value; }
        }

        [DataMember(Name="Zip4Low")]
        public string Zip4Low
        {
            get { return _zip4Low; }
            set { _zip4Low = value; }
        }

        [DataMember(Name="StreetPostDir")]
        public string StreetPostDir
        {
            get { return _streetPostDir; }
            set { _streetPostDir = value; }
        }

        [DataMember(Name="StreetPreDir")]
        public string StreetPreDir
        {
            get { return _streetPreDir; }
            set { _streetPreDir = value; }
        }

        [DataMember(Name="StreetNumberHigh")]
        public string StreetNumberHigh
        {
            get { return _streetNumberHigh; }
            set { _streetNumberHigh = value; }
        }

        [DataMember(Name="StreetNumberLow")]
        public string StreetNumberLow
        {
            get { return _streetNumberLow; }
            set { _streetNumberLow = value; }
        }

        [DataMember(Name="StreetNumberOddEven")]
        public string StreetNumberOddEven
        {
            get { return _streetNumberOddEven; }
            set { _streetNumberOddEven = value; }
        }

        [DataMember(Name="StreetName")]
        public string StreetName
        {
            get { return _streetName; }
            set { _streetName = value; }
        }

        [DataMember(Name="StreetSuffix")]
        public string StreetSuffix
        {
            get { return _streetSuffix; }
            set { _streetSuffix = value; }
        }

        [DataMember(Name="UnitType")]
        public string UnitType
        {
            get { return _unitType; }
            set { _unitType = value; }
        }

        [DataMember(Name="UnitNumberHigh")]
        public string UnitNumberHigh
        {
            get { return _unitNumberHigh; }
            set { _unitNumberHigh = value; }
        }

        [DataMember(Name="UnitNumberLow")]
        public string UnitNumberLow
        {
            get { return _unitNumberLow; }
            set { _unitNumberLow = value; }
        }

        [DataMember(Name="UnitNumberOddEven")]
        public string UnitNumberOddEven
        {
            get { return _unitNumberOddEven; }
            set { _unitNumberOddEven = value; }
        }

        [DataMember(Name="ZipCode")]
        public string ZipCode
        {
            get { return _zipCode; }
            set { _zipCode = value; }
        }
    }
}
