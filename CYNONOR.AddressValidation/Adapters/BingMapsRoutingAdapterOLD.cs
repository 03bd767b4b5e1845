/*
 * Calculates driving distance and time between waypoints with the Bing Maps SOAP route service,
 * and implements IRouteService. Each call creates a new client from BingMapsBindingHelper. It
 * copies the request's waypoints in order into Bing waypoints, sends them with the configured Bing
 * Maps key, and turns the response summary into a RouteResult.
 */
using System;
using System.Collections.Generic;
using CYNONOR.AddressValidation.Base;
using CYNONOR.AddressValidation.BingMapsRouteService;

namespace CYNONOR.AddressValidation.Adapters
{
    public class BingMapsRoutingAdapterOLD : IRouteService
    {
        /// <summary>
        /// The endpoint comes from the BingMapsRouteServiceUrl setting, and the binding is the
        /// shared binary-over-HTTP one.
        /// </summary>
        private RouteServiceClient CreateBingMapsRouteClient()
        {
            BingMapsBindingHelper helper = new BingMapsBindingHelper();
            var binding = helper.GetCustomBinding();
            var address = helper.GetEndPoint("BingMapsRouteServiceUrl");
            return new RouteServiceClient(binding, address);
        }

        public RouteResult CalculateRoute(RouteRequest Request)
        {
            RouteResult result = new RouteResult();

            RouteServiceClient routeClient = CreateBingMapsRouteClient();
            CYNONOR.AddressValidation.BingMapsRouteService.RouteRequest request =
                new CYNONOR.AddressValidation.BingMapsRouteService.RouteRequest();
            request.Credentials = new CYNONOR.AddressValidation.BingMapsRouteService.Credentials();
            request.Credentials.ApplicationId = AddressValidationConfig.GetSetting("BingMapsKey");

            List<Waypoint> wayPoints = new List<Waypoint>();
            // Waypoints keep the list's order, so the route visits them in that order; their
            // decimal coordinates become doubles.
            for (int i = 0; i < Request.WaypointList.Count; i++)
            {
                wayPoints.Add(new Waypoint()
                                  {
                                      Location = new BingMapsRouteService.Location()
                                                     {
                                                         Latitude = Convert.ToDouble(Request.WaypointList[i].Latitude),
                                                         Longitude = Convert.ToDouble(Request.WaypointList[i].Longitude)
                                                     }
                                  });
            }
            request.Waypoints = wayPoints.ToArray();

            // The client is closed after the call, or aborted when the call fails.
            RouteResponse response;
            try
            {
                response = routeClient.CalculateRoute(request);
                routeClient.Close();
            }
            catch
            {
                routeClient.Abort();
                throw;
            }

            // A status other than success throws with the service's fault reason instead of
            // returning an empty result.
            if (response.ResponseSummary.StatusCode == ResponseStatusCode.Success)
            {
                // The factor converts kilometres to miles, so a 10 km summary gives about 6.21
                // miles; the time is copied unchanged.
                result.DistanceInMiles = response.Result.Summary.Distance * 0.621371192;
                result.TimeInSeconds = response.Result.Summary.TimeInSeconds;
            }
            else
            {
                throw new ApplicationException("Bing Maps Route Service error: " + response.ResponseSummary.FaultReason);
            }

            return result;
        }
    }
}
