/*
 * Lists the address ranges of a named US street within a postal code. The request's street, postal
 * code and country are copied into the result, and AutoMapper fills the range list from the
 * provider's lookup.
 */
using AutoMapper;
using CYNONOR.AddressValidation.Adapters;
using CYNONOR.Services.Core.Commands;
using CYNONOR.Services.Geography.Core.Model;

namespace CYNONOR.Services.Geography.Infrastructure.Commands
{
    public class StreetDataCommand : ICommand<StreetDataRequest, StreetDataResult>
    {
        public bool CanExecute(StreetDataRequest Request)
        {            
            return Request.CountryCode == "US";
        }

        public StreetDataResult Execute(StreetDataRequest Request)
        {
            StreetDataResult result = new StreetDataResult();

            result.StreetName = Request.StreetName;
            result.PostalCode = Request.PostalCode;
            result.CountryCode = Request.CountryCode;
            // Created before the lookup because Map is given this list as the destination to fill.
            result.StreetRangeList = new System.Collections.Generic.List<StreetRange>();

            using (var provider = new MelissaStreet())
            {
                var melissaResult = provider.FindStreet(Request.StreetName, Request.PostalCode);
                Mapper.Map(melissaResult, result.StreetRangeList);
            }

            return result;
        }
    }
}
