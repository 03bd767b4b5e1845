using System;
using System.Web;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Cache
{
    public class AddressKeyService
    {
        public static string GetKey(ResultProvider ResultProvider, IAddress Address)
        {
            // Fields are joined with a separator and lowercased, so matching ignores case, and
            // different field splits of the same text keep keys of their own.
            return string.Join("|", ResultProvider, Address.StreetAddress, Address.City, Address.StateProvince, Address.PostalCode, Address.CountryCode).ToLower();
        }
    }
}
