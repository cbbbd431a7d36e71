/*
 * Entity Framework mapping for the bank-statement configuration table, keyed on Cod, storing its
 * ValorInicial and ValorFinal values as SQL Server money columns.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticosMap : EntityTypeConfiguration<TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos>
    {
        public TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticosMap()
        {

            //Nome da tabela
            this.ToTable("TAB_FinanceiroBancosCaixaExtratosConfigIgnorarLancamentosAutomaticos");

            //Chave primária.
            this.HasKey(s => s.Cod);

            // Money keeps four decimal places, matching precision 19, scale 4, e.g. 1250.3750.
            this.Property(e => e.ValorInicial)
                .HasPrecision(19, 4)
                .HasColumnType("money");

            // Same money type and precision as ValorInicial.
            this.Property(e => e.ValorFinal)
                .HasPrecision(19, 4)
                .HasColumnType("money");
        }
    }
}
