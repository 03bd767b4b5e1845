/*
 * Serializable shapes for a route response, using the same envelope of status fields and resource
 * sets as the location result, but with route entries whose totals and legs describe travel
 * distance and duration.
 */
namespace CYNONOR.AddressValidation
{
    public class BingRouteResult
    {
        public ResourceSet[] resourceSets { get; set; }
        public int statusCode { get; set; }
        public string statusDescription { get; set; }

        public class ResourceSet
        {
            public int estimatedTotal { get; set; }
            public BingRoute[] resources { get; set; }
        }
    }

    public class BingRoute
    {
        /// <summary>
        /// The units are carried as strings, so travelDistance and travelDuration here and in each
        /// leg are in whatever units these name.
        /// </summary>
        public string distanceUnit { get; set; }
        public string durationUnit { get; set; }
        public double travelDistance { get; set; }
        public long travelDuration { get; set; }
        public long travelDurationTraffic { get; set; }
        public string trafficCongestion { get; set; }
        public string trafficDataUsed { get; set; }
        public RouteLeg[] routeLegs { get; set; }

        public class RouteLeg
        {
            public string description { get; set; }
            public double travelDistance { get; set; }
            public long travelDuration { get; set; }
            /// <summary>
            /// The actual start and end of each leg reuse BingPoint.
            /// </summary>
            public BingPoint actualStart { get; set; }
            public BingPoint actualEnd { get; set; }
        }
    }
}
