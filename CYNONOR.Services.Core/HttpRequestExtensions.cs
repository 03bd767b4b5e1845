using System;
using System.Linq;
using System.Net;

namespace CYNONOR.Services.Core
{
    public static class HttpRequestExtensions
    {
        /// <summary>
        /// Performs a case insensitive match on the key in the header collection
        /// </summary>
        /// <param name="headers"></param>
        /// <param name="key"></param>
        /// <returns></returns>
        public static string FindKey_CaseInsensitive(this WebHeaderCollection headers, string key)
        {
            // Returns the header name as stored in the collection, or null when no key matches;
            // the first match wins if several differ only by case.
            return headers.AllKeys.FirstOrDefault(k => String.Equals(key, k, StringComparison.InvariantCultureIgnoreCase));
        }
        /// <summary>
        /// This gets the value of a HTTP header from a case insensitive key match
        /// </summary>
        /// <param name="headers"></param>
        /// <param name="key"></param>
        /// <returns></returns>
        public static string GetValueByKey_CaseInsensitive(this WebHeaderCollection headers, string key)
        {
            string foundKey = headers.FindKey_CaseInsensitive(key);
            // A missing key gives null here, and a whitespace-only key is treated the same way, so
            // either case returns null rather than throwing.
            if (!String.IsNullOrWhiteSpace(foundKey))
            {
                return headers[foundKey];
            }

            return null;
        }
    }
}
