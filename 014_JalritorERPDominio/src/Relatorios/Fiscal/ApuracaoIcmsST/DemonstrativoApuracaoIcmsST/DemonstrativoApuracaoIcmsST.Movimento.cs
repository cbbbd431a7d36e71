// The movements of the monthly ICMS-ST statement, which CarregarDados reads through
// CarregarDadosMovimento.
using System;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoApuracaoIcmsST.ModelView;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.DemonstrativoApuracaoIcmsST
{
    public partial class DemonstrativoApuracaoIcmsST
    {
        /// <summary>
        /// One line per sale item of the company's normal notes issued in the month AnoMes that a
        /// refund link names. The credit is the ICMS-ST paid on the linked purchase items, per unit
        /// times the quantity linked; the debit is the sale item's own ICMS for that same quantity;
        /// the difference is credit less debit. Example: a purchase of 10 units with ST 50 linked for
        /// 4 units to a sale of 4 units with ICMS 6 gives credit 20, debit 6, difference 14.
        /// </summary>
        private void CarregarDadosMovimento()
        {
            DateTime dataInicial = new DateTime(ConversorHelper.Int(filtros.AnoMes.ToString().Substring(0, 4)),
                                                ConversorHelper.Int(filtros.AnoMes.ToString().Substring(4)), 1);
            DateTime dataFinal = dataInicial.AddMonths(1);

            var links = (from ressar in db.TAB_NotasItensRessarcimentoICMSST
                         join it in db.TAB_NotasItens on ressar.CodNotasItensSaida equals it.Cod
                         join nt in db.TAB_Notas on it.CodNotas equals nt.Cod
                         join cli in db.TAB_Clientes on nt.CodClientes equals cli.Cod
                         join prod in db.TAB_Produtos on it.CodProdutos equals prod.Cod
                         join itCompra in db.TAB_NotasItens on ressar.CodNotasItensCompra equals itCompra.Cod
                         where nt.CodEmpresas == filtros.CodEmpresas
                               && nt.DataEmissao >= dataInicial
                               && nt.DataEmissao < dataFinal
                               && nt.Situacao == "N"
                         select new
                         {
                             CodNotasItens = it.Cod,
                             CodProdutos = prod.Cod,
                             Produtos = prod.Descricao,
                             nt.DataEmissao,
                             nt.CodClientes,
                             Cliente = cli.Descricao,
                             nt.NumeroNota,
                             QuantidadeVenda = it.QuantidadeLiquida,
                             ValorICMVenda = it.ValorICM ?? 0,
                             QuantidadeCompra = itCompra.QuantidadeLiquida,
                             ValorSTCompra = itCompra.ValorSubstituicaoTributaria ?? 0,
                             QuantidadeLink = ressar.Quantidade ?? 0
                         }).ToList();

            listDemonstrativoProdutosMovimento = links
                .GroupBy(l => l.CodNotasItens)
                .Select(g =>
                {
                    var venda = g.First();
                    decimal credito = g.Sum(l => l.QuantidadeCompra != 0 ? l.ValorSTCompra / l.QuantidadeCompra * l.QuantidadeLink : 0);
                    decimal debito = g.Sum(l => venda.QuantidadeVenda != 0 ? venda.ValorICMVenda / venda.QuantidadeVenda * l.QuantidadeLink : 0);
                    credito = Math.Round(credito, 2);
                    debito = Math.Round(debito, 2);

                    return new MV_DemonstrativoApuracaoIcmsSTProdutoMovimento
                    {
                        CodProdutos = venda.CodProdutos,
                        Produtos = venda.Produtos,
                        Data = venda.DataEmissao,
                        CodClientes = venda.CodClientes,
                        Cliente = venda.Cliente,
                        NumeroNota = (int)venda.NumeroNota,
                        ValorCredito = credito,
                        ValorDebito = debito,
                        ValorDiferenca = credito - debito
                    };
                })
                .OrderBy(m => m.CodProdutos).ThenBy(m => m.Data).ThenBy(m => m.NumeroNota)
                .ToList();
        }
    }
}
