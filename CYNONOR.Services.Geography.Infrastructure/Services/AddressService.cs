/*
 * The address service, whose operations each pass a request to the injected command processor and
 * return its result. The request and result types are given as generic arguments. Only
 * ValidateAndGeocode carries the CustomLoggerAttribute that names AddressServiceLogger. The logger
 * relies on this operation's input being an AddressRequest and its return value an AddressResult.
 * ExpirationDateGet first turns its string ID into an int request.
 */
using System;
using CYNONOR.Services.Geography.Core.Model;
using CYNONOR.Services.Geography.Core.Services;
using CYNONOR.Services.Core.Commands;
using CYNONOR.Services.WCF;
using CYNONOR.Services.WCF.Logging;
using CYNONOR.Services.Geography.Infrastructure.Logging;
using CYNONOR.Services.WCF.Security;

namespace CYNONOR.Services.Geography.Infrastructure.Services
{
    [ServiceID(1)]
    [AppCodeCheckAttribute]
    public class AddressService : IAddressService
    {
        private readonly ICommandProcessor _commandProcessor;

        public AddressService(ICommandProcessor CommandProcessor)
        { 
            _commandProcessor = CommandProcessor;
        }

        [CustomLoggerAttribute(typeof(AddressServiceLogger))]
        public AddressResult ValidateAndGeocode(AddressRequest Request)
        {
            return _commandProcessor.Process<AddressRequest, AddressResult>(Request);
        }

        public StreetDataResult StreetDataGet(StreetDataRequest Request)
        {
            return _commandProcessor.Process<StreetDataRequest, StreetDataResult>(Request);
        }

        public GeocodeResult Geocode(GeocodeRequest Request)
        {
            return _commandProcessor.Process<GeocodeRequest, GeocodeResult>(Request);
        }

        public ParsedAddress ParseAddress(Address Address)
        {
            return _commandProcessor.Process<Address, ParsedAddress>(Address);
        }

        /// <summary>
        /// Convert.ToInt32 turns null into 0, throws FormatException for non-numeric text, and
        /// throws OverflowException for values outside the int range.
        /// </summary>
        public DateTime? ExpirationDateGet(string ResultProviderID)
        {
            ExpirationDateRequest req = new ExpirationDateRequest
            {
                ResultProvider = Convert.ToInt32(ResultProviderID)
            };

            return _commandProcessor.Process<ExpirationDateRequest, DateTime?>(req);
        }
    }
}
