/*
 * Postal code operations. Each one wraps its arguments in a request object and passes it to the
 * injected command processor, with the request and result types as generic arguments. CityStateGet
 * handles a single code. PostalCodeGet and PostalCodeValidate take several codes at once for one
 * country. The class holds no state apart from the processor.
 */
using CYNONOR.Services.Geography.Core.Model;
using CYNONOR.Services.Geography.Core.Services;
using CYNONOR.Services.Core.Commands;
using CYNONOR.AddressValidation;
using CYNONOR.Services.WCF.Security;
using CYNONOR.Services.WCF;

namespace CYNONOR.Services.Geography.Infrastructure.Services
{
    [ServiceID(2)]
    [AppCodeCheckAttribute]
    public class PostalCodeService : IPostalCodeService
    {
        private readonly ICommandProcessor _commandProcessor;

        public PostalCodeService(ICommandProcessor CommandProcessor)
        {
            _commandProcessor = CommandProcessor;
        }

        public CityStateResult CityStateGet(string CountryCode, string PostalCode)
        {
            // The country code travels with the postal code, because the same postal text can mean
            // different places in different countries.
            PostalCodeRequest req = new PostalCodeRequest
            {
                CountryCode = CountryCode,
                PostalCode = PostalCode
            };
            return _commandProcessor.Process<PostalCodeRequest, CityStateResult>(req);
        }

        public PostalCodeResult[] PostalCodeGet(string CountryCode, string[] PostalCodes)
        {
            // The whole array goes in one request, and the processor returns one PostalCodeResult
            // array for it.
            PostalCodeInfoRequest req = new PostalCodeInfoRequest
            {
                CountryCode = CountryCode,
                PostalCodes = PostalCodes
            };
            return _commandProcessor.Process<PostalCodeInfoRequest, PostalCodeResult[]>(req);
        }

        /// <summary>
        /// The Core.Model prefix is needed because CYNONOR.AddressValidation, which is also
        /// imported, declares types with the same names.
        /// </summary>
        public Core.Model.PostalCodeValidateResult PostalCodeValidate(string CountryCode, string[] PostalCodes)
        {
            Core.Model.PostalCodeValidateRequest req = new PostalCodeValidateRequest
            {
                CountryCode = CountryCode,
                PostalCodes = PostalCodes
            };
            // The generic arguments pick the validate request and result types.
            return _commandProcessor.Process<PostalCodeValidateRequest, Core.Model.PostalCodeValidateResult>(req);
        }
    }
}
