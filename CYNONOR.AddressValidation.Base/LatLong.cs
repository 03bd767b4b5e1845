/*
 * Serializable coordinate that records where it came from. DistanceTo delegates to LatLongLibrary
 * and returns miles. IsBetterThan compares the two LatLongSource values through the ranking in
 * ExtensionMethods, where User ranks best and None worst.
 */
namespace CYNONOR.AddressValidation.Base
{
    using System;
    using System.Runtime.Serialization;

    /// <summary>
    /// The explicit contract namespace is part of the serialized form; changing it stops data
    /// written under it from matching this type.
    /// </summary>
    [DataContract(Namespace = "http://schemas.datacontract.org/2004/07/CYNONOR.AddressValidation.LatLong")]
    [Serializable]
    public class LatLong : ILatLong
    {
        private decimal _latitude = 0;
        private decimal _longitude = 0;
        private LatLongSource _latLongSource = LatLongSource.None;

        public LatLong()
        {
        }

        /// <summary>
        /// Sets only the coordinates; LatLongSource stays None.
        /// </summary>
        public LatLong(decimal Latitude, decimal Longitude)
        {
            this._latitude = Latitude;
            this._longitude = Longitude;
        }

        [DataMember(Name = "Latitude")]
        public decimal Latitude
        {
            get { return _latitude; }
            set { _latitude = value; }
        }

        [DataMember(Name = "Longitude")]
        public decimal Longitude
        {
            get { return _longitude; }
            set { _longitude = value; }
        }

        [DataMember(Name = "LatLongSource")]
        public LatLongSource LatLongSource
        {
            get { return _latLongSource; }
            set { _latLongSource = value; }
        }

        /// <summary>
        /// Distance to another LatLong
        /// </summary>
        public double DistanceTo(ILatLong LatLong)
        {
            return LatLongLibrary.DistanceCalculate(this, LatLong);
        }

        /// <summary>
        /// Determines whether the current LatLongSource is better than that of another LatLong
        /// </summary>
        public bool IsBetterThan(LatLong LatLong)
        {
            // Returns false when both sources are equal; a null argument throws.
            return this.LatLongSource.IsBetterThan(LatLong.LatLongSource);
        }
    }

    /// <summary>
    /// The ranking is fixed by a switch on each member, not by these numbers, so renumbering leaves
    /// the order unchanged.
    /// </summary>
    [DataContract]
    public enum LatLongSource
    {
        [EnumMember]
        None = 78,
        [EnumMember]
        Other = 79,
        [EnumMember]
        PostalCode = 80,
        [EnumMember]
        Address = 65,
        [EnumMember]
        User = 85,
        [EnumMember]
        Rooftop = 82
    }    
}
