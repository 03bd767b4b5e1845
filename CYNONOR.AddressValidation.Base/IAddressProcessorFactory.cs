namespace CYNONOR.AddressValidation.Base
{
    public interface IAddressProcessorFactory
    {        
        /// <summary>
        /// Both methods take a ResultProvider to choose the implementation.
        /// </summary>
        IAddressGeocoder GeocoderGet(ResultProvider GeocoderType);
        IAddressValidator ValidatorGet(ResultProvider ValidatorType);
    }
}
