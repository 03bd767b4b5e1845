/*
 * Geocodes a US or Canadian postal code: CanExecute gates on the country code, then Execute asks a
 * disposable geocoder for the latitude and longitude and maps the answer into a new result.
 */
using CYNONOR.AddressValidation.Adapters;
using CYNONOR.Services.Core.Commands;
using CYNONOR.Services.Geography.Core.Model;

namespace CYNONOR.Services.Geography.Infrastructure.Commands
{
    public class GeocodeCommand : ICommand<GeocodeRequest, GeocodeResult>
    {
        public bool CanExecute(GeocodeRequest Request)
        {
            // The comparison is exact and case-sensitive, so "us" or a null country code gives
            // false.
            return Request.CountryCode == "US" || Request.CountryCode == "CA";
        }

        public GeocodeResult Execute(GeocodeRequest Request)
        {
            GeocodeResult result = new GeocodeResult();

            using (var provider = new MelissaGeocoder())
            {
                AutoMapper.Mapper.Map(provider.LatLongGet(Request.PostalCode, Request.PostalCodeExtended), result);
            }

            return result;
        }
    }
}
