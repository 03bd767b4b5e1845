namespace CYNONOR.AddressValidation.Base
{
    public interface IAddressProcessorFactory
    {        
        /// <summary>
        /// Both methods take a ResultProvider to choose the implementation, whatever the parameter
        /// name says.
        /// </summary>
        IAddressGeocoder GeocoderGet(ResultProvider ValidatorType);
        IAddressValidator ValidatorGet(ResultProvider ValidatorType);
    }
}
