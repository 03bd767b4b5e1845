/*
 * Maps County to the US_County table and renames Code, Name and FIPS to the CountyCode, CountyName
 * and CountyFIPS columns.
 */
using System.Data.Entity.ModelConfiguration;
using CYNONOR.Services.Geography.Core.Model;

namespace CYNONOR.Services.Geography.Infrastructure.Model.Geography
{
    public class CountyMap : EntityTypeConfiguration<County>
    {
        public CountyMap()
        {
            // The key is the State and Code pair, so the same county code may appear in different
            // states.
            HasKey(x => new { x.State, x.Code });
            ToTable("US_County");
            Property(x => x.Code).HasColumnName("CountyCode");
            Property(x => x.Name).HasColumnName("CountyName");
            Property(x => x.FIPS).HasColumnName("CountyFIPS");
        }
    }
}
