/*
 * Maps the status entity to agro.TAB_AtividadesStatus keyed on Cod; activities and Empreendimentos
 * rows must each reference one status, through different foreign key columns.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    internal class agro_TAB_AtividadesStatusMap : EntityTypeConfiguration<agro_TAB_AtividadesStatus>
    {
        public agro_TAB_AtividadesStatusMap()
        {
            this.ToTable("TAB_AtividadesStatus", "agro");
            this.HasKey(s => s.Cod);

            // Activities point here through CodAtividadesStatus, and deletes do not cascade.
            this.HasMany(e => e.agro_TAB_Atividades)
               .WithRequired(e => e.agro_TAB_AtividadesStatus)
               .HasForeignKey(e => e.CodAtividadesStatus)
               .WillCascadeOnDelete(false);
            // Empreendimentos use CodStatus instead, so a status still used by either set cannot
            // be deleted.
            this.HasMany(e => e.agro_TAB_Empreendimentos)
               .WithRequired(e => e.agro_TAB_AtividadesStatus)
               .HasForeignKey(e => e.CodStatus)
               .WillCascadeOnDelete(false);
        }
    }
}
