/*
 * Maps TAB_ProdutosVendaCompraFuturaMovimentacao to its table with Cod as key, and fixes how
 * Quantidade is stored.
 */
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    class TAB_ProdutosVendaCompraFuturaMovimentacaoMap : EntityTypeConfiguration<TAB_ProdutosVendaCompraFuturaMovimentacao>
    {
        public TAB_ProdutosVendaCompraFuturaMovimentacaoMap()
        {
            ToTable("TAB_ProdutosVendaCompraFuturaMovimentacao");
            HasKey(s => s.Cod);
            // Quantidade is a SQL Server money column at precision 19,4, so only four decimal
            // places are kept: 12.5 is stored as 12.5000.
            Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}
