/*
 * Entity Framework context that exposes the reporting tables as sets, built either from a given
 * connection string or from the configured "Entities" entry.
 */
using System.Data.Entity;

namespace bradavel.reporting.data.entities
{
    public class Entities : DbContext
    {
        public Entities(string _ConnectionString) : base(_ConnectionString)
        {
        }

        public Entities() : base("name=Entities")
        {
        }

        public virtual DbSet<AssignGroupsReports> AssignGroupsReports { get; set; }
        public virtual DbSet<DataTypes> DataTypes { get; set; }
        public virtual DbSet<Groups> Groups { get; set; }
        public virtual DbSet<Reports> Reports { get; set; }
        public virtual DbSet<SettingKeys> SettingKeys { get; set; }
        public virtual DbSet<SettingKeyTexts> SettingKeyTexts { get; set; }
        public virtual DbSet<SettingKeyValues> SettingKeyValues { get; set; }
        public virtual DbSet<Settings> Settings { get; set; }

        protected override void OnModelCreating(DbModelBuilder modelBuilder)
        {
            // The model must come from mapping metadata in the connection string, so any attempt
            // at code-first model building stops here with an exception.
            throw new System.Data.Entity.Infrastructure.UnintentionalCodeFirstException();
        }
    }
}
