/*
 * Maps TAB_FinanceiroBancosCaixaExtratos to its table of the same name, keyed on Cod, with a
 * money-typed Valor and its conciliation children.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel.DataAnnotations.Schema;

    internal class TAB_FinanceiroBancosCaixaExtratosMap : EntityTypeConfiguration<TAB_FinanceiroBancosCaixaExtratos>
    {
        public TAB_FinanceiroBancosCaixaExtratosMap()
        {
            this.ToTable("TAB_FinanceiroBancosCaixaExtratos");
            this.HasKey(s => s.Cod);

            // Valor is stored as SQL Server money, which holds 19 digits with 4 after the point.
            this.Property(e => e.Valor).HasPrecision(19, 4).HasColumnType("money");

            // Each conciliation row needs a parent through a non-null
            // CodFinanceiroBancosCaixaExtratos, and cascade is off, so those rows must be removed
            // before their statement is deleted.
            this.HasMany(e => e.TAB_FinanceiroBancosCaixaExtratosConciliacao).WithRequired(e => e.TAB_FinanceiroBancosCaixaExtratos).HasForeignKey(e => e.CodFinanceiroBancosCaixaExtratos).WillCascadeOnDelete(false);
        }
    }
}
