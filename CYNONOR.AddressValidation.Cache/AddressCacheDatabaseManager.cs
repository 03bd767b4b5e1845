/*
 * Keeps one shared cache manager for the whole process. It is created on the first GetDatabase
 * call and reused by every later call, and PurgeDatabase can empty it. Creating and purging the
 * cache each log an information entry with the object count. The logger for those entries is also
 * created on first use.
 */
using System;
using System.Web;
using System.Web.Hosting;
using System.Security.Principal;
using System.Configuration.Install;
using Microsoft.Practices.EnterpriseLibrary.Caching;
using Microsoft.Practices.EnterpriseLibrary.Caching.BackingStores;

namespace CYNONOR.AddressValidation.Cache
{
    public static class AddressCacheDatabaseManager
    {
        static AddressCacheLogger _logger;
        static ICacheManager _cacheManager;

        public static ICacheManager GetDatabase()
        {
            if (_cacheManager == null)
            {
                // With no name given, CacheFactory returns the default cache manager from
                // configuration. The count logged next covers any items already present when the
                // manager is created.
                _cacheManager = CacheFactory.GetCacheManager();
                Log("Information", string.Format("Database loaded ({0:n0} objects)", _cacheManager.Count), "");
            }
            return _cacheManager;
        }

        public static void PurgeDatabase()
        {
            ICacheManager cache = GetDatabase();
            // The count is read before Flush, because afterwards it would be zero. For example,
            // 1,200 items produce the entry "Database purged (1,200 objects)".
            int count = cache.Count;
            cache.Flush();
            Log("Information", string.Format("Database purged ({0:n0} objects)", count), "");
        }
        
        static void Log(string Severity, string Message, string Exception)
        {
            // Create the logger on first use and write the entry
            if (_logger == null)
            {
                _logger = new AddressCacheLogger();
            }
            _logger.Log(Severity, Message, Exception);
        }

        /// <summary>
        /// Returns the web application's physical path when running under hosting, and the
        /// process's current directory otherwise.
        /// </summary>
        static string GetRootFolder()
        {
            if (!String.IsNullOrEmpty(HostingEnvironment.ApplicationPhysicalPath))
            {
                // Web process
                return HostingEnvironment.ApplicationPhysicalPath;
            }
            return Environment.CurrentDirectory;
        }
    }
}
