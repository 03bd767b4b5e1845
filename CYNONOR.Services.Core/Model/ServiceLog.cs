/*
 * Describes one logged service call and maps it to table Log.Service, with the database supplying
 * the ID and the creation date.
 */
using System;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace CYNONOR.Services.Core.Model
{
    /// <summary>
    /// This class represents the Log.Service entity
    /// </summary>
    public class ServiceLog
    {
        public int ServiceLogID { get; set; }
        public int ServiceID { get; set; }
        public int ApplicationID { get; set; }
        /// <summary>
        /// Nullable, so a call can be logged without a login or an app user.
        /// </summary>
        public int? LoginID { get; set; }
        public int? AppUserID { get; set; }
        public string ServiceOperation { get; set; }
        /// <summary>
        /// Duration of the call in whole milliseconds.
        /// </summary>
        public int ElapsedTimeMs { get; set; }
        public string Referrer { get; set; }
        public string UserAgent { get; set; }
        public string IPAddress { get; set; }
        public string HostName { get; set; }
        public DateTime CreateDate { get; set; }
    }
    /// <summary>
    /// This class configures EntityFramework's object-relational mapping information for 
    /// our ServiceLog class
    /// </summary>
    public class ServiceLogMap : EntityTypeConfiguration<ServiceLog>
    {
        public ServiceLogMap()
        {
            this.HasKey(x => x.ServiceLogID);
            this.ToTable("Service", "Log");
            // The database assigns the identity on insert, and Entity Framework reads it back into
            // ServiceLogID.
            this.Property(x => x.ServiceLogID).HasDatabaseGeneratedOption(DatabaseGeneratedOption.Identity);
            // Computed means Entity Framework does not write CreateDate and reloads the database's
            // value after saving.
            this.Property(x => x.CreateDate).HasDatabaseGeneratedOption(DatabaseGeneratedOption.Computed);
        }
    }
}
