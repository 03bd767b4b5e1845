/*
 * Data contracts for a route query, given as a list of lat/long waypoints, and its total time and
 * distance.
 */
namespace CYNONOR.AddressValidation;

using CYNONOR.AddressValidation.Base;
using System.Runtime.Serialization;
using System.Collections.Generic;

[DataContract]
public class RouteRequest
{    
    [DataMember]
    public List<ILatLong> WaypointList { get; set; }    
}

[DataContract]
public class RouteResult
{        
    [DataMember]
    public long TimeInSeconds { get; set; }
    [DataMember]
    public double DistanceInMiles { get; set; }
}
