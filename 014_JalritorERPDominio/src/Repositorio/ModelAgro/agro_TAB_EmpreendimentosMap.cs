/*
 * Maps Empreendimentos to agro.TAB_Empreendimentos keyed on Cod, making it the required parent of
 * activity rows and of Empreendimentos-Talhoes link rows, both through CodEmpreendimentos.
 */
using System.Data.Entity.ModelConfiguration;


namespace Jalritor.ERP.Dominio.Repositorio.ModelAgro
{
    internal class agro_TAB_EmpreendimentosMap : EntityTypeConfiguration<agro_TAB_Empreendimentos>
    {
        public agro_TAB_EmpreendimentosMap()
        {
            this.ToTable("TAB_Empreendimentos", "agro");
            this.HasKey(s => s.Cod);

            // Deleting an Empreendimento that still has activities is refused rather than
            // cascaded.
            this.HasMany(e => e.agro_TAB_Atividades)
               .WithRequired(e => e.agro_TAB_Empreendimentos)
               .HasForeignKey(e => e.CodEmpreendimentos)
               .WillCascadeOnDelete(false);

            // Link rows must also be removed first, since this relationship does not cascade
            // either.
            this.HasMany(e => e.agro_TAB_EmpreendimentosTalhoes)
               .WithRequired(e => e.agro_TAB_Empreendimentos)
               .HasForeignKey(e => e.CodEmpreendimentos)
               .WillCascadeOnDelete(false);
        }
    }
}
