namespace CYNONOR.AddressValidation.Base
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Validates one address or a list into AddressProcessResult values, reports support through
    /// CanValidate, and may expose an expiration date.
    /// </summary>
    public interface IAddressValidator : IDisposable
    {
        bool CanValidate(IAddress Address);
        AddressProcessResult Validate(IAddress Address);
        List<AddressProcessResult> ValidateList(List<IAddress> AddressList);
        DateTime? GetExpirationDate();
    }
}
