/*
 * Maps crm_TAB_AtividadesPrioridades to its crm table and declares three one-to-many relationships
 * out of a priority row, each through a foreign key named CodAtividadesPrioridades, none cascading
 * deletes.
 */
using System.Data.Entity.ModelConfiguration;
using System.Linq.Expressions;
using System.Transactions;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    #pragma warning disable CS1591

    internal class crm_TAB_AtividadesPrioridadesMap : EntityTypeConfiguration<crm_TAB_AtividadesPrioridades>
    {
        public crm_TAB_AtividadesPrioridadesMap()
        {
            ToTable("TAB_AtividadesPrioridades", "crm");
            HasKey(s => s.Cod);

            // Optional, so a crm_TAB_Atividades row may hold a null CodAtividadesPrioridades; with
            // cascade off, deleting a priority does not remove those rows in the database.
            HasMany(e => e.crm_TAB_Atividades)
                .WithOptional(e => e.crm_TAB_AtividadesPrioridades)
                .HasForeignKey(e => e.CodAtividadesPrioridades)
                .WillCascadeOnDelete(false);

            // Required: each change row must reference an existing priority, and deleting a
            // referenced priority does not remove the change rows.
            HasMany(e => e.crm_TAB_AtividadesAlteracoesPrioridades)
                .WithRequired(e => e.crm_TAB_AtividadesPrioridades)
                .HasForeignKey(e => e.CodAtividadesPrioridades)
                .WillCascadeOnDelete(false);

            // Also required and non-cascading, so these rows block deletion of the priority they
            // reference.
            HasMany(e => e.crm_TAB_AtividadesGruposMatrizCriteriosSaida)
                .WithRequired(e => e.crm_TAB_AtividadesPrioridades)
                .HasForeignKey(e => e.CodAtividadesPrioridades)
                .WillCascadeOnDelete(false);
        }
    }
}
