namespace CYNONOR.AddressValidation.Base
{
    /// <summary>
    /// Read-only coordinate pair that LatLongLibrary.DistanceCalculate measures between, in miles.
    /// </summary>
    public interface ILatLong
    {
        decimal Latitude { get; }
        decimal Longitude { get;}
    }        
}
