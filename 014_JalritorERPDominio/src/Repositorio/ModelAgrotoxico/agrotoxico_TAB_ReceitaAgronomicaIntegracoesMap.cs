using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_ReceitaAgronomicaIntegracoes do database agrotoxico

    internal class agrotoxico_TAB_ReceitaAgronomicaIntegracoesMap : EntityTypeConfiguration<agrotoxico_TAB_ReceitaAgronomicaIntegracoes>
    {
        /// <summary>
        /// This is a one-to-zero-or-one link. The integration row shares its key with the
        /// prescription, so CodReceitaAgronomica is both its primary key and its foreign key.
        /// </summary>
        public agrotoxico_TAB_ReceitaAgronomicaIntegracoesMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_ReceitaAgronomicaIntegracoes", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.CodReceitaAgronomica);
            
            // Foreign Keys
            this.HasRequired(t => t.agrotoxico_TAB_ReceitaAgronomica).WithOptional(t => t.agrotoxico_TAB_ReceitaAgronomicaIntegracoes); // TAB_ReceitaAgronomicaIntegracoes(TAB_ReceitaAgronomica)
        }
    }

    // Fim: Class de mapeamento da tabela TAB_ReceitaAgronomicaIntegracoes do database agrotoxico

}
