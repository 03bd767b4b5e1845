/*
 * Computes the great-circle distance in miles between two coordinates with the haversine formula.
 */
namespace CYNONOR.AddressValidation.Base
{
    using System;

    public static class LatLongLibrary
    {
        /// <summary>
        /// A null argument throws NullReferenceException.
        /// </summary>
        public static double DistanceCalculate(ILatLong LatLong1, ILatLong LatLong2)
        {
            return DistanceCalculate(LatLong1.Latitude, LatLong1.Longitude, LatLong2.Latitude, LatLong2.Longitude);
        }

        public static double DistanceCalculate(decimal Latitude1, decimal Longitude1, decimal Latitude2, decimal Longitude2)
        {
            double R = 3958.74827; // mi
            // dLat and dLon are the differences in latitude and longitude in radians.
            double dLat = Convert.ToDouble(Latitude2 - Latitude1) * Math.PI / 180;
            double dLon = Convert.ToDouble(Longitude2 - Longitude1) * Math.PI / 180;
            // Example: (0,0) to (0,1) gives dLat 0, dLon about 0.017453, a about 7.6e-5 and c
            // about 0.017453, so roughly 69.09 miles.
            double a = Math.Sin(dLat / 2) * Math.Sin(dLat / 2) + Math.Cos(Convert.ToDouble(Latitude1) * Math.PI / 180) * Math.Cos(Convert.ToDouble(Latitude2) * Math.PI / 180) * Math.Sin(dLon / 2) * Math.Sin(dLon / 2);
            // Central angle between the two points, in radians.
            double c = 2 * Math.Atan2(Math.Sqrt(a), Math.Sqrt(1 - a));
            return R * c;
        }
    }
}
