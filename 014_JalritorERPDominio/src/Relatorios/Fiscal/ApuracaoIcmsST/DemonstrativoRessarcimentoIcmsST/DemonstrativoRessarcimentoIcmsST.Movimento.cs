// The note items the ICMS-ST refund statement lists, which CarregarDadosMovimento reads through
// QueryMovimentoNotasItensRessarcimento.
using System.Linq;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoRessarcimentoIcmsST
{
    public partial class DemonstrativoRessarcimentoIcmsST
    {
        /// <summary>
        /// The items of the company's normal notes (Situacao "N") issued in the period that a
        /// refund link names: purchases for entries, sales for exits, one row per link with the
        /// purchase's ICMS and ICMS-ST base and rates. The item's client, product, first barcode and
        /// ICMS values come with it.
        /// </summary>
        private IQueryable<MV_DemonstrativoRessarcimentoIcmsSTMovimento> QueryMovimentoNotasItensRessarcimento()
        {
            var barras = QueryProdutosBarra();

            return from it in db.TAB_NotasItens
                   join nt in db.TAB_Notas on it.CodNotas equals nt.Cod
                   join cli in db.TAB_Clientes on nt.CodClientes equals cli.Cod
                   join prod in db.TAB_Produtos on it.CodProdutos equals prod.Cod
                   join ressar in QueryNotasItensRessarcimento() on it.Cod equals ressar.CodNotasItens
                   where nt.CodEmpresas == filtros.CodEmpresas
                         && nt.DataEmissao >= filtros.DataInicial
                         && nt.DataEmissao <= filtros.DataFinal
                         && nt.Situacao == "N"
                   select new MV_DemonstrativoRessarcimentoIcmsSTMovimento
                   {
                       CodNotasItens = it.Cod,
                       NFeID = nt.NFeID,
                       NumeroNota = (int)nt.NumeroNota,
                       DataEmissao = nt.DataEmissao,
                       DescricaoCliente = cli.Descricao,
                       CNPJCPF = cli.TipoPessoa == true ? cli.CNPJ : cli.CPF,
                       Estado = db.TAB_Cidades.Where(c => c.Cod == cli.CodCidades).Select(c => c.Estado).FirstOrDefault(),
                       Item = it.ItemSequencia ?? 0,
                       CodigoBarra = barras.Where(b => b.CodProdutos == prod.Cod).Select(b => b.CodigoBarra).FirstOrDefault(),
                       CodProdutos = prod.Cod,
                       DescricaoProdutos = it.DescricaoProduto ?? prod.Descricao,
                       CFOP = it.CFOP,
                       Quantidade = it.QuantidadeLiquida,
                       UN = prod.UnidadeVenda,
                       ValorTotal = it.ValorTotal ?? 0,
                       BaseCalculoICMS = it.ValorBase ?? 0,
                       ValorICMS = it.ValorICM ?? 0,
                       AliquotaICMS = it.PercentualAliquotaICM,
                       BaseCalculoICMSST = it.BaseCalculoICMSubstituicao ?? 0,
                       ValorICMSST = it.ValorSubstituicaoTributaria ?? 0,
                       BaseCalculoICMSCompra = ressar.BaseCalculoICMSCompra,
                       BaseCalculoICMSTCompra = ressar.BaseCalculoICMSTCompra,
                       PercentualAliquotaICMSCompra = ressar.PercentualAliquotaICMSCompra,
                       PercentualAliquotaICMSSTCompra = ressar.PercentualAliquotaICMSSTCompra
                   };
        }
    }
}
