// The filters of the customers' stock follow-up report (sell-out): the report, its view query and
// the customer portal's stock API, which sets only some of them, so the lists start empty.
using Jalritor.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.SellOut.AcompanhamentoEstoquesClientes
{
    public class FiltrosAcompanhamentoEstoquesClientes
    {
        public List<int> CodClientes { get; set; } = new List<int>();
        public List<string> Clientes { get; set; } = new List<string>();
        public List<int> CodClientesCategoria { get; set; } = new List<int>();
        public int CodProdutos { get; set; }
        public string Produtos { get; set; }
        public List<int> CodProdutosGrupos { get; set; } = new List<int>();
        public List<string> ProdutosGrupos { get; set; } = new List<string>();
        public List<int> CodVendedor { get; set; } = new List<int>();
        public List<string> Vendedor { get; set; } = new List<string>();
        public bool ApenasComEstoqueInformado { get; set; }
        /// <summary>
        /// Period of the sales (the view's DataEmissao).
        /// </summary>
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        /// <summary>
        /// Period of the stock the customer informed (the view's DataEstoque).
        /// </summary>
        public DateTime? DataInicialEstoqueCliente { get; set; }
        public DateTime? DataFinalEstoqueCliente { get; set; }
        public bool AgruparPorVendedor { get; set; }
        public ModoImpressao ModoImpressao { get; set; }
    }
}
