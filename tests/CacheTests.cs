/*
 * Tests of the address result cache. AddressCacheService stores a result under a key that
 * AddressKeyService builds from the provider and the address. A later lookup with the same pair
 * returns it, and entries whose ResultDate is too old are dropped on read.
 * AddressCacheDatabaseManager clears the shared store. Two tests put a new Guid in the street so
 * their keys cannot collide with entries other tests leave in the shared cache.
 */
using System;
using CYNONOR.AddressValidation.Base;
using CYNONOR.AddressValidation.Cache;
using Microsoft.Practices.EnterpriseLibrary.Caching;
using Xunit;

namespace Geography.Tests
{
    public class CacheTests
    {
        static AddressCleansed Address(string street) => new AddressCleansed { StreetAddress = street, City = "Springfield", StateProvince = "IL", PostalCode = "62701", CountryCode = "US" };

        [Fact]
        public void A_saved_result_is_found_again_and_the_first_one_for_a_key_is_kept()
        {
            var cache = new AddressCacheService();
            var address = Address("1 Cache St " + Guid.NewGuid());
            var first = new AddressProcessResult { IsValid = true };

            cache.SaveCachedResult(ResultProvider.Google, address, first);
            // The second save for the same provider and address is expected to be ignored, so the
            // lookup still returns the first object by reference.
            cache.SaveCachedResult(ResultProvider.Google, address, new AddressProcessResult());

            Assert.Same(first, cache.GetCachedResult(ResultProvider.Google, address));
            Assert.Null(cache.GetCachedResult(ResultProvider.BingMaps, address));
        }

        [Fact]
        public void An_entry_older_than_the_expiration_setting_is_dropped()
        {
            var manager = CacheFactory.GetCacheManager();
            var address = Address("2 Old St " + Guid.NewGuid());
            var key = AddressKeyService.GetKey(ResultProvider.Google, address);
            // The entry is written straight through the cache manager with a ResultDate 31 days
            // back, skipping the service's save. This leaves the service's age check on read to
            // decide.
            manager.Add(key, new CachedAddress { ResultDate = DateTime.Now.AddDays(-31), Result = new AddressProcessResult() }, CacheItemPriority.Normal, null);

            // The read returns null and, as the next assertion shows, also removes the entry from
            // the manager itself.
            Assert.Null(new AddressCacheService(manager).GetCachedResult(ResultProvider.Google, address));
            Assert.Null(manager.GetData(key));
        }

        [Fact]
        public void PurgeDatabase_empties_the_shared_cache()
        {
            new AddressCacheService().SaveCachedResult(ResultProvider.Google, Address("3 Purge St"), new AddressProcessResult());

            // PurgeDatabase is static and clears the store that the AddressCacheService instances
            // share, so it also removes entries saved by other tests.
            AddressCacheDatabaseManager.PurgeDatabase();

            Assert.Equal(0, AddressCacheDatabaseManager.GetDatabase().Count);
        }
    }
}
