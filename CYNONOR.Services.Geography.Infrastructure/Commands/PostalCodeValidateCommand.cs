/*
 * Sorts a batch of US postal codes into valid, bad and duplicate lists. The codes are joined with
 * commas and passed to the provider's list validator. Each list it returns is joined back into a
 * comma-separated string on the result.
 */
using System;
using System.Collections.Generic;
using AddressValidation = CYNONOR.AddressValidation;
using CYNONOR.Services.Core.Commands;
using System.Linq;
using CYNONOR.Services.Geography.Core.Model;
using CYNONOR.AddressValidation.Adapters;

namespace CYNONOR.Services.Geography.Infrastructure.Commands
{
    public class PostalCodeValidateCommand : ICommand<PostalCodeValidateRequest, PostalCodeValidateResult>
    {
        public bool CanExecute(PostalCodeValidateRequest Request)
        {
            return Request.CountryCode == "US";
        }

        public PostalCodeValidateResult Execute(PostalCodeValidateRequest Request)
        {
            PostalCodeValidateResult result = new PostalCodeValidateResult();

            List<string> validCodes = new List<string>();
            List<string> badCodes = new List<string>();
            List<string> duplicateCodes = new List<string>();

            using (var provider = new MelissaZip())
            {
                // The ',' passed next is the separator the provider is told to use, matching this
                // join; for PostalCodes ["12345", "678"] it receives "12345,678". A null
                // PostalCodes makes String.Join throw.
                provider.PostalCodeValidateList(String.Join(",", Request.PostalCodes), ',', out validCodes,
                    out badCodes, out duplicateCodes);
            }

            // An empty list joins to an empty string, not null.
            result.PostalCodeList = String.Join(",", validCodes.ToArray());
            result.PostalCodeListBad = String.Join(",", badCodes.ToArray());
            result.PostalCodeListDuplicate = String.Join(",", duplicateCodes.ToArray());

            return result;
        }
    }
}
