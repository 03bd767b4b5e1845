/*
 * Calculates route time and distance through an Esri network-analysis SOAP service, and implements
 * IRouteService. A client is built over a basic HTTP binding, and the server's default 'Route'
 * solver parameters are fetched. Each waypoint becomes a stop, and Solve returns directions whose
 * first summary fills the RouteResult.
 */
using System;
using System.ServiceModel;
using CYNONOR.AddressValidation.Base;
using CYNONOR.AddressValidation.EsriNARouteService;

namespace CYNONOR.AddressValidation.Adapters
{
    public class EsriRoutingAdapter : IRouteService
    {
        private NAServerPortClient CreateRouteService()
        {
            BasicHttpBinding binding = new BasicHttpBinding();
            EndpointAddress endpointAddress =
                new EndpointAddress(new Uri(AddressValidationConfig.GetSetting("EsriNARouteUrl"), UriKind.Absolute));
            return new NAServerPortClient(binding, endpointAddress);
        }

        public RouteResult CalculateRoute(RouteRequest Request)
        {
            RouteResult result = new RouteResult();
            // The client's address is the EsriNARouteUrl setting.
            NAServerPortClient client = CreateRouteService();
            
            // The client is closed after the calls, or aborted when one of them fails.
            try
            {
                // The defaults come from the server, so only map output, stops and directions are
                // overridden here.
                NAServerSolverParams solverParams = client.GetSolverParameters("Route");
                solverParams.ReturnMap = false;

                // Each stop is a property set with X as longitude and Y as latitude; swapping the
                // two would put stops in other places.
                PropertySet[] stopPropertySets = new PropertySet[Request.WaypointList.Count];
                for (int i = 0; i < Request.WaypointList.Count; i++ )
                {
                    stopPropertySets[i] = new PropertySet();
                    stopPropertySets[i].PropertyArray = new PropertySetProperty[2];
                    stopPropertySets[i].PropertyArray[0] = new PropertySetProperty() { 
                        Key = "X", 
                        Value = Convert.ToDouble(Request.WaypointList[i].Longitude)};
                    stopPropertySets[i].PropertyArray[1] = new PropertySetProperty()
                        {
                            Key = "Y",
                            Value = Convert.ToDouble(Request.WaypointList[i].Latitude) 
                        };
                }

                NAServerPropertySets props = new NAServerPropertySets();
                props.PropertySets = stopPropertySets;
                (solverParams as NAServerRouteParams).Stops = props;

                (solverParams as NAServerRouteParams).ReturnDirections = true;

                var output= client.Solve(solverParams);
                client.Close();
                var routeResult = output as NAServerRouteResults;

                // DriveTime is multiplied by 60 to give seconds, which reads it as minutes: 12.5
                // gives 750. CumulativeLength is stored unchanged as the mileage.
                result.TimeInSeconds = Convert.ToInt64(routeResult.Directions[0].Summary.DriveTime * 60);
                result.DistanceInMiles = routeResult.Directions[0].Summary.CumulativeLength;
                return result;
            }
            catch
            {
                client.Abort();
                throw;
            }
        }
    }
}
