using System.Data.Entity;

namespace bradavel.users.data.entities
{
    /// <summary>
    /// Code-first context over the existing [_user] tables; the connection string is the plain
    /// provider one that clsConnection.GetEntityConnection returns.
    /// </summary>
    public class Entities : DbContext
    {
        static Entities()
        {
            // The tables exist already, so the context must neither create nor check the database.
            Database.SetInitializer<Entities>(null);
        }

        public Entities(string _ConnectionString) : base(_ConnectionString)
        {
        }

        public virtual DbSet<Users> Users { get; set; }
        public virtual DbSet<UsersConditions> UsersConditions { get; set; }

        protected override void OnModelCreating(DbModelBuilder modelBuilder)
        {
            modelBuilder.Entity<Users>().ToTable("Users", "_user");
            modelBuilder.Entity<UsersConditions>().ToTable("UsersConditions", "_user");
            modelBuilder.Entity<UsersConditions>().HasRequired(c => c.Users).WithMany().HasForeignKey(c => c.FK_User);
        }
    }
}
