/*
 * Minimal address fields that validators and geocoders accept; AddressCleansed and ParsedAddress
 * both implement it.
 */
namespace CYNONOR.AddressValidation.Base
{
    public interface IAddress
    {
        string StreetAddress { get; set; }
        string City { get; set; }
        string StateProvince { get; set; }
        string PostalCode { get; set; }
        string PostalCodeExtended { get; set; }
        string CountryCode { get; set; }
    }    
}
