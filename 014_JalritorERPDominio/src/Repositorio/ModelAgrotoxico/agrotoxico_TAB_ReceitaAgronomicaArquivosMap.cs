using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_ReceitaAgronomicaArquivos do database agrotoxico

    internal class agrotoxico_TAB_ReceitaAgronomicaArquivosMap : EntityTypeConfiguration<agrotoxico_TAB_ReceitaAgronomicaArquivos>
    {
        /// <summary>
        /// Maps prescription file rows keyed by Cod. Their required parent prescription is
        /// configured from the prescription side.
        /// </summary>
        public agrotoxico_TAB_ReceitaAgronomicaArquivosMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_ReceitaAgronomicaArquivos", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
        }
    }

    // Fim: Class de mapeamento da tabela TAB_ReceitaAgronomicaArquivos do database agrotoxico

}
