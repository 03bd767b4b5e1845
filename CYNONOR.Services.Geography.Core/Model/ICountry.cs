/*
 * Lets any request or address type expose its country code uniformly.
 */
namespace CYNONOR.Services.Geography.Core.Model
{
    public interface ICountry
    {
        string CountryCode { get; }
    }
}
