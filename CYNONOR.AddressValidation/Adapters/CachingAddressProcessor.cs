/*
 * Puts an optional cache in front of an address lookup that subclasses supply. When the
 * EnableCaching setting is 'true' in any letter case, ValidateAndGeocode asks the shared cache
 * service for a result keyed by provider and address. On a miss it calls the subclass's
 * AddressFind and saves the result; with caching off it calls AddressFind directly. Subclasses set
 * _resultProvider in their constructors because it forms part of the cache key.
 */
using System;
using Newtonsoft.Json;
using CYNONOR.AddressValidation.Base;
using CYNONOR.AddressValidation.Cache;

namespace CYNONOR.AddressValidation.Adapters
{
    public abstract class CachingAddressProcessor : AddressProcessorBase
    {
        /// <summary>
        /// The field is static, so one cache service instance is shared by all subclasses and
        /// instances.
        /// </summary>
        private static IAddressCacheService _cacheService;

        protected ResultProvider _resultProvider;

        public override DateTime? GetExpirationDate()
        {
            return null;
        }

        public CachingAddressProcessor(string[] AllowedCountries) : base(AllowedCountries)
        {
            if (AddressValidationConfig.GetSetting("EnableCaching").ToLower() == "true")
                _cacheService = new AddressCacheService();
        }

        /// <summary>
        /// Makes a deep copy through a JSON round trip, so setting ResultType on the copy leaves
        /// cachedResult untouched.
        /// </summary>
        private AddressProcessResult CopyResult(AddressProcessResult Result)
        {
            string json = JsonConvert.SerializeObject(Result);
            return JsonConvert.DeserializeObject<AddressProcessResult>(json);
        }

        protected override AddressProcessResult ValidateAndGeocode(IAddress Address, ResultType ResultType)
        {
            if (AddressValidationConfig.GetSetting("EnableCaching").ToLower() == "true")
            {
                AddressProcessResult cachedResult = _cacheService.GetCachedResult(_resultProvider, Address);
                AddressProcessResult result = null;
                if (cachedResult == null)
                {
                    // Nulls are replaced before the lookup, and the same normalized address is
                    // then the save key; this also changes the caller's address object.
                    Address.StreetAddress = Address.StreetAddress ?? string.Empty;
                    Address.PostalCode = Address.PostalCode ?? string.Empty;
                    
                    result = AddressFind(Address, ResultType);
                    _cacheService.SaveCachedResult(_resultProvider, Address, result);
                }
                else
                {
                    result = CopyResult(cachedResult);
                    // A cached hit may have been stored under another result type, so the type of
                    // the current request is stamped on the copy.
                    result.ResultType = ResultType;
                }
                return result;
            }
            else
            {
                return AddressFind(Address, ResultType);
            }
        }
        protected abstract AddressProcessResult AddressFind(IAddress Address, ResultType AddressResultType);
    }
}
