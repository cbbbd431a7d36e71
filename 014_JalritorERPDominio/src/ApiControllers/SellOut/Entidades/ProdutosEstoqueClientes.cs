// One customer's product with its purchases, returns, open balances, sales and the stock it last
// informed.
using System;

namespace Jalritor.ERP.Dominio.ApiControllers.SellOut.Entidades
{
    public class ProdutosEstoqueClientes
    {
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public string UnidadeVenda { get; set; }
        public int CodProdutosGrupos { get; set; }
        public string ProdutosGrupos { get; set; }
        public decimal Compras { get; set; }
        public decimal Devolucoes { get; set; }
        public decimal SaldoPedidos { get; set; }
        public decimal SaldoVendasFuturas { get; set; }
        public DateTime? DataEstoqueInformado { get; set; }
        public decimal? EstoqueInformado { get; set; }
        public decimal MinhasVendas { get; set; }
    }
}
