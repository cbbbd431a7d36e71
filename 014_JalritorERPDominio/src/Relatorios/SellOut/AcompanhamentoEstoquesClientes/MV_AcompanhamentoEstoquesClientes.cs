// Rows of the customers' stock follow-up report: one per product and customer (its sellers listed),
// one per product, customer and seller, and the sales the queries sum.
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.SellOut.AcompanhamentoEstoquesClientes
{
    public class MV_AcompanhamentoEstoquesClientes
    {
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public string Cidade { get; set; }
        public int CodProdutosGrupos { get; set; }
        public string ProdutosGrupos { get; set; }
        public List<int> CodVendedor { get; set; }
        public List<string> Vendedor { get; set; }
        /// <summary>
        /// CodVendedor and Vendedor joined by ", " for the report.
        /// </summary>
        public string CodVendedores { get; set; }
        public string Vendedores { get; set; }
        public decimal QuantidadeVendas { get; set; }
        public decimal? EstoqueInformado { get; set; }
        public DateTime? DataEstoque { get; set; }
        public decimal VendasApos { get; set; }
    }

    public class MV_AcompanhamentoEstoquesClientesVendedores
    {
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public int CodClientes { get; set; }
        public string Cliente { get; set; }
        public string Cidade { get; set; }
        public int CodProdutosGrupos { get; set; }
        public string ProdutosGrupos { get; set; }
        public int CodVendedor { get; set; }
        public string Vendedor { get; set; }
        public decimal QuantidadeVendas { get; set; }
        public decimal? EstoqueInformado { get; set; }
        public DateTime? DataEstoque { get; set; }
        public decimal VendasApos { get; set; }
    }

    /// <summary>
    /// A customer's purchases and returns of a product on a day, by seller (0: none).
    /// </summary>
    public class MV_VendasAcompanhamentoEstoquesClientes
    {
        public int CodProdutos { get; set; }
        public int CodClientes { get; set; }
        public int CodVendedor { get; set; }
        public DateTime DataEmissao { get; set; }
        public decimal Compras { get; set; }
        public decimal Devolucoes { get; set; }
    }
}
