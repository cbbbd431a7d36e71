using Jalritor.ERP.Dominio.Relatorios.Financeiro.PosicaoFinanceiraClientes.ModelView;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.Relatorios.Financeiro.PosicaoFinanceiraClientes
{
    /// <summary>
    /// The report's three loaders: the customers' note titles with their payments (the main
    /// report), the customers' advance titles (its advances subreport) and their received cheques
    /// not yet settled (its cheque summary subreport).
    /// </summary>
    public partial class PosicaoFinanceiraClientes
    {
        /// <summary>
        /// One row per payment of each title of a note, or one row for a title with no payment.
        /// Saldo is the title's open amount and repeats on each of its payment rows, so the total
        /// counts each title once.
        /// </summary>
        private void CarregaPosicaoFinanceiraClientes()
        {
            var query = from tit in db.TAB_FinanceiroTitulos
                        join nota in db.TAB_Notas on tit.CodNotas equals nota.Cod
                        join nat in db.TAB_NaturezaOperacao on nota.CodNaturezaOperacao equals nat.Cod
                        from pag in db.TAB_FinanceiroTitulosPagamentos.Where(p => p.CodFinanceiroTitulos == tit.Cod).DefaultIfEmpty()
                        from banco in db.TAB_Bancos.Where(b => b.Cod == pag.CodBancos).DefaultIfEmpty()
                        select new MV_PosicaoFinanceiraClientes
                        {
                            CodBancos = pag.CodBancos ?? 0,
                            CodClientes = nota.CodClientes,
                            CodEmpresas = nota.CodEmpresas,
                            CodNotas = nota.Cod,
                            CodNaturezaOperacao = nota.CodNaturezaOperacao,
                            CodTitulos = tit.Cod,
                            DataEmissao = nota.DataEmissao,
                            DataPagamento = pag.Data,
                            DataVencimento = tit.DataVencimento,
                            Desconto = pag.Desconto,
                            DescricaoBanco = banco.Descricao,
                            DescricaoNatureza = nat.Descricao,
                            Devolucao = pag.Devolucao,
                            HistoricoPagamento = pag.Historico,
                            Juros = pag.Juros,
                            NumeroNota = nota.NumeroNota,
                            Saldo = (tit.Valor ?? 0) - (tit.ValorPago ?? 0),
                            TipoNatureza = nat.Tipo,
                            ValorContabil = nota.ValorContabil,
                            ValorPago = pag.Valor,
                            ValorParcela = tit.Valor
                        };

            posicaoFinanceiraClientes = query.AsExpandable().Where(MontaFiltros())
                .OrderBy(x => x.CodClientes).ThenBy(x => x.DataEmissao).ThenBy(x => x.NumeroNota).ThenBy(x => x.CodTitulos).ThenBy(x => x.DataPagamento)
                .ToList();

            // The note a return or complement refers to, by its number.
            var codNotas = posicaoFinanceiraClientes.Select(x => x.CodNotas).Distinct().ToList();
            var referencias = (from r in db.TAB_NotasReferenciadas
                               join origem in db.TAB_Notas on r.CodNotaOrigem equals origem.Cod
                               where codNotas.Contains(r.CodNotas ?? 0)
                               select new { CodNotas = r.CodNotas ?? 0, origem.NumeroNota }).ToList();

            foreach (var item in posicaoFinanceiraClientes)
            {
                item.NotaReferencia = referencias.Where(r => r.CodNotas == item.CodNotas).Select(r => r.NumeroNota).FirstOrDefault();
                // Days past the due date: up to the payment, or up to today while nothing is paid.
                if (item.DataVencimento.HasValue)
                    item.DiasVencimento = ((item.DataPagamento ?? DateTime.Today).Date - item.DataVencimento.Value.Date).Days;
            }

            totalSaldoTitulos = posicaoFinanceiraClientes.GroupBy(x => x.CodTitulos).Sum(g => g.First().Saldo ?? 0);
        }

        /// <summary>
        /// Advance titles of the customers the report lists, in the companies it covers: one row
        /// per payment (or one for a title with no payment), receivable ("R") and payable ("P")
        /// amounts apart, with the customer's totals over its titles.
        /// </summary>
        private void CarregaPosicaoFinanceiraAdiantamentos()
        {
            var codClientes = posicaoFinanceiraClientes.Select(x => x.CodClientes).Distinct().ToList();
            var codEmpresas = posicaoFinanceiraClientes.Select(x => x.CodEmpresas).Distinct().ToList();

            var query = from tit in db.TAB_FinanceiroTitulos
                        join cli in db.TAB_Clientes on tit.CodClientes equals cli.Cod
                        from sit in db.TAB_FinanceiroTitulosSituacao.Where(s => s.Cod == tit.CodFinanceiroTitulosSituacao).DefaultIfEmpty()
                        from pag in db.TAB_FinanceiroTitulosPagamentos.Where(p => p.CodFinanceiroTitulos == tit.Cod).DefaultIfEmpty()
                        from banco in db.TAB_Bancos.Where(b => b.Cod == pag.CodBancos).DefaultIfEmpty()
                        where (tit.Adiantamento > 0 || tit.CodFinanceiroAdiantamentos > 0)
                              && codClientes.Contains(cli.Cod)
                              && codEmpresas.Contains(tit.CodEmpresas ?? 0)
                        select new MV_PosicaoFinanceiraAdiantamentos
                        {
                            CodPagamentos = (int?)pag.Cod ?? 0,
                            CodTitulo = tit.Cod,
                            CodEmpresas = tit.CodEmpresas ?? 0,
                            CodSituacao = tit.CodFinanceiroTitulosSituacao ?? 0,
                            CodClientes = cli.Cod,
                            DataEmissao = tit.DataEmissao,
                            DataPagamento = pag.Data,
                            DescricaoBanco = banco.Descricao,
                            DescricaoClientes = cli.Descricao,
                            DescricaoSituacao = sit.Descricao,
                            HistoricoPagamento = pag.Historico,
                            NumeroTitulo = tit.Numero,
                            ObservacaoHistorico = tit.ObservacaoHistorico,
                            Tipo = tit.Tipo,
                            ValorPagar = tit.Tipo == "P" ? tit.Valor : 0,
                            ValorReceber = tit.Tipo == "R" ? tit.Valor : 0,
                            ValorPago = pag.Valor,
                            ValorPagoPagar = tit.Tipo == "P" ? pag.Valor : 0,
                            ValorPagoReceber = tit.Tipo == "R" ? pag.Valor : 0
                        };

            if (filtrosPosicaoFinanceiraClientes.DataInicial != DateTime.MinValue)
                query = query.Where(x => x.DataEmissao >= filtrosPosicaoFinanceiraClientes.DataInicial);
            if (filtrosPosicaoFinanceiraClientes.DataFinal != DateTime.MinValue)
                query = query.Where(x => x.DataEmissao <= filtrosPosicaoFinanceiraClientes.DataFinal);

            posicaoFinanceiraAdiantamentos = query.OrderBy(x => x.DescricaoClientes).ThenBy(x => x.DataEmissao).ThenBy(x => x.CodTitulo).ToList();

            foreach (var cliente in posicaoFinanceiraAdiantamentos.GroupBy(x => x.CodClientes))
            {
                // A title's amount counts once, however many payment rows it has.
                var titulos = cliente.GroupBy(x => x.CodTitulo).Select(g => g.First()).ToList();
                decimal totalPagar = titulos.Sum(x => x.ValorPagar ?? 0);
                decimal totalReceber = titulos.Sum(x => x.ValorReceber ?? 0);
                decimal totalPagoPagar = cliente.Sum(x => x.ValorPagoPagar ?? 0);
                decimal totalPagoReceber = cliente.Sum(x => x.ValorPagoReceber ?? 0);
                foreach (var item in cliente)
                {
                    item.TotalValorPagar = totalPagar;
                    item.TotalValorReceber = totalReceber;
                    item.TotalValorPagoPagar = totalPagoPagar;
                    item.TotalValorPagoReceber = totalPagoReceber;
                }
            }
        }

        /// <summary>
        /// Received cheques not yet settled of the customers the report lists, per customer and
        /// company, split into overdue and not yet due (as the customer's cheque balance in
        /// Financeiro reads them). Loaded only when the summary is to be shown.
        /// </summary>
        private void CarregaResumoCheques()
        {
            resumoCheques = new List<MV_ResumoCheques>();
            if (!filtrosPosicaoFinanceiraClientes.MostrarResumoCheques)
                return;

            var codClientes = posicaoFinanceiraClientes.Select(x => x.CodClientes).Distinct().ToList();
            var codEmpresas = posicaoFinanceiraClientes.Select(x => x.CodEmpresas).Distinct().ToList();
            DateTime hoje = DateTime.Today;

            var cheques = (from ch in db.TAB_Cheques
                           join cli in db.TAB_Clientes on ch.CodClientes equals cli.Cod
                           where ch.Tipo == "R" && (ch.Liquidado ?? false) == false
                                 && codClientes.Contains(cli.Cod)
                                 && codEmpresas.Contains(ch.CodEmpresas ?? 0)
                           select new { CodClientes = cli.Cod, CodEmpresas = ch.CodEmpresas ?? 0, cli.Descricao, ch.Vencimento, Valor = ch.Valor ?? 0 }).ToList();

            resumoCheques = cheques.GroupBy(ch => new { ch.CodClientes, ch.CodEmpresas, ch.Descricao })
                .Select(g => new MV_ResumoCheques
                {
                    CodClientes = g.Key.CodClientes,
                    CodEmpresas = g.Key.CodEmpresas,
                    DescricaoClientes = g.Key.Descricao,
                    Quantidade = g.Count(),
                    ValorVencido = g.Where(ch => ch.Vencimento < hoje).Sum(ch => ch.Valor),
                    ValorAVencer = g.Where(ch => !(ch.Vencimento < hoje)).Sum(ch => ch.Valor),
                    ValorTotal = g.Sum(ch => ch.Valor)
                })
                .OrderBy(x => x.DescricaoClientes).ThenBy(x => x.CodEmpresas).ToList();
        }
    }
}
