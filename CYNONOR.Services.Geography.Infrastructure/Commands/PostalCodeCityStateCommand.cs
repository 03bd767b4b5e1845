/*
 * Fills in the city and state for a US or Canadian postal code. It copies the request's country
 * and postal code into the result, and a city-state repository supplies the rest.
 */
using System;
using AddressValidation = CYNONOR.AddressValidation;
using CYNONOR.Services.Core.Commands;
using CYNONOR.Services.Geography.Core.Model;

namespace CYNONOR.Services.Geography.Infrastructure.Commands
{
    public class PostalCodeCityStateCommand : ICommand<PostalCodeRequest, CityStateResult>
    {        
        public bool CanExecute(PostalCodeRequest Request)
        {
            return Request.CountryCode == "US" || Request.CountryCode == "CA";
        }

        public CityStateResult Execute(PostalCodeRequest Request)
        {
            CityStateResult result = new CityStateResult();
            result.CountryCode = Request.CountryCode;
            result.PostalCode = Request.PostalCode;

            // A null, empty or blank postal code skips the lookup, so the result comes back with
            // only CountryCode and PostalCode filled instead of failing.
            if (!String.IsNullOrWhiteSpace(Request.PostalCode))
            {
                AddressValidation.CityState location = new AddressValidation.CityStateRepository().CityStateGet(Request.PostalCode);
                result.City = location.City;
                result.State = location.State;
            }
            return result;
        }
    }
}
