/*
 * Configures the Entity Framework 6 mapping of TAB_FinanceiroBancosCaixaFechamento: its table
 * name, its Cod key and its one-to-many link to TAB_FinanceiroBancosCaixaCego rows.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_FinanceiroBancosCaixaFechamentoMap : EntityTypeConfiguration<TAB_FinanceiroBancosCaixaFechamento>
    {
        public TAB_FinanceiroBancosCaixaFechamentoMap()
        {
            this.ToTable("TAB_FinanceiroBancosCaixaFechamento");
            this.HasKey(s => s.Cod);

            // Each child row must point to a parent through a non-null
            // CodFinanceiroBancosCaixaFechamento. With cascade off, the database rejects deleting
            // a parent that still has children, so those rows must be removed first.
            this.HasMany(x => x.TAB_FinanceiroBancosCaixaCego)
                .WithRequired(x => x.TAB_FinanceiroBancosCaixaFechamento)
                .HasForeignKey(x => x.CodFinanceiroBancosCaixaFechamento)
                .WillCascadeOnDelete(false);
        }
    }
}
