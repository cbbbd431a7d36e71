// The report's loader: the customers' informed stock from the sell-out view (CarregaDadosView)
// and their purchases and returns of the sales period from the same view, built per customer or
// per seller as the filter asks.
using System.Linq;
using LinqKit;

namespace Jalritor.ERP.Dominio.Relatorios.SellOut.AcompanhamentoEstoquesClientes
{
    public partial class AcompanhamentoEstoquesClientes
    {
        private void CarregarDados()
        {
            var filtros = filtrosAcompanhamentoEstoquesClientes;

            var queryProdutosEstoqueClientes = CarregaDadosView(filtros);

            var vendas = db.sellout_View_ProdutosEstoqueClientes.AsQueryable();
            if (filtros.DataInicial.HasValue)
                vendas = vendas.Where(v => v.DataEmissao >= filtros.DataInicial);
            if (filtros.DataFinal.HasValue)
                vendas = vendas.Where(v => v.DataEmissao <= filtros.DataFinal);

            var queryVendas = vendas.Select(v => new MV_VendasAcompanhamentoEstoquesClientes
            {
                CodProdutos = v.CodProdutos,
                CodClientes = v.CodClientes,
                CodVendedor = v.CodVendedor ?? 0,
                DataEmissao = v.DataEmissao,
                Compras = v.Compras ?? 0,
                Devolucoes = v.Devolucoes ?? 0
            });

            if (filtros.AgruparPorVendedor)
                valoresAcompanhmentoEstoquesClientesVendedores = MontaDadosPorVendedor(queryProdutosEstoqueClientes, queryVendas);
            else
                valoresAcompanhmentoEstoquesClientes = MontaDadosPorCliente(queryProdutosEstoqueClientes, queryVendas);
        }
    }
}
