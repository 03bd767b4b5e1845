/*
 * Read-only lookups of states or provinces, counties and DMAs, each sorted by name. Every method
 * opens its own "GeographyContext" unit of work and builds a filtered, ordered query. It then
 * reads the query through FromCache with a 24-hour duration and calls ToList while the unit of
 * work is still open. The lists are complete in memory before disposal, so callers never touch a
 * closed context.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using CYNONOR.Services.Geography.Core.Model;
using CYNONOR.Services.Geography.Core.Services;
using CYNONOR.Data.EntityFramework.UnitOfWork;
using CYNONOR.Services.WCF.Security;
using CYNONOR.Services.WCF;
using EntityFramework.Caching;
using EntityFramework.Extensions;

namespace CYNONOR.Services.Geography.Infrastructure.Services
{
    [ServiceID(4)]
    [AppCodeCheckAttribute]
    public class GeographyService : IGeographyService
    {
        private readonly IUnitOfWorkFactory _unitOfWorkFactory;

        public GeographyService(IUnitOfWorkFactory UnitOfWorkFactory)
        {
            _unitOfWorkFactory = UnitOfWorkFactory;
        }

        public List<StateProvince> GetStates(string CountryCode)
        {
            using (var uow = _unitOfWorkFactory.Create("GeographyContext"))
            {
                // Territories are excluded, so only states or provinces of the given country code
                // are returned, ordered by Name.
                return uow.Query<StateProvince>()
                          .Where(s => s.CountryCode == CountryCode && !s.IsTerritory)
                          .OrderBy(s => s.Name)
                          .FromCache(CachePolicy.WithDurationExpiration(TimeSpan.FromHours(24)))
                          .ToList();
            }
        }

        public List<County> GetCounties(string CountryCode, string State)
        {
            using (var uow = _unitOfWorkFactory.Create("GeographyContext"))
            {
                // Counties are filtered by State alone and ordered by county name.
                return uow.Query<County>()
                          .Where(c => c.State == State)
                          .OrderBy(c => c.Name)
                          .FromCache(CachePolicy.WithDurationExpiration(TimeSpan.FromHours(24)))
                          .ToList();
            }
        }

        public List<DMA> GetDMAs(string CountryCode, string State)
        {
            using (var uow = _unitOfWorkFactory.Create("GeographyContext"))
            {
                // DMAs are filtered by State and ordered by DMAName, the same field used in their
                // key.
                return uow.Query<DMA>()
                          .Where(d => d.State == State)
                          .OrderBy(d => d.DMAName)
                          .FromCache(CachePolicy.WithDurationExpiration(TimeSpan.FromHours(24)))
                          .ToList();
            }
        }
    }
}
