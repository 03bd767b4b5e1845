using System;
using System.Runtime.Caching;

namespace CYNONOR.Data.Caching
{
    public interface ICacheService
    {
        /// <summary>Null when the key is absent or has expired.</summary>
        T Get<T>(string Key) where T : class;
        void Add(string Key, object Value, TimeSpan Expiration);
    }

    /// <summary>
    /// Keeps values in the process's memory cache, each for the given time from when it is added.
    /// </summary>
    public class InMemoryCacheService : ICacheService
    {
        public T Get<T>(string Key) where T : class
        {
            return MemoryCache.Default.Get(Key) as T;
        }

        public void Add(string Key, object Value, TimeSpan Expiration)
        {
            MemoryCache.Default.Set(Key, Value, DateTimeOffset.Now.Add(Expiration));
        }
    }
}
