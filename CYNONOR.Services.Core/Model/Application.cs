/*
 * Entity for a configured application, stored in table Config.Application and keyed by
 * ApplicationID through ApplicationMap.
 */
using System;
using System.Data.Entity.ModelConfiguration;

namespace CYNONOR.Services.Core.Model
{
    public class Application
    {
        public int ApplicationID { get; set; }
        public string Name { get; set; }
        public Guid AppCode { get; set; }
        public bool IsActive { get; set; }
    }

    public class ApplicationMap : EntityTypeConfiguration<Application>
    {
        public ApplicationMap()
        {
            // Only the key and table are set here; the other properties follow Entity Framework
            // conventions.
            this.HasKey(x => x.ApplicationID);
            this.ToTable("Application", "Config");
        }
    }
}
