using CYNONOR.AddressValidation.Base;

namespace CYNONOR.AddressValidation;

/// <summary>
/// Rejects a valid result whose DPV check says the secondary (suite) information is missing or
/// incorrect.
/// </summary>
public class SuiteValidator
{
    public void ValidateSuite(AddressProcessResult Result)
    {
        if (Result.IsValid && (Result.DPVResult == DPVResult.SecondaryAddressInfoMissing || Result.DPVResult == DPVResult.SecondaryAddressInfoIncorrect))
        {
            Result.IsValid = false;
            Result.Address.IsValid = false;
        }
    }
}
