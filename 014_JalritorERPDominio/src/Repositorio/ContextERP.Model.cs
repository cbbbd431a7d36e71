using System.Data.Entity;
using System.Data.Entity.ModelConfiguration.Conventions;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// The model of the ERP context: every *Map class of this assembly.
    /// </summary>
    public partial class ContextERP
    {
        /// <summary>
        /// Registers every EntityTypeConfiguration (*Map) of this assembly and the database's
        /// scalar functions. Table names are the entity names, so no pluralizing.
        /// </summary>
        protected override void OnModelCreating(DbModelBuilder modelBuilder)
        {
            modelBuilder.Conventions.Remove<PluralizingTableNameConvention>();
            modelBuilder.Configurations.AddFromAssembly(typeof(ContextERP).Assembly);
            modelBuilder.Conventions.Add(new FuncoesBanco());
        }
    }
}
