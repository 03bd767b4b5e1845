// Stand-in for the map data behind Bing Maps, Google, Esri, DOTS Canada and MapPoint: the places of
// gazetteer.txt, searched the way a geocoder goes up the hierarchy (the address, then its street,
// then the postal code, then the city), and routes over them as great-circle legs at an average speed.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using CYNONOR.AddressValidation.Base;

namespace WebServicesStandIn;

public enum Level { Rooftop, Interpolated, Street, Postal, City }

public class Place
{
    static readonly string[] Directions = { "N", "S", "E", "W", "NE", "NW", "SE", "SW" };
    static readonly string[] Types = { "St", "Ave", "Blvd", "Dr", "Rd", "Way", "Pl", "Ln", "Ct", "Pkwy" };

    public Level Level;
    public string Number = "", Street = "", City = "", State = "", Postal = "", Ext = "", Country = "";
    public decimal Lat, Lon;

    public bool IsAddress => Level <= Level.Interpolated;
    public bool US => Country == "US";
    public string Line => (Number + " " + Street).Trim();
    public string Zip => US && Ext != "" ? Postal + "-" + Ext : Postal;
    public string Formatted => string.Join(", ", new[] { Line, City, (State + " " + Postal).Trim() }.Where(s => s != ""));

    /// <summary>The street's parts: a direction before the name, the name, its type word, a direction after.</summary>
    public (string PreDir, string Name, string Type, string PostDir) Parts()
    {
        var w = Street.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries).ToList();
        string pre = w.Count > 1 && Directions.Contains(w[0]) ? w[0] : "";
        if (pre != "") w.RemoveAt(0);
        string post = w.Count > 1 && Directions.Contains(w[w.Count - 1]) ? w[w.Count - 1] : "";
        if (post != "") w.RemoveAt(w.Count - 1);
        string type = w.Count > 1 && Types.Contains(w[w.Count - 1]) ? w[w.Count - 1] : "";
        if (type != "") w.RemoveAt(w.Count - 1);
        return (pre, string.Join(" ", w), type, post);
    }
}

public static class Gazetteer
{
    /// <summary>Average driving speed of a route.</summary>
    public const double KmPerHour = 80;
    public const double KmPerMile = 1.609344;

    static readonly List<Place> Places = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gazetteer.txt"))
        .Where(l => l.Trim() != "" && !l.StartsWith("#")).Select(l => l.Split('|'))
        .Select(f => new Place
        {
            Level = (Level)Enum.Parse(typeof(Level), f[0], true), Number = f[1], Street = f[2], City = f[3], State = f[4],
            Postal = f[5], Ext = f[6], Country = f[7], Lat = decimal.Parse(f[8], CultureInfo.InvariantCulture), Lon = decimal.Parse(f[9], CultureInfo.InvariantCulture)
        }).ToList();

    static string Norm(string s) => Regex.Replace((s ?? "").ToUpperInvariant().Replace(".", "").Replace(",", ""), @"\s+", " ").Trim();

    /// <summary>A US ZIP by its first five digits, a Canadian postal code without its space.</summary>
    static string Zip(string s)
    {
        s = Norm(s).Replace(" ", "").Replace("-", "");
        return s.Length > 5 && s.Take(5).All(char.IsDigit) ? s.Substring(0, 5) : s;
    }

    /// <summary>The best place for an address, or null when neither its postal code nor its city is known.</summary>
    public static Place Find(string Street, string City, string State, string PostalCode)
    {
        string line = Norm(Street), zip = Zip(PostalCode), city = Norm(City), state = Norm(State);
        string number = line.Split(' ')[0];
        string name = number != "" && number.All(char.IsDigit) ? line.Substring(number.Length).Trim() : line;
        var area = Places.Where(p => (zip != "" && Zip(p.Postal) == zip) || (Norm(p.City) == city && Norm(p.State) == state)).ToList();

        var found = area.FirstOrDefault(p => p.IsAddress && Norm(p.Line) == line);
        if (found != null) return found;
        found = area.FirstOrDefault(p => p.Street != "" && Norm(p.Street) == name);
        if (found != null)
            return new Place { Level = Level.Street, Street = found.Street, City = found.City, State = found.State, Postal = found.Postal, Country = found.Country, Lat = found.Lat, Lon = found.Lon };
        return area.FirstOrDefault(p => p.Level == Level.Postal && zip != "" && Zip(p.Postal) == zip)
            ?? area.FirstOrDefault(p => p.Level == Level.City && Norm(p.City) == city);
    }

    /// <summary>
    /// Great-circle kilometres from waypoint to waypoint, or null when a waypoint lies more than
    /// 100 km from every known place: no road is known there.
    /// </summary>
    public static double? RouteKm(IList<LatLong> Waypoints)
    {
        double Km(LatLong a, decimal lat, decimal lon) => LatLongLibrary.DistanceCalculate(a.Latitude, a.Longitude, lat, lon) * KmPerMile;
        if (Waypoints.Any(w => Places.Min(p => Km(w, p.Lat, p.Lon)) > 100))
            return null;
        return Waypoints.Zip(Waypoints.Skip(1), (a, b) => Km(a, b.Latitude, b.Longitude)).Sum();
    }

    public static long Seconds(double Km) => (long)Math.Round(Km / KmPerHour * 3600);
}
