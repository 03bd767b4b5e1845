/*
 * Maps AddressServiceLog to the table AddressService in the Log schema, keyed by
 * AddressServiceLogID. The database generates that key as an identity value, so the logger adds
 * rows without setting it.
 */
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;
using CYNONOR.Services.Geography.Core.Model;

namespace CYNONOR.Services.Geography.Infrastructure.Model
{
    public class AddressServiceLogMap : EntityTypeConfiguration<AddressServiceLog>
    {
        public AddressServiceLogMap()
        {
            // Primary Key
            HasKey(x => x.AddressServiceLogID);

            // Table
            ToTable("AddressService", "Log");

            // Identity
            Property(x => x.AddressServiceLogID)
                .HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity);
        }
    }
}
