/*
 * Models the JSON shape of a Google geocoding reply, with property names that match the response
 * keys so that Json.NET fills them without mapping attributes. GoogleAdapter reads the status and,
 * from the first result, its types, address components, geometry location and location type.
 */
namespace CYNONOR.AddressValidation.Adapters
{
    public class GoogleGeocodeResult
    {
        public Result[] results { get; set; }
        public string status { get; set; }

        public class Result
        {
            public AddressComponent[] address_components { get; set; }
            public string formatted_address { get; set; }
            public Geometry geometry { get; set; }
            public string[] types { get; set; }
            public string partial_match { get; set; }
        }

        public class AddressComponent
        {
            public string long_name { get; set; }
            public string short_name { get; set; }
            public string[] types { get; set; }

        }

        public class Geometry
        {
            public Location location { get; set; }
            /// <summary>
            /// GoogleAdapter maps this value to a LatLongSource, comparing without regard to case.
            /// </summary>
            public string location_type { get; set; }
            public Viewport viewport { get; set; }
        }

        public class Location
        {
            /// <summary>
            /// Kept as doubles here and converted to decimal when copied into LatLong.
            /// </summary>
            public double lat { get; set; }
            public double lng { get; set; }
        }

        public class Viewport
        {
            public Location northeast { get; set; }
            public Location southwest { get; set; }
        }
    }
}
