using System;
using System.Collections.Generic;
using System.Linq;

using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation;

/// <summary>
/// A class to represent a composition of Geocoder and/or Validator objects
/// </summary>
[Serializable]
public class AddressProcessorComposite : IAddressValidator, IDisposable, IAddressGeocoder
{
    private bool _disposed;

    /// <summary>
    /// Provider order read from config; ResultCopy and IsBetterThan rank validation sub-results by
    /// their position in this list.
    /// </summary>
    List<ResultProvider> _validatorProviderList = new List<ResultProvider>();
    List<ResultProvider> _geocoderProviderList = new List<ResultProvider>();
    List<IAddressValidator> _validatorList = new List<IAddressValidator>();
    List<IAddressGeocoder> _geocoderList = new List<IAddressGeocoder>();

    IAddressProcessorFactory _addressProcessorFactory;

    /// <summary>
    /// Create an AddressValidatorComposite from the provider order listed in the config file
    /// </summary>
    public AddressProcessorComposite()
    {
        //Default to new factory                
        _addressProcessorFactory = new AddressProcessorFactory();
        // Each entry becomes a processor in ResultProvidersLoad, so a Composite entry here would
        // have the factory build a composite inside a composite.
        _validatorProviderList = AddressValidationConfig.ValidateProviderOrderGet();
        _geocoderProviderList = AddressValidationConfig.GeocodeProviderOrderGet();             
        ResultProvidersLoad();
    }

    public DateTime? GetExpirationDate()
    {
        return null;
    }

    public bool CanValidate(IAddress Address)
    {
        return true;
    }

    /// <summary>
    /// Validate an Address object by calling all contained validators, concurrently if multi-threading is enabled
    /// </summary>
    /// <param name="Address">Address to be validated</param>
    /// <returns>Address.AddressProcessResult</returns>
    public AddressProcessResult Validate(IAddress Address)
    {
        // GetSetting's result is lowercased before comparing, so "True" and "TRUE" also turn
        // threading on.
        if (AddressValidationConfig.GetSetting("EnableMultiThreading").ToLower() == "true")
        {
            List<Func<IAddress, AddressProcessResult>> taskList = new List<Func<IAddress, AddressProcessResult>>();

            foreach (var validator in _validatorList)
            {
                if (validator.CanValidate(Address))
                {
                    // Validators that decline the address are left out, so the sub-result count
                    // can be smaller than the configured list.
                    taskList.Add(validator.Validate);
                }
            }
            // Blocks until every validator returns; an exception in any one of them comes back
            // through EndInvoke and ends the whole call.
            AddressProcessResult result = ExecuteInParallel(taskList, Address);
            CompositeResultUpdate(result, Address);
            return result;
        }
        else
        {
            AddressProcessResult result = new AddressProcessResult();
            foreach (var validator in _validatorList)
            {
                if (validator.CanValidate(Address))
                {
                    result.SubResults.Add(validator.Validate(Address));
                }
            }
            CompositeResultUpdate(result, Address);
            return result;
        }
    }

    /// <summary>
    /// Iterate over an address source and validate them one-by-one
    /// </summary>
    /// <param name="AddressList">A list of Address objects to process</param>                
    /// <returns>A List of Address.AddressProcessResult objects</returns>
    public List<AddressProcessResult> ValidateList(List<IAddress> AddressList)
    {
        List<AddressProcessResult> arResults = new List<AddressProcessResult>();

        foreach (IAddress address in AddressList)
        {
            arResults.Add(Validate(address));
        }

        return arResults;
    }

    public bool CanGeocode(IAddress Address)
    {
        return true;
    }

    /// <summary>
    /// Geocode an Address object by concurrently calling all contained geocoders
    /// </summary>
    /// <param name="Address">Address to be geocoded</param>
    /// <returns>Address.AddressProcessResult</returns>
    public AddressProcessResult Geocode(IAddress Address)
    {
        List<Func<IAddress, AddressProcessResult>> taskList = new List<Func<IAddress, AddressProcessResult>>();

        foreach (var geocoder in _geocoderList)
        {
            if (geocoder.CanGeocode(Address))
            {
                taskList.Add(geocoder.Geocode);
            }
        }

        var result = ExecuteInParallel(taskList, Address);
        CompositeResultUpdate(result, Address);
        return result;
    }

    /// <summary>
    /// Iterate over an address source and geocode them one-by-one
    /// </summary>
    /// <param name="AddressList">A list of Address objects to process</param>
    /// <returns>A List of Address.AddressProcessResult objects</returns>
    public List<AddressProcessResult> GeocodeList(List<IAddress> AddressList)
    {
        List<AddressProcessResult> arResult = new List<AddressProcessResult>();
        foreach (IAddress address in AddressList)
        {
            arResult.Add(Geocode(address));
        }

        return arResult;
    }

    /// <summary>
    /// Starts every delegate before waiting on any, so the total wait is about the slowest provider
    /// rather than the sum of all. Sub-results keep TaskList order because EndInvoke runs by index.
    /// </summary>
    private AddressProcessResult ExecuteInParallel(List<Func<IAddress, AddressProcessResult>> TaskList, IAddress Address)
    {
        AddressProcessResult parentResult = new AddressProcessResult();
        List<IAsyncResult> asyncResults = new List<IAsyncResult>();

        foreach (var task in TaskList)
        {
            // Delegate BeginInvoke is only supported on .NET Framework, which this library
            // targets.
            var asyncResult = task.BeginInvoke(Address, null, null);
            asyncResults.Add(asyncResult);
        }

        for (int i = 0; i < TaskList.Count; i++)
        {
            parentResult.SubResults.Add(TaskList[i].EndInvoke(asyncResults[i]));
        }

        return parentResult;
    }

    private void ResultProvidersLoad()
    {
        foreach (var validator_type in _validatorProviderList)
        {
            this._validatorList.Add(_addressProcessorFactory.ValidatorGet(validator_type));
        }
        foreach (var geocoder_type in _geocoderProviderList)
        {
            this._geocoderList.Add(_addressProcessorFactory.GeocoderGet(geocoder_type));
        }
    }

    /// <summary>
    /// A suite method: call validate and geocode using the validator and geocoder in config
    /// </summary>
    /// <param name="Address"></param>
    /// <returns></returns>
    public AddressCleanseResult ValidateAndGeocode(IAddress Address)
    {
        return ValidateAndGeocode(Address, ResultProvider.Composite, ResultProvider.Composite);
    }

    /// <summary>
    /// Relies on ValidateAndGeocode always putting the validation result at index 0 of ResultList.
    /// IsValid is then re-read because the suite check can change it.
    /// </summary>
    public AddressCleanseResult ValidateAndGeocodeWithSuite(IAddress Address)
    {
        var val_result = ValidateAndGeocode(Address, ResultProvider.Composite, ResultProvider.Composite);
        SuiteValidator suiteValidator = new SuiteValidator();
        suiteValidator.ValidateSuite(val_result.ResultList[0]);
        val_result.IsValid = val_result.ResultList[0].IsValid;
        return val_result;
    }

    /// <summary>
    /// Validate the address with the given validator, then geocode it with the given geocoder
    /// </summary>
    /// <param name="Address"></param>
    /// <param name="Validator"></param>
    /// <param name="Geocoder"></param>
    /// <returns></returns>
    public AddressCleanseResult ValidateAndGeocode(IAddress Address, ResultProvider Validator, ResultProvider Geocoder)
    {
        AddressCleanseResult Result = new AddressCleanseResult();
        // Builds fresh processors for each call instead of reusing the loaded lists, and disposes
        // them before returning; Composite here builds a new composite that reads config again.
        IAddressValidator validator = _addressProcessorFactory.ValidatorGet(Validator);
        AddressProcessResult validate_result;
        IAddressGeocoder geocoder = _addressProcessorFactory.GeocoderGet(Geocoder);
        AddressProcessResult geocode_result;

        //get validation result 
        validate_result = validator.Validate(Address);
        Result.ValidatedBy = validate_result.ResultProvider;
        Result.Address = validate_result.Address;
        Result.IsValid = validate_result.IsValid;
        Result.ResultList.Add(validate_result);

        //use validation to get geo codes
        if (Result.IsValid)
        {
            // A valid result geocodes the cleansed address, so the corrected ZIP+4 from validation
            // is used.
            geocode_result = geocoder.Geocode(Result.Address);
        }
        else
        {
            //get geocode from address without zip4, because the zip4 given by the original may be invalid
            Address.PostalCodeExtended = string.Empty;
            geocode_result = geocoder.Geocode(Address);
        }
        Result.ResultList.Add(geocode_result);
        // An invalid geocode result is still kept in ResultList for inspection, but LatLong and
        // GeocodedBy stay at their defaults.
        if (geocode_result.IsValid)
        {
            Result.LatLong = geocode_result.LatLong;
            Result.GeocodedBy = geocode_result.ResultProvider;
            Result.IsGeocoded = true;
        }
        validator.Dispose();
        geocoder.Dispose();
        return Result;
    }

    /// <summary>
    /// Set the higher-priority result as the composite result
    /// This is how we "decide" which component result to "believe."
    /// </summary>
    /// <param name="Result"></param>
    internal void CompositeResultUpdate(AddressProcessResult Result, IAddress Address)
    {
        //Pick the "best" result in the collection, we do this by finding the prioritized validator and geocode results.
        Result.IsValid = false;
        // Resets to the default so the first valid sub-result is compared against "no provider
        // yet".
        Result.ResultProvider = default(ResultProvider);
        if (Result.SubResults.Count > 0)
        {
            // Takes its type from the first sub-result, so an empty SubResults list leaves
            // ResultType unchanged.
            Result.ResultType = Result.SubResults[0].ResultType;
        }

        foreach (AddressProcessResult subResult in Result.SubResults)
        {
            //sub result already prioritized
            if (subResult.IsValid)
                if (subResult.ResultType == ResultType.AddressValidation)
                {
                    // Checks provider priority using the configured validator order; a
                    // lower-priority valid result never replaces a higher-priority one.
                    if (subResult.ResultProvider.IsBetterThan(_validatorProviderList, Result.ResultProvider))
                    {
                        ResultCopy(subResult, Result);
                    }
                    // if the composite result comes from Melissa, MapPointWebService or BingMaps, take zip4, dp and cd from this result
                    if (Result.ResultProvider == ResultProvider.Melissa || Result.ResultProvider == ResultProvider.MapPointWebService || Result.ResultProvider == ResultProvider.BingMaps)
                    {
                        // Result.Address is the same object as the copied sub-result's Address, so
                        // this also changes that sub-result.
                        Result.Address.PostalCodeExtended = subResult.Address.PostalCodeExtended;
                        Result.Address.DeliveryPoint = subResult.Address.DeliveryPoint;
                        Result.Address.CheckDigit = subResult.Address.CheckDigit;
                    }

                    // Delivery type always comes from the Melissa result when that result is valid,
                    // whichever provider won.
                    if (subResult.ResultProvider == ResultProvider.Melissa && subResult.IsValid)
                    {
                        Result.Address.DeliveryType = subResult.Address.DeliveryType;
                    }
                }
                else if (subResult.ResultType == ResultType.AddressGeocode)
                {
                    // Geocoding results are ranked by LatLong quality rather than by provider
                    // order.
                    if ( subResult.LatLong.IsBetterThan(Result.LatLong))
                    {
                        ResultCopy(subResult, Result);
                    }
                }
        }
        // With no valid sub-result, Result.Address must already be non-null here, or these
        // assignments throw.
        if (!Result.IsValid)
        {
            // copy the original address in validation failure
            Result.Address.StreetAddress = Address.StreetAddress;
            Result.Address.City = Address.City;
            Result.Address.StateProvince = Address.StateProvince;
            Result.Address.PostalCode = Address.PostalCode;
            Result.Address.PostalCodeExtended = Address.PostalCodeExtended;
            // copy the footnote, dpv as well
            AddressProcessResult melissaResult = null;
            // Only the first Melissa sub-result is used for the DPV data.
            foreach (AddressProcessResult subResult in Result.SubResults)
            {
                if (subResult.ResultProvider == ResultProvider.Melissa)
                {
                    melissaResult = subResult;
                    break;
                }
            }
            if (melissaResult != null)
            {
                Result.DPVFootnotes = melissaResult.DPVFootnotes;
                Result.DPVResult = melissaResult.DPVResult;
            }
        }
    }

    private void ResultCopy(AddressProcessResult ResultSource, AddressProcessResult ResultDestination)
    {
        // Copies the reference, so later edits to Result.Address also show up in the source
        // sub-result.
        ResultDestination.Address = ResultSource.Address;
        ResultDestination.LatLong = ResultSource.LatLong;
        ResultDestination.IsValid = ResultSource.IsValid;
        ResultDestination.MethodCode = ResultSource.MethodCode;
        ResultDestination.ResultCode = ResultSource.ResultCode;
        ResultDestination.ResultDate = ResultSource.ResultDate;
        ResultDestination.ResultDescription = ResultSource.ResultDescription;
        ResultDestination.ResultProvider = ResultSource.ResultProvider;
        ResultDestination.ResultProviderVersion = ResultSource.ResultProviderVersion;
        ResultDestination.ResultType = ResultSource.ResultType;
        ResultDestination.StatusCode = ResultSource.StatusCode;
        ResultDestination.TopScore = ResultSource.TopScore;
        ResultDestination.DPVFootnotes = ResultSource.DPVFootnotes;
        ResultDestination.DPVResult = ResultSource.DPVResult;
    }

    #region IDisposable Members

    protected virtual void Dispose(bool DisposeManagedResources)
    {
        //Free any nested disposable objects
        if (!this._disposed)
        {
            // Contained processors are only disposed on an explicit Dispose; a finalizer call
            // skips them because they may already be finalized.
            if (DisposeManagedResources)
            {
                foreach (IAddressValidator validator in this._validatorList)
                {
                    validator.Dispose();
                }
                foreach (IAddressGeocoder geocoder in this._geocoderList)
                {
                    geocoder.Dispose();
                }
            }

            this._disposed = true;
        }
    }

    public void Dispose()
    {
        this.Dispose(true);

        System.GC.SuppressFinalize(this);
    }

    ~AddressProcessorComposite()
    {
        this.Dispose(false);
    }

    #endregion
}
