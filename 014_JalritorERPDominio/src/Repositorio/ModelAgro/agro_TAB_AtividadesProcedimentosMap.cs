/*
 * Maps the entity to agro.TAB_AtividadesProcedimentos keyed on Cod, with each activity requiring
 * one procedure through CodAtividadesProcedimentos.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    internal class agro_TAB_AtividadesProcedimentosMap : EntityTypeConfiguration<agro_TAB_AtividadesProcedimentos>
    {
        public agro_TAB_AtividadesProcedimentosMap()
        {
            this.ToTable("TAB_AtividadesProcedimentos", "agro");
            this.HasKey(s => s.Cod);

            // Cascade is off, so a procedure that still has activities cannot be deleted until
            // those rows are removed.
            this.HasMany(e => e.agro_TAB_Atividades)
           .WithRequired(e => e.agro_TAB_AtividadesProcedimentos)
           .HasForeignKey(e => e.CodAtividadesProcedimentos)
           .WillCascadeOnDelete(false);
        }
    }
}
