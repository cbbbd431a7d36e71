using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_DiagnosticosIntegracoes do database agrotoxico

    internal class agrotoxico_TAB_DiagnosticosIntegracoesMap : EntityTypeConfiguration<agrotoxico_TAB_DiagnosticosIntegracoes>
    {
        /// <summary>
        /// Maps integration rows keyed by Cod. Their required link back to a diagnosis is
        /// configured from the diagnosis side, so it is not repeated here.
        /// </summary>
        public agrotoxico_TAB_DiagnosticosIntegracoesMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_DiagnosticosIntegracoes", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
        }
    }

    // Fim: Class de mapeamento da tabela TAB_DiagnosticosIntegracoes do database agrotoxico

}
