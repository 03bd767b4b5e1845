using CYNONOR.Data.EntityFramework;
using System.Data.Entity;

namespace CYNONOR.Services.Geography.Infrastructure.Model
{
    /// <summary>
    /// An Entity Framework context built from a connection string. Its static constructor runs once
    /// and sets a null initializer, so Entity Framework never creates or alters the database for
    /// it.
    /// </summary>
    public class GeographyDbContext : DbContextBase
    {
        public GeographyDbContext(string ConnectionString) : base(ConnectionString) { }

        static GeographyDbContext()
        {
            Database.SetInitializer<GeographyDbContext>(null);
        }
    }
}
