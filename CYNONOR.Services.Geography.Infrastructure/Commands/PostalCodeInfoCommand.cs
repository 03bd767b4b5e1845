/*
 * Returns details for several US postal codes. One provider instance serves the whole batch, and
 * each code is looked up in turn. Each record is mapped into its own PostalCodeResult, so the
 * array keeps the request's order.
 */
using AddressValidation = CYNONOR.AddressValidation;
using CYNONOR.AddressValidation.Base;
using CYNONOR.Services.Core.Commands;
using CYNONOR.Services.Geography.Core.Model;
using CYNONOR.AddressValidation.Adapters;
using System.Collections.Generic;
using System.Linq;
using AutoMapper;

namespace CYNONOR.Services.Geography.Infrastructure.Commands
{
    public class PostalCodeInfoCommand : ICommand<PostalCodeInfoRequest, PostalCodeResult[]>
    {
        public bool CanExecute(PostalCodeInfoRequest Request)
        {
            return Request.CountryCode == "US";
        }

        public PostalCodeResult[] Execute(PostalCodeInfoRequest Request)
        {
            List<PostalCodeResult> result = new List<PostalCodeResult>();

            // A null or empty PostalCodes array returns an empty array, not null, and never opens
            // the provider.
            if (Request.PostalCodes != null)
            {
                if (Request.PostalCodes.Length > 0)
                {
                    using (var provider = new MelissaZip())
                    {
                        for (int i = 0; i < Request.PostalCodes.Length; i++)
                        {
                            AddressValidation.ZipCode source = provider.FindZip(Request.PostalCodes[i]);
                            PostalCodeResult destination = new PostalCodeResult();
                            Mapper.Map(source, destination);
                            // Set after mapping, so the result carries the code exactly as
                            // requested, overwriting anything the mapping put there.
                            destination.ZipCode = Request.PostalCodes[i];
                            result.Add(destination);

                        }
                    }
                }
            }
            return result.ToArray();
        }
    }
}
