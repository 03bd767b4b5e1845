using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation
{
    /// <summary>
    /// Result package for an address cleanse (Validate and Geocode)
    /// </summary>
    [Serializable]
    public class AddressCleanseResult
    {
        /// <summary>
        /// Stays at the default provider value when no validator produced the result.
        /// </summary>
        private ResultProvider _validatedBy;
        /// <summary>
        /// The provider whose result was used for validation
        /// </summary>
        [DataMember]
        public ResultProvider ValidatedBy
        {
            get { return _validatedBy; }
            set { _validatedBy = value; }
        }

        /// <summary>
        /// Left at its default when no geocode result was valid, so check IsGeocoded before
        /// trusting it.
        /// </summary>
        private ResultProvider _geocodedBy;
        /// <summary>
        /// The provider whose result was used for geocoding
        /// </summary>
        [DataMember]
        public ResultProvider GeocodedBy
        {
            get { return _geocodedBy; }
            set { _geocodedBy = value; }
        }

        private bool _isValid;
        /// <summary>
        /// The validity of the address
        /// </summary>
        [DataMember]
        public bool IsValid
        {
            get { return _isValid; }
            set { _isValid = value; }
        }

        private bool _isGeocoded;
        /// <summary>
        /// The geocode status of the address
        /// </summary>
        [DataMember]
        public bool IsGeocoded
        {
            get { return _isGeocoded; }
            set { _isGeocoded = value; }
        }

        /// <summary>
        /// Starts as an empty list, so ValidateAndGeocode can add to it straight away;
        /// ValidateAndGeocode adds the validation result first and the geocode result second.
        /// </summary>
        private List<AddressProcessResult> _resultList = new List<AddressProcessResult>();
        /// <summary>
        /// The processing results
        /// </summary>
        [DataMember]
        public List<AddressProcessResult> ResultList
        {
            get { return _resultList; }
            set { _resultList = value; }
        }
        
        private AddressCleansed _address;
        /// <summary>
        /// The cleansed address
        /// </summary>
        [DataMember]
        public AddressCleansed Address
        {
            get { return _address; }
            set { _address = value; }
        }

        /// <summary>
        /// Starts as a new LatLong, so callers can read it without a null check; it is only
        /// replaced when a geocode result is valid.
        /// </summary>
        private LatLong _latLong = new LatLong();
        /// <summary>
        /// The lat/long of the address
        /// </summary>
        [DataMember]
        public LatLong LatLong
        {
            get { return _latLong; }
            set { _latLong = value; }
        }
    }
}
