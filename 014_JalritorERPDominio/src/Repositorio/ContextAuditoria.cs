/*
 * Context of the separate audit database.
 */
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio.ModelAuditoria;

namespace Jalritor.ERP.Dominio.Repositorio
{
    /// <summary>
    /// Context of the separate audit database, holding only TAB_Auditoria.
    /// </summary>
    public class ContextAuditoria : Jalritor.Util.Repositorio.Context.Context
    {
        static ContextAuditoria()
        {
            // With no initializer, Entity Framework neither creates nor checks this database.
            Database.SetInitializer<ContextAuditoria>(null);
        }

        public ContextAuditoria(string connStr) : base(connStr) { }

        public virtual DbSet<TAB_Auditoria> TAB_Auditoria { get; set; }

        protected override void OnModelCreating(DbModelBuilder modelBuilder)
        {
            // Only TAB_Auditoria's mapping is registered, so this context sees no ERP table.
            modelBuilder.Configurations.Add(new TAB_AuditoriaMap());
        }
    }
}
