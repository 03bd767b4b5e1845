// Stand-in for the SOAP web services of the address adapters and route adapters: DOTS Address
// Validation Canada, the MapPoint find service (SOAP 1.1 for its SoapHttpClientProtocol client), the
// Bing Maps route service (binary-encoded) and the Esri network analyst (NAServer) route service.
// They implement the project's generated contracts; each answer is computed from the gazetteer.
using System.Linq;
using System.ServiceModel;
using CYNONOR.AddressValidation.BingMapsRouteService;
using CYNONOR.AddressValidation.EsriNARouteService;
using CYNONOR.AddressValidation.MapPointWS;
using CYNONOR.AddressValidation.ServiceObjects;

namespace WebServicesStandIn;

/// <summary>Valid for a Canadian address that the gazetteer knows to the building; an error otherwise.</summary>
public class DotsCanada : DOTSValidateCanadaSoap
{
    public CYNONOR.AddressValidation.ServiceObjects.Address ValidateCanadianAddress(string Address, string Municipality, string Province, string PostalCode, string LicenseKey)
    {
        var p = Gazetteer.Find(Address, Municipality, Province, PostalCode);
        if (p == null || !p.IsAddress || p.US)
            return new CYNONOR.AddressValidation.ServiceObjects.Address { Error = new Error { Number = "4", Desc = "Address not found" } };
        var s = p.Parts();
        return new CYNONOR.AddressValidation.ServiceObjects.Address
        {
            Address1 = p.Line, AddressNumberFragment = p.Number, StreetNameFragment = s.Name, StreetTypeFragment = s.Type,
            DirectionalCodeFragment = s.PostDir != "" ? s.PostDir : s.PreDir, Municipality = p.City, Province = p.State, PostalCode = p.Postal
        };
    }
}

/// <summary>The MapPoint find service's FindAddress, as its SoapHttpClientProtocol client calls it.</summary>
[ServiceContract(Namespace = "http://s.mappoint.net/mappoint-30/")]
public interface IFindService
{
    [OperationContract(Action = "http://s.mappoint.net/mappoint-30/FindAddress"), XmlSerializerFormat]
    FindResults FindAddress(FindAddressSpecification specification);
}

/// <summary>
/// Match codes: 0 good, 2 imprecise (matched up the hierarchy). Matched methods: 7 a rooftop point,
/// 0 an address, 1 a street, 2 a postal code, 3 a city.
/// </summary>
public class MapPointFind : IFindService
{
    public FindResults FindAddress(FindAddressSpecification specification)
    {
        var a = specification.InputAddress;
        var p = specification.DataSourceName == "MapPoint.NA" ? Gazetteer.Find(a.AddressLine, a.PrimaryCity, a.Subdivision, a.PostalCode) : null;
        if (p == null)
            return new FindResults { NumberFound = 0, Results = new FindResult[0] };
        var location = new CYNONOR.AddressValidation.MapPointWS.Location
        {
            Address = new CYNONOR.AddressValidation.MapPointWS.Address { AddressLine = p.Line, PrimaryCity = p.City, Subdivision = p.State, PostalCode = p.Zip, CountryRegion = p.Country },
            Entity = new Entity
            {
                Properties = new[]
                {
                    new EntityPropertyValue { Name = "MatchCode", Value = p.IsAddress ? 0 : 2 },
                    new EntityPropertyValue { Name = "MatchedMethod", Value = new[] { 7, 0, 1, 2, 3 }[(int)p.Level] }
                }
            },
            LatLong = new CYNONOR.AddressValidation.MapPointWS.LatLong { Latitude = (double)p.Lat, Longitude = (double)p.Lon }
        };
        return new FindResults { NumberFound = 1, TopScore = new[] { 1.0, 0.95, 0.8, 0.7, 0.6 }[(int)p.Level], Results = new[] { new FindResult { BestViewableLocation = location } } };
    }
}

/// <summary>Distance in kilometres, time in seconds; a request the route cannot be found for gets status BadRequest.</summary>
public class BingRouteService : CYNONOR.AddressValidation.BingMapsRouteService.IRouteService
{
    public RouteResponse CalculateRoute(CYNONOR.AddressValidation.BingMapsRouteService.RouteRequest request)
    {
        var waypoints = (request.Waypoints ?? new Waypoint[0]).Select(w => new CYNONOR.AddressValidation.Base.LatLong((decimal)w.Location.Latitude, (decimal)w.Location.Longitude)).ToList();
        var km = waypoints.Count < 2 ? null : Gazetteer.RouteKm(waypoints);
        if (km == null)
            return new RouteResponse { ResponseSummary = new ResponseSummary { StatusCode = ResponseStatusCode.BadRequest, FaultReason = waypoints.Count < 2 ? "At least two waypoints are required." : "No route was found for the waypoints." } };
        return new RouteResponse
        {
            ResponseSummary = new ResponseSummary { StatusCode = ResponseStatusCode.Success, AuthenticationResultCode = AuthenticationResultCode.ValidCredentials },
            Result = new CYNONOR.AddressValidation.BingMapsRouteService.RouteResult { Summary = new RouteSummary { Distance = km.Value, TimeInSeconds = Gazetteer.Seconds(km.Value) } }
        };
    }
}

/// <summary>The "Route" layer; stops are property sets of X (longitude) and Y (latitude). Length in miles, drive time in minutes.</summary>
/// <remarks>With exception details on, Mono's host sends a fault's own reason instead of a general one.</remarks>
[ServiceBehavior(IncludeExceptionDetailInFaults = true)]
public class EsriRouteService : NAServerPort
{
    public GetSolverParametersResponse GetSolverParameters(GetSolverParametersRequest request)
    {
        if (request.NALayerName != "Route")
            throw new FaultException("Network analysis layer not found: " + request.NALayerName);
        return new GetSolverParametersResponse { Result = new NAServerRouteParams { ReturnMap = true, Stops = new NAServerPropertySets { PropertySets = new PropertySet[0] } } };
    }

    public SolveResponse Solve(SolveRequest request)
    {
        var stops = ((request.SolverParams as NAServerRouteParams)?.Stops as NAServerPropertySets)?.PropertySets ?? new PropertySet[0];
        var waypoints = stops.Select(s => s.PropertyArray.ToDictionary(x => x.Key, x => System.Convert.ToDecimal(x.Value)))
            .Select(s => new CYNONOR.AddressValidation.Base.LatLong(s["Y"], s["X"])).ToList();
        var km = waypoints.Count < 2 ? null : Gazetteer.RouteKm(waypoints);
        if (km == null)
            throw new FaultException("No solution found: the stops could not be reached.");
        var summary = new NAStreetDirection { CumulativeLength = km.Value / Gazetteer.KmPerMile, DriveTime = Gazetteer.Seconds(km.Value) / 60.0 };
        return new SolveResponse { Result = new NAServerRouteResults { Directions = new[] { new NAStreetDirections { Summary = summary } } } };
    }
}
