// Stand-in for the REST web services of the address adapters and the route adapter: Bing Maps
// Locations and Routes, the Esri geocode (findAddressCandidates) and token services, and Google's
// geocode JSON. Each answer is computed from the gazetteer, in the JSON shape the service gives.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.Linq;
using CYNONOR.AddressValidation.Base;

namespace WebServicesStandIn;

public static class RestServices
{
    static readonly ConcurrentDictionary<string, DateTime> Tokens = new ConcurrentDictionary<string, DateTime>();

    /// <summary>The answer (HTTP status, body) for a request to a path ending in the service's name.</summary>
    public static (int, object) Answer(string Service, NameValueCollection Query)
    {
        switch (Service)
        {
            case "Locations": return (200, BingLocations(Query));
            case "Routes": return BingRoutes(Query);
            case "findAddressCandidates": return (200, EsriGeocode(Query));
            case "token": return (200, EsriToken());
            case "json": return (200, Google(Query));
            default: return (404, new { error = "not found" });
        }
    }

    static object BingLocations(NameValueCollection q)
    {
        // The key parameter is ignored in this stub, so a request without a valid key still gets
        // locations, whereas Bing Maps refuses it.
        var p = Gazetteer.Find(q["addressLine"], q["locality"], q["adminDistrict"], q["postalCode"]);
        var resources = p == null ? new object[0] : new object[]
        {
            new
            {
                name = p.Formatted,
                point = new { type = "Point", coordinates = new[] { p.Lat, p.Lon } },
                entityType = new[] { "Address", "Address", "RoadBlock", "Postcode1", "PopulatedPlace" }[(int)p.Level],
                address = new { addressLine = p.Line, locality = p.City, adminDistrict = p.State, postalCode = p.Zip, countryRegion = p.US ? "United States" : "Canada", formattedAddress = p.Formatted },
                confidence = p.IsAddress ? "High" : "Medium",
                matchCodes = new[] { p.IsAddress ? "Good" : "UpHierarchy" },
                geocodePoints = new[]
                {
                    new { type = "Point", coordinates = new[] { p.Lat, p.Lon }, calculationMethod = new[] { "Rooftop", "InterpolationOffset", "Interpolation", "Rooftop", "Rooftop" }[(int)p.Level], usageTypes = new[] { "Display" } }
                }
            }
        };
        return new { statusCode = 200, statusDescription = "OK", resourceSets = new[] { new { estimatedTotal = resources.Length, resources } } };
    }

    /// <summary>Waypoints wp.1, wp.2, ... as "latitude,longitude"; the distance in the asked unit (mi or km), the time in seconds.</summary>
    static (int, object) BingRoutes(NameValueCollection q)
    {
        var waypoints = q.AllKeys.Where(k => k != null && k.StartsWith("wp.")).OrderBy(k => int.Parse(k.Substring(3)))
            .Select(k => q[k].Split(',')).Where(c => c.Length == 2)
            .Select(c => new LatLong(decimal.Parse(c[0], CultureInfo.InvariantCulture), decimal.Parse(c[1], CultureInfo.InvariantCulture))).ToList();
        if (waypoints.Count < 2)
            return (400, new { statusCode = 400, statusDescription = "Bad Request", errorDetails = new[] { "At least two waypoints are required." } });

        // The distance is the sum of straight great-circle legs, and the duration assumes a fixed
        // average speed, unlike Bing Maps, which measures along roads.
        var km = Gazetteer.RouteKm(waypoints);
        bool miles = q["distanceUnit"] == "mi" || q["distanceUnit"] == "mile";
        var resources = km == null ? new object[0] : new object[]
        {
            new
            {
                distanceUnit = miles ? "Mile" : "Kilometer", durationUnit = "Second",
                travelDistance = miles ? km.Value / Gazetteer.KmPerMile : km.Value, travelDuration = Gazetteer.Seconds(km.Value)
            }
        };
        return (200, new { statusCode = 200, statusDescription = "OK", resourceSets = new[] { new { estimatedTotal = resources.Length, resources } } });
    }

    /// <summary>A token given by the token service is good for two hours; any other token is refused.</summary>
    static object EsriGeocode(NameValueCollection q)
    {
        var token = q["token"];
        if (token != null && !(Tokens.TryGetValue(token, out var expires) && expires > DateTime.Now))
            return new { error = new { code = 498, message = "Invalid token.", details = new string[0] } };

        var p = Gazetteer.Find(q["address"], q["city"], q["region"], q["postal"]);
        if (p == null)
            return new { candidates = new object[0] };
        var s = p.Parts();
        return new
        {
            spatialReference = new { wkid = 4326 },
            candidates = new[]
            {
                new
                {
                    address = p.Formatted, location = new { x = p.Lon, y = p.Lat }, score = p.IsAddress ? 100 : 90,
                    attributes = new
                    {
                        Status = "M", Addr_type = new[] { "PointAddress", "StreetAddress", "StreetName", "Postal", "Locality" }[(int)p.Level],
                        AddNum = p.Number, StPreDir = s.PreDir, StName = s.Name, StType = s.Type, StDir = s.PostDir, StAddr = p.Line,
                        City = p.City, RegionAbbr = p.State, Postal = p.Postal, PostalExt = p.Ext, Country = p.US ? "USA" : "CAN",
                        X = p.Lon, Y = p.Lat, DisplayX = p.Lon, DisplayY = p.Lat
                    }
                }
            }
        };
    }

    static object EsriToken()
    {
        // Any request gets a fresh two-hour token in this stub, with no client credentials
        // checked, unlike Esri's token service, which refuses unknown credentials.
        var token = Guid.NewGuid().ToString("N");
        Tokens[token] = DateTime.Now.AddHours(2);
        return new { access_token = token, expires_in = 7200 };
    }

    /// <summary>The address comes as one line, "street, city, state postal".</summary>
    static object Google(NameValueCollection q)
    {
        var parts = (q["address"] ?? "").Split(',').Select(s => s.Trim()).ToArray();
        // This stub needs at least three comma-separated parts and ignores any key, unlike
        // Google's geocoder, which parses a free-form address and denies a request without a valid
        // key.
        if (parts.Length < 3)
            return new { status = "INVALID_REQUEST", results = new object[0] };
        var statePostal = parts[2].Split(new[] { ' ' }, 2);
        var p = Gazetteer.Find(parts[0], parts[1], statePostal[0], statePostal.Length > 1 ? statePostal[1] : "");
        if (p == null)
            return new { status = "ZERO_RESULTS", results = new object[0] };

        var components = new List<object>();
        void Add(string Value, params string[] Types)
        {
            if (Value != "") components.Add(new { long_name = Value, short_name = Value, types = Types });
        }
        Add(p.Number, "street_number");
        Add(p.Street, "route");
        Add(p.City, "locality", "political");
        Add(p.State, "administrative_area_level_1", "political");
        Add(p.Country, "country", "political");
        Add(p.Postal, "postal_code");
        Add(p.US ? p.Ext : "", "postal_code_suffix");
        var result = new
        {
            address_components = components,
            formatted_address = p.Formatted,
            geometry = new { location = new { lat = p.Lat, lng = p.Lon }, location_type = new[] { "ROOFTOP", "RANGE_INTERPOLATED", "GEOMETRIC_CENTER", "APPROXIMATE", "APPROXIMATE" }[(int)p.Level] },
            types = new[] { new[] { "street_address" }, new[] { "street_address" }, new[] { "route" }, new[] { "postal_code" }, new[] { "locality", "political" } }[(int)p.Level]
        };
        return new { status = "OK", results = new[] { result } };
    }
}
