/*
 * Validates a US or Canadian address with the validator named in the request, then geocodes it
 * with the named geocoder, and packs both outcomes into one AddressResult. After validation, the
 * geocoder gets the cleansed address. If a US address fails validation, it gets the original
 * address instead. Error text is chosen by FindResult, which searches a result list and its nested
 * SubResults for a given provider. When rooftop identification is off, every 'R' lat/long source
 * in the output is rewritten to 'A'.
 */
using System;
using System.Collections.Generic;
using CYNONOR.Services.Core.Commands;
using CYNONOR.Services.Geography.Core.Model;
using CYNONOR.AddressValidation;
using CYNONOR.AddressValidation.Base;
using AutoMapper;

namespace CYNONOR.Services.Geography.Infrastructure.Commands
{
    public class AddressValidateAndGeocodeCommand : ICommand<AddressRequest, AddressResult>
    {
        /// <summary>
        /// Accepts only the exact, case-sensitive codes "US" and "CA", so a value such as "us" is
        /// rejected.
        /// </summary>
        public bool CanExecute(AddressRequest Request)
        {
            return (Request.Address.CountryCode == "US" || Request.Address.CountryCode == "CA");
        }

        public AddressResult Execute(AddressRequest Request)
        {
            AddressProcessorFactory processorFactory = new AddressValidation.AddressProcessorFactory();
            AddressValidation.Base.AddressProcessResult processResult;
            AddressResult result = new AddressResult();
            ResultProvider validatorType = (ResultProvider)Request.Validator;
            ResultProvider geocoderType = (ResultProvider)Request.Geocoder;
            AddressValidation.Base.ParsedAddress addressToProcess = Request.Address.MapTo<AddressValidation.Base.ParsedAddress>();

            if (Request.Address == null)
            {
                throw new InvalidOperationException("Missing parameter 'Address'");
            }
            // Both the None member and a raw 0 are rejected, so a request that never set Geocoder
            // fails here, before any validator or geocoder is created.
            if (geocoderType == ResultProvider.None || Request.Geocoder == 0)
            {
                throw new InvalidOperationException("Missing parameter 'Geocoder'");
            }
            if (validatorType == ResultProvider.None || Request.Validator == 0)
            {
                throw new InvalidOperationException("Missing parameter 'Validator'");
            }
            
            // Validate the initial address            
            using (IAddressValidator addressValidator = processorFactory.ValidatorGet(validatorType, Request.ValidateSuite))
            {
                processResult = addressValidator.Validate(addressToProcess);
            }
            result.ValidateResultList = new List<Core.Model.AddressProcessResult>();
            result.ValidateResultList.Add(processResult.MapTo<Core.Model.AddressProcessResult>());
            
            // copy properties from validated and cleansed address to result, fill in the rest later
            result.Address = processResult.Address.MapTo<Core.Model.AddressCleansed>();
            // Validator records the provider reported on the result, not the one in the request.
            result.Validator = (int)processResult.ResultProvider;

            // Geocode the validated address
            using (IAddressGeocoder geocoder = processorFactory.GeocoderGet(geocoderType))
            {
                if (processResult.IsValid)
                {
                    // processResult is replaced by the geocoder's result here. From this point the
                    // validation result survives only in ValidateResultList.
                    processResult = geocoder.Geocode(processResult.Address);
                }
                else
                {
                    // Not a valid address, but we'll still attempt to geocode if it's a US request
                    if (Request.Address.CountryCode == "US")
                    {
                        processResult = geocoder.Geocode(addressToProcess);
                    }
                }
            }

            // If a Canadian address failed validation, no geocode runs. processResult is then
            // still the validation result, so it is added here a second time with IsValid false.
            result.GeocodeResultList = new List<Core.Model.AddressProcessResult>();
            result.GeocodeResultList.Add(processResult.MapTo<Core.Model.AddressProcessResult>());
            // LatLong and Geocoder are set only when the geocode succeeds. Otherwise LatLong stays
            // null, and both the logger and the rooftop conversion check for that.
            if (processResult.IsValid)
            {
                result.Geocoder = (int)processResult.ResultProvider;
                result.LatLong = new GeocodeResult();
                Mapper.Map<LatLong, GeocodeResult>(processResult.LatLong, result.LatLong);
            }

            // Set error strings
            if (!result.Address.IsValid)
            {
                Core.Model.AddressProcessResult errorResult;

                // Error text is preferred from FENTARO first, then Melissa, then Google.
                errorResult = FindResult(result.ValidateResultList, ResultProvider.FENTARO);
                if (errorResult == null)
                {
                    errorResult = FindResult(result.ValidateResultList, ResultProvider.Melissa);
                }
                if (errorResult == null)
                {
                    errorResult = FindResult(result.ValidateResultList, ResultProvider.Google);
                }
                // If none of the three providers is found, ValidateErrorString is left unset.
                if (errorResult != null)
                {
                    result.ValidateErrorString = errorResult.ResultDescription;
                }
            }
            if (!processResult.IsValid)
            {
                // The geocode error text is taken only from a FENTARO result.
                Core.Model.AddressProcessResult errorResult = FindResult(result.GeocodeResultList, ResultProvider.FENTARO);

                if (errorResult != null)
                {
                    result.GeocodeErrorString = errorResult.ResultDescription;
                }
            }

            // if the rooftop flag is off, then change all rooftop latlongsource values to address (address is default we're giving back if not identifying rooftop)
            if (!Request.IdentifyRooftopLatLongs)
            {
                // The top-level LatLong is rewritten, along with every result in both lists,
                // including nested SubResults.
                ConvertRooftopLatLongSource(result.LatLong);
                ConvertRooftopLatLongSource(result.ValidateResultList);
                ConvertRooftopLatLongSource(result.GeocodeResultList);
            }

            return result;
        }

        /// <summary>
        /// Recurses through SubResults to any depth and applies the single-value overload to each
        /// LatLong.
        /// </summary>
        private static void ConvertRooftopLatLongSource(List<Core.Model.AddressProcessResult> ResultList)
        {
            foreach (Core.Model.AddressProcessResult aPResult in ResultList)
            {
                ConvertRooftopLatLongSource(aPResult.LatLong);
                ConvertRooftopLatLongSource(aPResult.SubResults);
            }
        }

        /// <summary>
        /// Only 'R' is changed. Null values and every other source code are left as they are.
        /// </summary>
        private static void ConvertRooftopLatLongSource(GeocodeResult LatLong)
        {
            if (LatLong != null && LatLong.LatLongSource == 'R')
            {
                LatLong.LatLongSource = 'A';
            }
        }

        /// <summary>
        /// Checks all top-level entries first, then descends in list order into each entry's
        /// SubResults and returns the first match. For example, with [Melissa(sub: [FENTARO])] and
        /// FENTARO requested, the top level has no match, so the recursive call finds the nested
        /// FENTARO result. Null means no match at any depth.
        /// </summary>
        private static Core.Model.AddressProcessResult FindResult(List<Core.Model.AddressProcessResult> ResultList, ResultProvider Provider)
        {
            foreach (Core.Model.AddressProcessResult result in ResultList)
            {
                if (result.ResultProvider == (int)Provider)
                {
                    return result;
                }
            }
            Core.Model.AddressProcessResult subResult = null;
            foreach (Core.Model.AddressProcessResult result in ResultList)
            {
                if (result.SubResults.Count > 0)
                {
                    subResult = FindResult(result.SubResults, Provider);
                    if (subResult != null)
                    {
                        return subResult;
                    }
                }
            }
            return null;
        }
    }
}
