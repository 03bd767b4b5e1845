/*
 * Describes one postal code, returned in an array by IPostalCodeService.PostalCodeGet. Every
 * member is a string, including codes such as CountyFips and TimeZoneCode, so leading zeros and
 * formatting pass through serialization unchanged.
 */
namespace CYNONOR.Services.Geography.Core.Model
{
    using System.Runtime.Serialization;

    [DataContract]
    public class PostalCodeResult
    {
        /// <summary>
        /// Named ZipCode here, although the request side calls the same value PostalCode.
        /// </summary>
        [DataMember]
        public string ZipCode { get; set; }

        [DataMember]
        public string AreaCode { get; set; }

        [DataMember]
        public string Automation { get; set; }

        [DataMember]
        public string City { get; set; }

        [DataMember]
        public string CityAbbreviation { get; set; }

        [DataMember]
        public string CountyFips { get; set; }

        [DataMember]
        public string CountyName { get; set; }

        [DataMember]
        public string FacilityCode { get; set; }

        [DataMember]
        public string FinanceNumber { get; set; }

        [DataMember]
        public string Msa { get; set; }

        [DataMember]
        public string Pmsa { get; set; }

        [DataMember]
        public string State { get; set; }

        [DataMember]
        public string TimeZone { get; set; }

        [DataMember]
        public string TimeZoneCode { get; set; }

        [DataMember]
        public string ZipType { get; set; }
    }
}
