/*
 * Writes one AddressServiceLog row for each logged address service call. Each row combines the
 * request's validator, geocoder and suite with the returned cleansed address, validity and
 * coordinates. Log reads Inputs[0] as an AddressRequest and ReturnValue as an AddressResult. Each
 * call opens its own "ServiceContext" unit of work, adds the row and saves it.
 */
using CYNONOR.Data.EntityFramework.UnitOfWork;
using CYNONOR.Services.Core.Logging;
using CYNONOR.Services.Geography.Core.Model;

namespace CYNONOR.Services.Geography.Infrastructure.Logging
{
    public class AddressServiceLogger : IServiceLogger
    {
        private readonly IUnitOfWorkFactory _unitOfWorkFactory;

        public AddressServiceLogger(IUnitOfWorkFactory UnitOfWorkFactory)
        {
            _unitOfWorkFactory = UnitOfWorkFactory;
        }


        public void Log(int ServiceLogID, object[] Inputs, object[] Outputs, object ReturnValue)
        {
            AddressRequest req = Inputs[0] as AddressRequest;
            AddressResult result = ReturnValue as AddressResult;

            AddressServiceLog log = new AddressServiceLog
            {
                ServiceLogID = ServiceLogID,
                Address = result.Address.StreetAddress,
                City = result.Address.City,
                StateProvince = result.Address.StateProvince,
                PostalCode = result.Address.PostalCode,
                PostalCodeExtended = result.Address.PostalCodeExtended,
                CountryCode = result.Address.CountryCode,
                Latitude = (result.LatLong != null) ? (decimal?)result.LatLong.Latitude : null,
                Longitude = (result.LatLong != null) ? (decimal?)result.LatLong.Longitude : null,
                IsValid = result.Address.IsValid,
                Validator = req.Validator,
                Geocoder = req.Geocoder,
                ValidateSuite = req.ValidateSuite
            };
            
            using  (var uow = _unitOfWorkFactory.Create("ServiceContext"))
            {
                uow.Add(log);
                // SaveChanges must run before the unit of work is disposed, or the added row is
                // not stored.
                uow.SaveChanges();
            }
        }
    }
}
