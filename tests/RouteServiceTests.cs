/*
 * Tests the three route adapters, REST, SOAP and Esri, through one helper that builds a
 * RouteRequest from the waypoints and picks the adapter by name. The expected distance is the sum
 * of LatLong.DistanceTo over the legs, and the expected time follows from that distance at a fixed
 * speed. The error theory sends either a single waypoint or two with one far out at sea, and
 * checks the exception type and message that each adapter raises.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.ServiceModel;
using CYNONOR.AddressValidation;
using CYNONOR.AddressValidation.Adapters;
using CYNONOR.AddressValidation.Base;
using Xunit;

namespace Geography.Tests
{
    /// <summary>
    /// The three IRouteService adapters against the web services stand-in, which routes along
    /// great circles at 80 km/h.
    /// </summary>
    public class RouteServiceTests
    {
        /// <summary>
        /// AtSea lies in open ocean, so a request to route to it is well formed but is expected to
        /// find no route.
        /// </summary>
        static readonly LatLong Washington = new LatLong(38.897676m, -77.036529m), NewYork = new LatLong(40.748441m, -73.985664m),
            Chicago = new LatLong(41.878876m, -87.635915m), AtSea = new LatLong(30m, -45m);

        [Theory]
        [InlineData("rest")]
        [InlineData("soap")]
        [InlineData("esri")]
        public void A_route_service_gives_the_distance_and_time_through_the_waypoints(string adapter)
        {
            var miles = Washington.DistanceTo(NewYork) + NewYork.DistanceTo(Chicago);
            // Miles times 1.609344 gives km, divided by 80 gives hours, and times 3600 gives
            // seconds, then rounded. For example, 100 miles is 160.9344 km, 2.01168 h, and 7242 s.
            var seconds = (long)Math.Round(miles * 1.609344 / 80 * 3600);

            var route = Route(adapter, Washington, NewYork, Chicago);

            // Tolerances of 0.01 mile and one second allow for rounding in the adapters' answers.
            Assert.InRange(route.DistanceInMiles, miles - 0.01, miles + 0.01);
            Assert.InRange(route.TimeInSeconds, seconds - 1, seconds + 1);
        }

        [Theory]
        [InlineData("rest", false, typeof(ApplicationException), "Bing Maps Route Service error: Bad Request")]
        [InlineData("rest", true, typeof(ApplicationException), "Bing Maps Route Service error: no routes returned")]
        [InlineData("soap", false, typeof(ApplicationException), "Bing Maps Route Service error: At least two waypoints are required.")]
        [InlineData("soap", true, typeof(ApplicationException), "Bing Maps Route Service error: No route was found for the waypoints.")]
        [InlineData("esri", false, typeof(FaultException), "No solution found")]
        [InlineData("esri", true, typeof(FaultException), "No solution found")]
        public void A_route_service_raises_the_error_of_a_refused_request_or_of_no_route(string adapter, bool atSea, Type error, string message)
        {
            // Record.Exception returns the thrown exception instead of letting it escape. If
            // nothing is thrown it returns null, and IsAssignableFrom then fails.
            var ex = Record.Exception(() => Route(adapter, atSea ? new[] { Washington, AtSea } : new[] { Washington }));

            Assert.IsAssignableFrom(error, ex);
            Assert.Contains(message, ex.Message);
        }

        static RouteResult Route(string adapter, params LatLong[] waypoints)
        {
            var request = new RouteRequest { WaypointList = waypoints.Cast<ILatLong>().ToList() };
            RouteResult result = null;
            switch (adapter)
            {
                case "rest":
                    // With one waypoint, the REST adapter gets AnyStatusHttpService, so the 400
                    // body reaches the adapter's own check. With more waypoints it uses the plain
                    // HttpService.
                    result = new BingMapsRoutingAdapter(waypoints.Length > 1 ? new HttpService() : new AnyStatusHttpService()).CalculateRoute(request);
                    break;
                case "soap":
                    // The setting holds only inside the lambda, so the SOAP adapter is created and
                    // called there.
                    Settings.With("BingMapsRouteServiceUrl=http://127.0.0.1/webservices/v1/routeservice/routeservice.svc/binary",
                        () => result = new BingMapsRoutingAdapterOLD().CalculateRoute(request));
                    break;
                case "esri":
                    result = new EsriRoutingAdapter().CalculateRoute(request);
                    break;
            }
            return result;
        }

        /// <summary>
        /// HttpService throws on a 400 before the adapter reads the answer; this hands back the
        /// answer's body whatever its status, so that the adapter's own status check is reached.
        /// </summary>
        class AnyStatusHttpService : IHttpService
        {
            public string HttpGet(string url)
            {
                try
                {
                    // A new HttpService is used for each call. A WebException that carries a
                    // response is turned into that response's body; any other failure still
                    // throws.
                    return new HttpService().HttpGet(url);
                }
                catch (WebException ex) when (ex.Response != null)
                {
                    // The response stream is read to the end as text, whatever status came with
                    // it.
                    return new StreamReader(ex.Response.GetResponseStream()).ReadToEnd();
                }
            }
        }
    }
}
