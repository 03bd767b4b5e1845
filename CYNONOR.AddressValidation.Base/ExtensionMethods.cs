namespace CYNONOR.AddressValidation.Base
{
    using System;
    using System.Collections.Generic;

    public static class ExtensionMethods
    {
        /// <summary>
        /// Extension method for ResultProvider. Tells whether the current result provider is "better" than another result provider in a the passed in result provider list (to support heirarchy)
        /// </summary>
        public static bool IsBetterThan(this ResultProvider CurrentProvider, List<ResultProvider> ProviderOrder, ResultProvider ResultProvider)
        {
            bool retVal = false;

            // Any real provider beats None regardless of the list; otherwise a provider missing from
            // the list ranks below every listed one.
            if (CurrentProvider != ResultProvider.None && ResultProvider == ResultProvider.None)
            {
                retVal = true;
            }
            else if (ProviderOrder.Contains(CurrentProvider) &&
                (!ProviderOrder.Contains(ResultProvider) || ProviderOrder.IndexOf(CurrentProvider) < ProviderOrder.IndexOf(ResultProvider)))
            {
                retVal = true;
            }

            return retVal;
        }

        /// <summary>
        /// Extension method for LatLongSource. Tells whether the current LatLongSource is "better" than another LatLongSource
        /// </summary>
        public static bool IsBetterThan(this LatLongSource CurrentSource, LatLongSource LatLongSource)
        {
            // Lower rank is better, so equal sources give false.
            return LatLongSourceHierarchyValue(CurrentSource) < LatLongSourceHierarchyValue(LatLongSource);
        }

        /// <summary>
        /// Helper method to assign a rank to a  LatLongSource value
        /// </summary>
        private static int LatLongSourceHierarchyValue(LatLongSource Source)
        {
            // Any source not handled below keeps int.MaxValue and ranks worst of all.
            int retVal = int.MaxValue;
            switch (Source)
            {
                // Ranking best to worst: User, Rooftop, Address, PostalCode, Other, None.
                case LatLongSource.None:
                    retVal = 6;
                    break;
                case LatLongSource.Other:
                    retVal = 5;
                    break;
                case LatLongSource.PostalCode:
                    retVal = 4;
                    break;
                case LatLongSource.Address:
                    retVal = 3;
                    break;
                case LatLongSource.Rooftop:
                    retVal = 2;
                    break;
                case LatLongSource.User:
                    retVal = 1;
                    break;
            }

            return retVal;
        }
    }
}
