/*
 * Reads the AddressValidation configuration section once into a static and exposes its key/value
 * settings. Two named settings hold comma-separated ResultProvider numbers, which become ordered
 * provider lists for validation and geocoding.
 */
namespace CYNONOR.AddressValidation.Base
{
    using System;
    using System.Collections.Generic;
    using System.Configuration;

    public class AddressValidationConfig : ConfigurationSection
    {
        private static AddressValidationConfig _config = (AddressValidationConfig)ConfigurationManager.GetSection("AddressValidation") ?? new AddressValidationConfig(); //We may or may not have app.config

        [ConfigurationCollection(typeof(KeyValueConfigurationCollection), AddItemName = "add", ClearItemsName = "clear", RemoveItemName = "remove")]
        [ConfigurationProperty("Settings", IsDefaultCollection = false)]
        public KeyValueConfigurationCollection Settings
        {
            get
            {
                return ((KeyValueConfigurationCollection)(base["Settings"]));
            }            
        }

        public static string GetSetting(string key)
        {
            // Returns null when the key is absent or the section has no Settings collection.
            return _config.Settings?[key]?.Value;
        }

        public static List<ResultProvider> ValidateProviderOrderGet()
        {
            string resultProviderOrder = GetSetting("ValidateProviderOrder");
            return ResultProviderOrderGet(resultProviderOrder);
        }

        public static List<ResultProvider> GeocodeProviderOrderGet()
        {
            string resultProviderOrder = GetSetting("GeocodeProviderOrder");
            return ResultProviderOrderGet(resultProviderOrder);
        }

        /// <summary>
        /// Turns a list such as "3,5,1" into Melissa, DOTS, MapPointWebService, keeping the given
        /// order; IsBetterThan treats earlier entries as better. Null or blank input yields an
        /// empty list.
        /// </summary>
        public static List<ResultProvider> ResultProviderOrderGet(string resultProviderOrder)
        {
            List<ResultProvider> retVal = new List<ResultProvider>();
            
            if (string.IsNullOrWhiteSpace(resultProviderOrder))
            {
                return retVal;
            }
            
            string[] resultProviderOrderValues = resultProviderOrder.Split(',');
            for (int i = 0; i < resultProviderOrderValues.Length; i++)
            {
                // Convert.ToInt32 tolerates spaces around a number but throws on empty or
                // non-numeric entries; a number with no matching member is cast unchanged.
                retVal.Add((ResultProvider)Convert.ToInt32(resultProviderOrderValues[i]));
            }

            return retVal;
        }
    }
}
