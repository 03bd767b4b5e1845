/*
 * Returns the expiration date reported by the validator whose provider number is in the request.
 * CanExecute accepts every request. Execute builds that validator through the factory, reads
 * GetExpirationDate and disposes the validator.
 */
using System;
using CYNONOR.Services.Core.Commands;
using CYNONOR.Services.Geography.Core.Model;
using CYNONOR.AddressValidation;
using CYNONOR.AddressValidation.Base;
using AutoMapper;

namespace CYNONOR.Services.Geography.Infrastructure.Commands
{
    public class ExpirationDateCommand : ICommand<ExpirationDateRequest, DateTime?>
    {
        public bool CanExecute(ExpirationDateRequest Request)
        {
            return true;
        }

        public DateTime? Execute(ExpirationDateRequest Request)
        {
            AddressProcessorFactory processorFactory = new AddressValidation.AddressProcessorFactory();
            ResultProvider validatorType = (ResultProvider)Request.ResultProvider;
            DateTime? expirationDate;

            // The second argument is false here. The address command passes the request's
            // ValidateSuite in this position instead.
            using (IAddressValidator addressValidator = processorFactory.ValidatorGet(validatorType, false))
            {
                expirationDate = addressValidator.GetExpirationDate();
            }

            return expirationDate;
        }
    }
}
