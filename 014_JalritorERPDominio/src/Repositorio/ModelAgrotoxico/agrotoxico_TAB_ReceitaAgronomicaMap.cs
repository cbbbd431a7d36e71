using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_ReceitaAgronomica do database agrotoxico

    internal class agrotoxico_TAB_ReceitaAgronomicaMap : EntityTypeConfiguration<agrotoxico_TAB_ReceitaAgronomica>
    {
        /// <summary>
        /// A prescription owns its recommendations and its attached files. Both links are required
        /// and cascade is off, so the children must be deleted before the prescription.
        /// </summary>
        public agrotoxico_TAB_ReceitaAgronomicaMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_ReceitaAgronomica", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
            // Foreign Keys
            this.HasMany(e => e.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes).WithRequired(e => e.agrotoxico_TAB_ReceitaAgronomica).HasForeignKey(e => e.CodReceitaAgronomica).WillCascadeOnDelete(false); // TAB_ReceitaAgronomicaRecomendacoes(TAB_ReceitaAgronomica)
            // Every file row must carry an existing CodReceitaAgronomica.
            this.HasMany(e => e.agrotoxico_TAB_ReceitaAgronomicaArquivos).WithRequired(e => e.agrotoxico_TAB_ReceitaAgronomica).HasForeignKey(e => e.CodReceitaAgronomica).WillCascadeOnDelete(false); // TAB_ReceitaAgronomicaArquivos(TAB_ReceitaAgronomica)
        }
    }

    // Fim: Class de mapeamento da tabela TAB_ReceitaAgronomica do database agrotoxico

}
