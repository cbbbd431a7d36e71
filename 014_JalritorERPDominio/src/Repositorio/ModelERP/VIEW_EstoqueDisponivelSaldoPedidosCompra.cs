/*
 * Holds one row of the view of available stock against purchase order balances. It maps that view
 * with a composite key and a money-typed quantity.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_EstoqueDisponivelSaldoPedidosCompra
    {
        public VIEW_EstoqueDisponivelSaldoPedidosCompra()
        {
        }

        public int CodPedidosItens { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public decimal Quantidade { get; set; }
    }

    internal class VIEW_EstoqueDisponivelSaldoPedidosCompraMap : EntityTypeConfiguration<VIEW_EstoqueDisponivelSaldoPedidosCompra>
    {
        public VIEW_EstoqueDisponivelSaldoPedidosCompraMap()
        {
            this.ToTable("VIEW_EstoqueDisponivelSaldoPedidosCompra");
            // A view has no primary key, so these three columns together act as one. Entity
            // Framework treats rows that share all three values as the same entity.
            this.HasKey(s => new { s.CodPedidosItens, s.CodEmpresas, s.CodProdutos });
            // Precision 19 and scale 4 match the SQL money type used for the column.
            this.Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}
