namespace CYNONOR.AddressValidation.Base
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Geocodes one address or a list into AddressProcessResult values; CanGeocode reports support;
    /// implementers are disposable.
    /// </summary>
    public interface IAddressGeocoder : IDisposable
    {
        bool CanGeocode(IAddress Address);
        AddressProcessResult Geocode(IAddress Address);
        List<AddressProcessResult> GeocodeList(List<IAddress> AddressList);
    }
}
