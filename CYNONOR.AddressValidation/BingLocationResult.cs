/*
 * Plain classes that a serializer can fill by matching the lowercase property names of a location
 * response: an envelope of status fields and resource sets, each holding location entries with an
 * address, a confidence, match codes and geocode points. GeocodePoint adds a numeric accuracy
 * score on top of the type and coordinates it inherits from BingPoint.
 */
using System;
using System.Linq;

namespace CYNONOR.AddressValidation
{
    public class BingLocationResult
    {
        /// <summary>
        /// Each resource set carries its own estimated total alongside its array of locations.
        /// </summary>
        public ResourceSet[] resourceSets { get; set; }
        public int statusCode { get; set; }
        public string statusDescription { get; set; }

        public class ResourceSet
        {
            public int estimatedTotal { get; set; }
            public BingLocation[] resources { get; set; }
        }
    }

    public class BingLocation
    {
        public string name { get; set; }
        public GeocodePoint point { get; set; }
        public string entityType { get; set; }
        public Address address { get; set; }
        public string confidence { get; set; }
        public string[] matchCodes { get; set; }       
        /// <summary>
        /// Each point carries its own calculation method and usage types, so GetScore can rank the
        /// points of one location against each other.
        /// </summary>
        public GeocodePoint[] geocodePoints { get; set; }

        public class Address
        {            
            public string addressLine { get; set; }
            public string locality { get; set; }
            public string neighborhood { get; set; }
            public string adminDistrict { get; set; }
            public string adminDistrict2 { get; set; }
            public string formattedAddress { get; set; }
            public string postalCode { get; set; }
            public string countryRegion { get; set; }
            public string countryRegion2 { get; set; }
            public string landmark { get; set; }
        }

        /// <summary>
        /// Inherits the type and coordinates array from BingPoint and adds a separate string point
        /// property.
        /// </summary>
        public class GeocodePoint : BingPoint
        {          
            public string point { get; set; }            
            public string calculationMethod { get; set; }
            public string[] usageTypes { get; set; }
            public string[] matchCodes { get; set; }

            /// <summary>
            /// Calculates a numeric "score" for the accuracy of the coordinates
            /// </summary>
            /// <returns>A double from 1.0 to 4.5, with lower values being more accurate</returns>
            public double GetScore()
            {
                // The starting value never survives, because the default branch below assigns 4 to
                // any unlisted method.
                double score = double.MaxValue;

                // A null calculationMethod matches no case and lands in default, scoring 4.
                switch (calculationMethod)
                {
                    case "Rooftop":
                        score = 1;
                        break;
                    case "InterpolationOffset":
                        score = 2;
                        break;
                    case "Interpolation":
                        score = 3;
                        break;
                    default:
                        score = 4;
                        break;
                }

                // Contains on a string array comes from System.Linq. The null check lets points
                // without usage types skip the penalty. Example: "Interpolation" with usage types
                // containing "Route" gives 3 + .5 = 3.5.
                if (usageTypes != null && usageTypes.Contains("Route"))
                {
                    score += .5;
                }

                return score;
            }
        }
    }

    /// <summary>
    /// Shared by geocode points and by route legs as a bare type plus coordinates.
    /// </summary>
    public class BingPoint
    {
        public string type { get; set; }
        public decimal[] coordinates { get; set; }
    }
}
