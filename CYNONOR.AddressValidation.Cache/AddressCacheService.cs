/*
 * Reads and stores address processing results in a cache, under a key built from the provider and
 * the address fields. A lookup returns a stored result only while it is younger than the
 * configured number of days, and it removes entries that are older. Saving adds an entry only when
 * none exists for the key. The same day count is also set as an absolute expiration inside the
 * cache. The cache comes either from the shared manager or from the constructor argument.
 */
using System;
using Microsoft.Practices.EnterpriseLibrary.Caching;
using Microsoft.Practices.EnterpriseLibrary.Caching.BackingStores;
using Microsoft.Practices.EnterpriseLibrary.Caching.Expirations;
using Microsoft.Practices.EnterpriseLibrary.Caching.Scavenging;
using Microsoft.Practices.EnterpriseLibrary.Caching.Database;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation.Cache
{
    public class AddressCacheService: IAddressCacheService
    {
        readonly ICacheManager _database;
        static object _lock = new object();

        public AddressProcessResult GetCachedResult(ResultProvider ResultProvider, IAddress Address)
        {
            string Key = AddressKeyService.GetKey(ResultProvider, Address);
            AddressProcessResult Result = null;
            // The "as" cast gives null both for a missing key and for an item of another type, and
            // both count as a miss.
            CachedAddress Data = _database.GetData(Key) as CachedAddress;
            if (Data != null)
            {
                // Age is checked against the stored ResultDate, so an entry the cache still holds
                // is dropped once it is past the configured days.
                if(Data.IsExpired())
                {
                    _database.Remove(Key);
                }else
                {
                    Result = Data.Result;
                }
            }

            return Result;
        }

        public void SaveCachedResult(ResultProvider ResultProvider, IAddress Address, AddressProcessResult Result)
        {
            // With a setting of 30, the new entry gets an absolute expiration 30 days from now.
            int AddressCacheExpirationDays = Convert.ToInt32(AddressValidationConfig.GetSetting("AddressCacheExpirationDays"));
            string Key = AddressKeyService.GetKey(ResultProvider, Address);
            // An existing entry is never replaced, so an earlier result stays until it expires.
            if (_database.GetData(Key) ==  null)
            {
                lock (_lock)
                {
                    // save result
                    _database.Add(
                        AddressKeyService.GetKey(ResultProvider, Address),
                        new CachedAddress() { ResultProvider = ResultProvider, Address = Address, Result = Result, ResultDate = DateTime.Now },
                        CacheItemPriority.Normal,
                        null,
                        new AbsoluteTime(new TimeSpan(AddressCacheExpirationDays, 0, 0, 0))
                        );
                }
            }
        }

        public AddressCacheService(ICacheManager Database)
        {
            _database = Database;
        }

        public AddressCacheService()
        {
            _database = AddressCacheDatabaseManager.GetDatabase();
        }
    }
}
