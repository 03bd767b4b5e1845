/*
 * Holds a validated, split-apart address as a serializable record: street parts, unit, city,
 * state, postal codes, delivery and routing codes, plus flags. It implements IAddress, so it can
 * be handed back to a validator or geocoder, though only six of its members can be reached through
 * that interface. AddressProcessResult creates one eagerly for each result. Every string field
 * starts as an empty string, so code reading a freshly built instance sees "" rather than null;
 * DeliveryType is the exception.
 */
namespace CYNONOR.AddressValidation.Base
{
    using System;
    using System.Runtime.Serialization;

    /// <summary>
    /// Both attributes matter. DataContractSerializer reads the DataMember-marked properties.
    /// Formatters that honour [Serializable] copy the private fields directly, including the
    /// compiler's backing field for DeliveryType. Renaming a field therefore changes the binary
    /// form but not the data contract.
    /// </summary>
    [DataContract]
    [Serializable]
    public class AddressCleansed : IAddress
    {
        /// <summary>
        /// DataContractSerializer does not run these initializers when it deserializes, so a member
        /// absent from the incoming data stays null rather than becoming an empty string.
        /// </summary>
        private string _streetAddress = string.Empty;
        private string _streetNumber = string.Empty;
        private string _streetPreDir = string.Empty;
        private string _streetName = string.Empty;
        private string _streetSuffix = string.Empty;
        private string _streetPostDir = string.Empty;
        private string _unitType = string.Empty;
        private string _unitNumber = string.Empty;
        private string _city = string.Empty;
        private string _stateProvince = string.Empty;
        private string _postalCode = string.Empty;
        private string _postalCodeExtended = string.Empty;
        private string _deliveryPoint = string.Empty;
        private string _checkDigit = string.Empty;
        private string _countryCode = string.Empty;
        private string _addressType = string.Empty;
        /// <summary>
        /// _isCMRA and _isValid are plain flags that default to false; nothing in this class
        /// derives them from the other fields.
        /// </summary>
        private bool _isCMRA = false;
        private string _footNote = string.Empty;
        private string _carrierRoute = string.Empty;
        private string _countyFIPS = string.Empty;
        /// <summary>
        /// Separate from AddressProcessResult.IsValid; no code here keeps the two in step, so each
        /// must be set on its own.
        /// </summary>
        private bool _isValid = false;

        /// <summary>
        /// The setters store whatever they receive, null included, so the empty-string default
        /// holds only until a caller assigns null.
        /// </summary>
        [DataMember(Name = "StreetAddress")]
        public string StreetAddress
        {
            get { return _streetAddress; }
            set { _streetAddress = value; }
        }

        [DataMember(Name = "StreetNumber")]
        public string StreetNumber
        {
            get { return _streetNumber; }
            set { _streetNumber = value; }
        }

        [DataMember(Name = "StreetPreDir")]
        public string StreetPreDir
        {
            get { return _streetPreDir; }
            set { _streetPreDir = value; }
        }

        [DataMember(Name = "StreetName")]
        public string StreetName
        {
            get { return _streetName; }
            set { _streetName = value; }
        }

        [DataMember(Name = "StreetSuffix")]
        public string StreetSuffix
        {
            get { return _streetSuffix; }
            set { _streetSuffix = value; }
        }

        [DataMember(Name = "StreetPostDir")]
        public string StreetPostDir
        {
            get { return _streetPostDir; }
            set { _streetPostDir = value; }
        }

        [DataMember(Name = "UnitType")]
        public string UnitType
        {
            get { return _unitType; }
            set { _unitType = value; }
        }

        [DataMember(Name = "UnitNumber")]
        public string UnitNumber
        {
            get { return _unitNumber; }
            set { _unitNumber = value; }
        }

        [DataMember(Name = "City")]
        public string City
        {
            get { return _city; }
            set { _city = value; }
        }

        [DataMember(Name = "StateProvince")]
        public string StateProvince
        {
            get { return _stateProvince; }
            set { _stateProvince = value; }
        }

        [DataMember(Name = "PostalCode")]
        public string PostalCode
        {
            get { return _postalCode; }
            set { _postalCode = value; }
        }

        /// <summary>
        /// Kept apart from PostalCode; the type neither joins them nor checks their lengths.
        /// </summary>
        [DataMember(Name = "PostalCodeExtended")]
        public string PostalCodeExtended
        {
            get { return _postalCodeExtended; }            
            set { _postalCodeExtended = value; }
        }

        [DataMember(Name = "DeliveryPoint")]
        public string DeliveryPoint
        {
            get { return _deliveryPoint; }
            set { _deliveryPoint = value; }
        }

        [DataMember(Name = "CheckDigit")]
        public string CheckDigit
        {
            get { return _checkDigit; }
            set { _checkDigit = value; }
        }

        [DataMember(Name = "CountryCode")]
        public string CountryCode
        {
            get { return _countryCode; }
            set { _countryCode = value; }
        }

        [DataMember(Name = "AddressType")]
        public string AddressType
        {
            get { return _addressType; }
            set { _addressType = value; }
        }

        [DataMember(Name = "IsCMRA")]
        public bool IsCMRA
        {
            get { return _isCMRA; }
            set { _isCMRA = value; }
        }

        [DataMember(Name = "FootNote")]
        public string FootNote
        {
            get { return _footNote; }
            set { _footNote = value; }
        }

        [DataMember(Name = "CarrierRoute")]
        public string CarrierRoute
        {
            get { return _carrierRoute; }
            set { _carrierRoute = value; }
        }

        [DataMember(Name = "CountyFIPS")]
        public string CountyFIPS
        {
            get { return _countyFIPS; }
            set { _countyFIPS = value; }
        }

        [DataMember(Name = "IsValid")]
        public bool IsValid
        {
            get { return _isValid; }
            set { _isValid = value; }
        }

        /// <summary>
        /// Auto-property with no initializer, so unlike every other string here it starts as null.
        /// </summary>
        [DataMember(Name = "DeliveryType")]
        public string DeliveryType { get; set; }
    }
}
