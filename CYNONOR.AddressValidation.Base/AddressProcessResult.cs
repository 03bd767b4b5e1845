/*
 * Packages the outcome of one validation or geocoding call: the cleansed address, a coordinate,
 * the provider that produced it, status codes and a score. Results nest through SubResults, so
 * per-provider results can sit beneath a combined one. The enums below are data contracts
 * serialized by member name. ResultProvider's numbers also serve as the tokens in the
 * provider-order settings read by AddressValidationConfig.
 */
namespace CYNONOR.AddressValidation.Base
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.Serialization;


    [DataContract]
    [Serializable]
    public class AddressProcessResult
    {
        /// <summary>
        /// Address and LatLong are created eagerly so a new result can be filled in without null
        /// checks; deserialized instances skip these initializers, and the setters accept null.
        /// </summary>
        private AddressCleansed _address = new AddressCleansed();
        private LatLong _latLong = new LatLong();
        private ResultProvider _resultProvider = ResultProvider.None;
        /// <summary>
        /// Left at default(ResultType), which is 0 and matches neither member, until a caller sets
        /// it.
        /// </summary>
        private ResultType _resultType;
        private bool _isValid = false;
        /// <summary>
        /// Local time taken when the object is constructed, not when the work finishes.
        /// </summary>
        private DateTime _resultDate = DateTime.Now;
        /// <summary>
        /// A result can hold further results of the same type, forming a tree; the default is an
        /// empty list, not null.
        /// </summary>
        private List<AddressProcessResult> _subResults = new List<AddressProcessResult>();
        /// <summary>
        /// The only string field without an initializer, so it reads null until set.
        /// </summary>
        private string _resultProviderVersion;
        private string _resultCode = string.Empty;
        private string _statusCode = string.Empty;
        private string _dpvFootnotes = string.Empty;
        /// <summary>
        /// Initialized to None explicitly because default(DPVResult) is 0, which is not one of its
        /// members.
        /// </summary>
        private DPVResult _dpvResult = DPVResult.None;
        private double _topScore = 0;
        private string _methodCode = string.Empty;
        private string _resultDescription = string.Empty;

        [DataMember(Name = "Address")]
        public AddressCleansed Address 
        { 
            get { return _address; }
            set { _address = value; }
        }

        [DataMember(Name = "LatLong")]
        public LatLong LatLong
        {
            get { return _latLong; }
            set { _latLong = value; }
        }

        [DataMember(Name = "ResultProvider")]
        public ResultProvider ResultProvider
        {
            get { return _resultProvider; }
            set { _resultProvider = value; }
        }

        [DataMember(Name = "ResultType")]
        public ResultType ResultType
        {
            get { return _resultType; }
            set { _resultType = value; }
        }

        [DataMember(Name="IsValid")]
        public bool IsValid
        {
            get { return _isValid; }
            set { _isValid = value; }
        }

        [DataMember(Name="ResultDate")]
        public DateTime ResultDate
        {
            get { return _resultDate; }
            set { _resultDate = value; }
        }

        [DataMember(Name="SubResults")]
        public List<AddressProcessResult> SubResults
        {
            get { return _subResults; }
            set { _subResults = value; }
        }
         
        [DataMember(Name="ResultProviderVersion")]
        public string ResultProviderVersion
        {
            get { return _resultProviderVersion; }
            set { _resultProviderVersion = value; }
        }

        [DataMember(Name = "ResultCode")]
        public string ResultCode
        {
            get { return _resultCode; }
            set { _resultCode = value; }
        }

        [DataMember(Name = "StatusCode")]
        public string StatusCode
        {
            get { return _statusCode; }
            set { _statusCode = value; }
        }

        [DataMember(Name = "DPVFootnotes")]
        public string DPVFootnotes
        {
            get { return _dpvFootnotes; }
            set { _dpvFootnotes = value; }
        }

        [DataMember(Name = "DPVResult")]
        public DPVResult DPVResult
        {
            get { return _dpvResult; }
            set { _dpvResult = value; }
        }

        [DataMember(Name = "TopScore")]
        public double TopScore
        {
            get { return _topScore; }
            set { _topScore = value; }
        }

        [DataMember(Name = "MethodCode")]
        public string MethodCode
        {
            get { return _methodCode; }
            set { _methodCode = value; }
        }

        [DataMember(Name="ResultDescription")]
        public string ResultDescription
        {
            get { return _resultDescription; }
            set { _resultDescription = value; }
        }
    }

    [DataContract]
    public enum ResultType
    {
        [EnumMember]
        AddressValidation = 1,
        [EnumMember]
        AddressGeocode = 2
    }

    /// <summary>
    /// These numbers are what ResultProviderOrderGet parses from configuration, so renumbering a
    /// member changes what existing settings mean; IsBetterThan ranks providers by list position,
    /// not by these values.
    /// </summary>
    [DataContract]
    public enum ResultProvider
    {
        [EnumMember]
        None = 0,
        [EnumMember]
        MapPointWebService = 1,
        [EnumMember]
        MapPointDesktop = 2,
        [EnumMember]
        Melissa=3,
        [EnumMember]
        FENTARO=4,
        [EnumMember]
        DOTS=5,
        [EnumMember]
        Composite=6,
        [EnumMember]
        BingMaps=7,
        [EnumMember]
        EsriNALocator=8,
        [EnumMember]
        Google=9
    }

    /// <summary>
    /// None is 32 rather than 0, so a field gets this value only through an explicit initializer,
    /// as in AddressProcessResult.
    /// </summary>
    [DataContract]
    public enum DPVResult
    {
        [EnumMember]
        None=32,
        [EnumMember]
        PrimaryAndSecondaryAddressValidated=89,
        [EnumMember]
        SecondaryAddressInfoMissing=68,
        [EnumMember]
        SecondaryAddressInfoIncorrect=83,
        [EnumMember]
        PrimaryAndSecondaryAddressNotValidated=78
    }
}
