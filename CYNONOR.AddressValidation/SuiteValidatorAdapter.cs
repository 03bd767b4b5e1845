/*
 * Wraps another address validator and forwards each call to it. Only single-address Validate adds
 * the suite check, so ValidateList results come back unchanged. Dispose disposes the wrapped
 * validator, so the adapter owns it.
 */
using System;
using System.Collections.Generic;
using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation;

/// <summary>
/// Validates through the wrapped validator, then applies the suite check to the result.
/// </summary>
public class SuiteValidatorAdapter : IAddressValidator
{
    private readonly IAddressValidator _validator;

    public SuiteValidatorAdapter(IAddressValidator Validator)
    {
        _validator = Validator;
    }

    public bool CanValidate(IAddress Address)
    {
        return _validator.CanValidate(Address);
    }

    public AddressProcessResult Validate(IAddress Address)
    {
        AddressProcessResult result = _validator.Validate(Address);
        // Changes the returned result in place: a valid result whose DPV reports missing or
        // incorrect suite information becomes invalid, and so does its Address.
        new SuiteValidator().ValidateSuite(result);
        return result;
    }

    public List<AddressProcessResult> ValidateList(List<IAddress> AddressList)
    {
        return _validator.ValidateList(AddressList);
    }

    public DateTime? GetExpirationDate()
    {
        return _validator.GetExpirationDate();
    }

    public void Dispose()
    {
        _validator.Dispose();
    }
}
