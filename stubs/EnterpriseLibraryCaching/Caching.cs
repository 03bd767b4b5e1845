// Stand-in for Enterprise Library Caching (not served here): the members that
// CYNONOR.AddressValidation.Cache calls. Items are kept in memory and dropped once expired.
using System;
using System.Collections.Concurrent;
using System.Linq;
using Microsoft.Practices.EnterpriseLibrary.Caching.BackingStores;
using Microsoft.Practices.EnterpriseLibrary.Caching.Expirations;
using Microsoft.Practices.EnterpriseLibrary.Caching.Scavenging;

namespace Microsoft.Practices.EnterpriseLibrary.Caching
{
    public enum CacheItemPriority { None, Low, Normal, High, NotRemovable }

    public interface ICacheItemRefreshAction { }

    public interface ICacheManager
    {
        int Count { get; }
        void Add(string key, object value, CacheItemPriority scavengingPriority, ICacheItemRefreshAction refreshAction, params ICacheItemExpiration[] expirations);
        object GetData(string key);
        void Remove(string key);
        void Flush();
    }

    public static class CacheFactory
    {
        /// <summary>
        /// This stub always hands out one shared in-memory manager, unlike Enterprise Library,
        /// whose default manager is built from configuration.
        /// </summary>
        static readonly Lazy<ICacheManager> _default = new Lazy<ICacheManager>(() => new CacheManager(new InMemoryBackingStore()));

        public static ICacheManager GetCacheManager() => _default.Value;
    }

    public class CacheManager : ICacheManager
    {
        readonly InMemoryBackingStore _store;

        public CacheManager(InMemoryBackingStore store) { _store = store; }

        public int Count { get { ExpirationScavenger.Scavenge(_store); return _store.Items.Count; } }

        /// <summary>
        /// This stub ignores the priority and refresh action: items are never scavenged by priority
        /// or refreshed, unlike Enterprise Library, which scavenges items by priority when the
        /// cache grows past its limit and calls the refresh action when an item is removed.
        /// </summary>
        public void Add(string key, object value, CacheItemPriority scavengingPriority, ICacheItemRefreshAction refreshAction, params ICacheItemExpiration[] expirations)
        {
            _store.Items[key] = new CacheItem(value, expirations ?? new ICacheItemExpiration[0]);
        }

        public object GetData(string key)
        {
            if (!_store.Items.TryGetValue(key, out var item)) return null;
            if (item.HasExpired()) { Remove(key); return null; }
            return item.Value;
        }

        public void Remove(string key) => _store.Items.TryRemove(key, out _);

        public void Flush() => _store.Items.Clear();
    }
}

namespace Microsoft.Practices.EnterpriseLibrary.Caching.Expirations
{
    public interface ICacheItemExpiration
    {
        bool HasExpired();
    }

    /// <summary>Expires at a fixed time, given as a span from now.</summary>
    public class AbsoluteTime : ICacheItemExpiration
    {
        readonly DateTime _expires;

        public AbsoluteTime(TimeSpan timeFromNow) { _expires = DateTime.Now.Add(timeFromNow); }

        public bool HasExpired() => DateTime.Now >= _expires;
    }
}

namespace Microsoft.Practices.EnterpriseLibrary.Caching.BackingStores
{
    public class CacheItem
    {
        public CacheItem(object value, ICacheItemExpiration[] expirations) { Value = value; Expirations = expirations; }

        public object Value { get; }
        public ICacheItemExpiration[] Expirations { get; }

        public bool HasExpired() => Expirations.Any(e => e != null && e.HasExpired());
    }

    public class InMemoryBackingStore
    {
        public ConcurrentDictionary<string, CacheItem> Items { get; } = new ConcurrentDictionary<string, CacheItem>();
    }
}

namespace Microsoft.Practices.EnterpriseLibrary.Caching.Scavenging
{
    public static class ExpirationScavenger
    {
        public static void Scavenge(InMemoryBackingStore store)
        {
            foreach (var pair in store.Items.Where(p => p.Value.HasExpired()).ToList()) store.Items.TryRemove(pair.Key, out _);
        }
    }
}

namespace Microsoft.Practices.EnterpriseLibrary.Caching.Database
{
    // The callers import this namespace but use nothing from it: this stand-in keeps no database store.
    internal static class NoDatabaseStore { }
}
