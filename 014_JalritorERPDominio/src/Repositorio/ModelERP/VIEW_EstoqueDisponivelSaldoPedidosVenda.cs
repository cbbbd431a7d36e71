/*
 * Holds one row of the view of available stock against sales order balances. It has the same key
 * columns as the purchase view, plus a customer and an issue date, and maps the quantity as money.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.ModelConfiguration;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class VIEW_EstoqueDisponivelSaldoPedidosVenda
    {
        public VIEW_EstoqueDisponivelSaldoPedidosVenda()
        {
        }
         
        public int CodPedidosItens { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public int CodClientes { get; set; }
        public decimal Quantidade { get; set; }
        
        /// <summary>
        /// CodClientes and DataEmissao are outside the key, so two rows that differ only in them
        /// would be read as a single entity.
        /// </summary>
        public System.DateTime DataEmissao { get; set; }
    }

    internal class VIEW_EstoqueDisponivelSaldoPedidosVendaMap : EntityTypeConfiguration<VIEW_EstoqueDisponivelSaldoPedidosVenda>
    {
        public VIEW_EstoqueDisponivelSaldoPedidosVendaMap()
        {
            this.ToTable("VIEW_EstoqueDisponivelSaldoPedidosVenda");
            // This uses the same three-column key as the purchase view, because the view itself
            // has no primary key.
            this.HasKey(s => new { s.CodPedidosItens, s.CodEmpresas, s.CodProdutos });
            this.Property(e => e.Quantidade).HasPrecision(19, 4).HasColumnType("money");
        }
    }
}
