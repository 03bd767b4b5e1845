/*
 * Contract for reading and saving cached address results for a given provider and address.
 */
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Cache
{
    public interface IAddressCacheService
    {
        AddressProcessResult GetCachedResult(ResultProvider ResultProvider, IAddress Address);
        void SaveCachedResult(ResultProvider ResultProvider, IAddress Address, AddressProcessResult Result);
    }
}
