namespace CYNONOR.AddressValidation;

/// <summary>
/// The MatchedMethod values of the MapPoint find service that count as an address match.
/// </summary>
public enum MatchMethod
{
    Address = 0,
    ReverseGeocodedAddress = 7
}
