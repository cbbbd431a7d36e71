/*
 * Maps TAB_FinanceiroBancosCaixaFechamentoLancamento for Entity Framework 6 by fixing its table
 * name, declaring Cod as the key and sizing the Valor column.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroBancosCaixaFechamentoLancamentoMap : EntityTypeConfiguration<TAB_FinanceiroBancosCaixaFechamentoLancamento>
    {
        public TAB_FinanceiroBancosCaixaFechamentoLancamentoMap()
        {
            this.ToTable("TAB_FinanceiroBancosCaixaFechamentoLancamento");
            this.HasKey(s => s.Cod);

            // Unlike the money columns in the other maps, this column is decimal(15,2), which
            // holds up to 13 integer digits and two decimals, so 1234.567 cannot be stored
            // exactly.
            this.Property(e => e.Valor)
                .HasPrecision(15, 2);
        }
    }
}
