/*
 * Maps Talhoes to agro.TAB_Talhoes keyed on Cod; each Talhao must belong to a property and is the
 * required parent of activities, Empreendimentos-Talhoes links and AtividadesTalhoes rows, all
 * through CodTalhoes.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    internal class agro_TAB_TalhoesMap : EntityTypeConfiguration<agro_TAB_Talhoes>
    {
        public agro_TAB_TalhoesMap()
        {
            this.ToTable("TAB_Talhoes", "agro");
            this.HasKey(s => s.Cod);

            this.HasMany(e => e.agro_TAB_Atividades)
               .WithRequired(e => e.agro_TAB_Talhoes)
               .HasForeignKey(e => e.CodTalhoes)
               .WillCascadeOnDelete(false);

            this.HasMany(e => e.agro_TAB_EmpreendimentosTalhoes)
               .WithRequired(e => e.agro_TAB_Talhoes)
               .HasForeignKey(e => e.CodTalhoes)
               .WillCascadeOnDelete(false);

            // None of the three relationships cascade, so a Talhao still referenced by any of them
            // cannot be deleted.
            this.HasMany(e => e.agro_TAB_AtividadesTalhoes)
               .WithRequired(e => e.agro_TAB_Talhoes)
               .HasForeignKey(e => e.CodTalhoes)
               .WillCascadeOnDelete(false);
        }
    }
}
