using CYNONOR.AddressValidation.Adapters;
using CYNONOR.AddressValidation.Base;
using CYNONOR.AddressValidation.Logging;

namespace CYNONOR.AddressValidation;

/// <summary>
/// A factory class for generating validator objects; 
/// This object is injectable as an abstract factory
/// </summary>
public class AddressProcessorFactory : IAddressProcessorFactory
{
 
   /// <summary>
   /// Return the validator object based on the config setting
   /// </summary>
   /// <param name="ValidatorType">Type of the validator</param>
   /// <returns>An IAddressValidator object</returns>
    public IAddressValidator ValidatorGet(ResultProvider ValidatorType)
    {
        IAddressValidator validator = null;

        switch (ValidatorType)
        {
            case ResultProvider.FENTARO: 
                validator = new FENTAROAdapter();
                break;

            case ResultProvider.Melissa:
                validator = new MelissaAddressCheck();
                break;

            case ResultProvider.MapPointWebService: 
                validator = new MapPointWebServiceAdapter();
                break;

            case ResultProvider.DOTS:
                validator = new DOTSCanadaAdapter();
                break;

            case ResultProvider.Composite:
                validator = new AddressProcessorComposite();
                break;

            case ResultProvider.BingMaps:
                validator = new BingMapsRestAdapter(new HttpService());
                break;

            case ResultProvider.EsriNALocator:
                validator = new EsriGeocoder(new HttpService());
                break;

            case ResultProvider.Google:
                validator = new GoogleAdapter();
                break;
        }

        // We don't want to log whenever we are creating composite, because its contained processors are already logged
        // A provider with no validator gives null, unwrapped.
        if (validator != null && ValidatorType != ResultProvider.Composite && AddressValidationConfig.GetSetting("EnableLogging").ToLower() == "true")
        {
            validator = new LoggingAddressValidator(validator);
        }

        return validator;
    }

    /// <summary>
    /// Return the validator object based on the config setting, optionally wrapped for suite validation
    /// </summary>
    /// <param name="ValidatorType">Type of the validator</param>
    /// <returns>An IAddressValidator object</returns>
    public IAddressValidator ValidatorGet(ResultProvider ValidatorType, bool ValidateSuite)
    {
        IAddressValidator validator = ValidatorGet(ValidatorType);

        // The suite wrapper goes outside any logging wrapper.
        if (ValidateSuite)
            return new SuiteValidatorAdapter(validator);
        else
            return validator;
    }

    /// <summary>
    /// Return the geocoder object based on the config setting
    /// </summary>
    /// <param name="GeocoderType">Type of the geocoder</param>
    /// <returns>An IAddressGeocoder object designed just for geocoding</returns>
    public IAddressGeocoder GeocoderGet(ResultProvider GeocoderType)
    {
        // DOTS has no geocoder, so it falls through to null here, with or without logging.
        IAddressGeocoder geocoder = null;

        switch (GeocoderType)
        {
            case ResultProvider.Melissa:
                geocoder = new MelissaGeocoder();
                break;
            case ResultProvider.MapPointWebService:
                geocoder = new MapPointWebServiceAdapter();
                break;
            case ResultProvider.Composite:
                geocoder = new AddressProcessorComposite();
                break;
            case ResultProvider.FENTARO:
                geocoder = new FENTAROAdapter();
                break;
            case ResultProvider.BingMaps:
                geocoder = new BingMapsRestAdapter(new HttpService());
                break;
            case ResultProvider.EsriNALocator:
                geocoder = new EsriGeocoder(new HttpService());
                break;
            case ResultProvider.Google:
                geocoder = new GoogleAdapter();
                break;
        }
        
        // We don't want to log whenever we are creating composite, because its contained processors are already logged
        if (geocoder != null && GeocoderType != ResultProvider.Composite && AddressValidationConfig.GetSetting("EnableLogging").ToLower() == "true")
        {
            geocoder = new LoggingAddressGeocoder(geocoder);
        }

        return geocoder;

    }
}
