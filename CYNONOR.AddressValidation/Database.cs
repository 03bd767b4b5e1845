/*
 * Reads the geography connection string from application configuration on each access, with no
 * caching.
 */
using System.Configuration;

namespace CYNONOR.AddressValidation
{
    internal static class Database
    {
        public static string GeographyConnection
        {
            get { return ConfigurationManager.ConnectionStrings["Geography.Connection"].ConnectionString; }
        }
    }
}
