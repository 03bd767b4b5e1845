/*
 * Entity Framework context whose static constructor turns off database initialization, so the
 * context does not create or alter the schema.
 */
using CYNONOR.Data.EntityFramework;
using System.Data.Entity;
using System.Data.Entity.Infrastructure;
using System.Data.Common;

namespace CYNONOR.Services.Core.Model
{
    public class ServiceDbContext : DbContextBase
    {
        static ServiceDbContext()
        {
            Database.SetInitializer<ServiceDbContext>(null);
        }

        public ServiceDbContext(string ConnectionString)
            : base(ConnectionString)
        { }
    }
}
