using System.Data.Entity.ModelConfiguration;
using CYNONOR.Services.Geography.Core.Model;

namespace CYNONOR.Services.Geography.Infrastructure.Model.Geography
{
    /// <summary>
    /// Maps DMA to uvwDMA, keyed by the DMAName and State pair, so one DMA name can appear under
    /// several states.
    /// </summary>
    public class DMAMap : EntityTypeConfiguration<DMA>
    {
        public DMAMap()
        {
            HasKey(x => new { x.DMAName, x.State });
            ToTable("uvwDMA");
        }
    }
}
