using System.Data.Entity.ModelConfiguration;
using CYNONOR.Services.Geography.Core.Model;

namespace CYNONOR.Services.Geography.Infrastructure.Model.Geography
{
    /// <summary>
    /// Maps StateProvince to uvwStateProvince, keyed by Code together with CountryCode, so the same
    /// code can exist in different countries.
    /// </summary>
    public class StateProvinceMap : EntityTypeConfiguration<StateProvince>
    {
        public StateProvinceMap()
        {
            HasKey(x => new { x.Code, x.CountryCode });
            ToTable("uvwStateProvince");
        }
    }
}
