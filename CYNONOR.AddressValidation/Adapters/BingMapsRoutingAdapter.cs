/*
 * Computes distance and travel time over an ordered list of latitude/longitude waypoints by
 * calling the Bing Maps route REST service through an injected IHttpService. CalculateRoute builds
 * the URL from two configuration settings plus fixed query options, sends a GET and deserializes
 * the JSON body. It then copies distance and duration from the first route in the first resource
 * set. A non-200 status in the body, or a response with no routes, is raised as an
 * ApplicationException.
 */
using System;

namespace CYNONOR.AddressValidation.Adapters
{
    public class BingMapsRoutingAdapter:IRouteService
    {
        #region Constants
        private const string ROUTE_OPTIMIZE = "distance";
        private const string ROUTE_UNITS = "mi";
        /// <summary>
        /// Filled in order with the optimize mode, the distance unit and the key, then appended
        /// directly to the configured service URL, so that URL is expected to carry no query string
        /// of its own.
        /// </summary>
        private const string URL_TEMPLATE = "?optimize={0}&distanceUnit={1}&key={2}";
        #endregion

        #region Member Variables
        private readonly IHttpService _httpService;
        #endregion

        #region IRouteService Implementation
        /// <inheritdoc />
        public RouteResult CalculateRoute(RouteRequest Request)
        {
            RouteResult routeResult = new RouteResult();

            string bingMapsKey = Base.AddressValidationConfig.GetSetting("BingMapsKey");
            string url = Base.AddressValidationConfig.GetSetting("BingMapsRouteServiceUrl") + string.Format(URL_TEMPLATE, ROUTE_OPTIMIZE, ROUTE_UNITS, bingMapsKey);

            // Waypoints are numbered from 1 in the order they are listed, so for three points the
            // query carries wp.1, wp.2 and wp.3, with a decimal point whatever the culture.
            for (int i = 0; i < Request.WaypointList.Count; i++)
            {
                url = url + string.Format(System.Globalization.CultureInfo.InvariantCulture, "&wp.{0}={1},{2}", (i + 1), Request.WaypointList[i].Latitude, Request.WaypointList[i].Longitude);
            }

            string results = _httpService.HttpGet(url);

            var bingRouteResult = Newtonsoft.Json.JsonConvert.DeserializeObject<BingRouteResult>(results);

            // This reads the statusCode field inside the deserialized JSON body, not an HTTP
            // status from the transport.
            if (bingRouteResult.statusCode != 200)
            {
                throw new ApplicationException("Bing Maps Route Service error: " + bingRouteResult.statusDescription);
            }
            else if(bingRouteResult.resourceSets != null && bingRouteResult.resourceSets.Length > 0 && bingRouteResult.resourceSets[0].resources != null && bingRouteResult.resourceSets[0].resources.Length > 0)
            {
                // Only the first resource of the first set is used; any alternative routes are
                // ignored.
                BingRoute route = bingRouteResult.resourceSets[0].resources[0];

                // The value is taken as miles because distanceUnit=mi is requested; if ROUTE_UNITS
                // changes, this property would hold the other unit.
                routeResult.DistanceInMiles = route.travelDistance;
                routeResult.TimeInSeconds = route.travelDuration;
            }
            else
            {
                throw new ApplicationException("Bing Maps Route Service error: no routes returned");
            }
            


            return routeResult;

        }
        #endregion

        #region Constructor
        public BingMapsRoutingAdapter(IHttpService HttpService)
        {
            this._httpService = HttpService;
        }
        #endregion
    }
}
