using System;
using System.Web;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Cache
{
    public class AddressKeyService
    {
        public static string GetKey(ResultProvider ResultProvider, IAddress Address)
        {
            // Fields are joined with no separator and lowercased, so matching ignores case, and
            // different field splits producing the same text share a key.
            return (ResultProvider.ToString() + Address.StreetAddress + Address.City + Address.StateProvince + Address.PostalCode + Address.CountryCode).ToLower();
        }
    }
}
