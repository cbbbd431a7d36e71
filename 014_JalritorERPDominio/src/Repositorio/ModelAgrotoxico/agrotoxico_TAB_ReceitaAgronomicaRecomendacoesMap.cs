using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico
{
    // Inicio: Class de mapeamento da tabela TAB_ReceitaAgronomicaRecomendacoes do database agrotoxico

    internal class agrotoxico_TAB_ReceitaAgronomicaRecomendacoesMap : EntityTypeConfiguration<agrotoxico_TAB_ReceitaAgronomicaRecomendacoes>
    {
        /// <summary>
        /// Recommendations belong to a required prescription and may reference equipment. Both
        /// links are configured from the parent sides.
        /// </summary>
        public agrotoxico_TAB_ReceitaAgronomicaRecomendacoesMap()
        {
                  
            // Definição do Nome da tabela
            this.ToTable("TAB_ReceitaAgronomicaRecomendacoes", "agrotoxico");
            
            // Definição da PK
            this.HasKey(s => s.Cod);
            
            // Propriedades
            this.Property(e => e.Quantidade).HasPrecision(20, 4).HasColumnType("money"); // TAB_ReceitaAgronomicaRecomendacoes.Quantidade
            // The SQL Server money type keeps exactly four decimal places. For example, an area of
            // 12.5 is stored as 12.5000, and a fifth decimal digit is rounded away.
            this.Property(e => e.AreaTratar).HasPrecision(20, 4).HasColumnType("money"); // TAB_ReceitaAgronomicaRecomendacoes.AreaTratar
            // Dosage uses the same money column format, so a dose of 0.00375 is stored as 0.0038.
            this.Property(e => e.Dosagem).HasPrecision(20, 4).HasColumnType("money"); // TAB_ReceitaAgronomicaRecomendacoes.Dosagem
        }
    }

    // Fim: Class de mapeamento da tabela TAB_ReceitaAgronomicaRecomendacoes do database agrotoxico

}
