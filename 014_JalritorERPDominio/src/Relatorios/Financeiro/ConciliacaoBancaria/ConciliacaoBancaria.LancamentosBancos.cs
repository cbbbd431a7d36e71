/*
 * Loads one bank's entries for the filter's period from _db. It then fetches linked statement
 * lines, the payments' titles and those titles' collection records in three batch queries, each
 * keyed by codes gathered from the entries. Finally it joins them in memory into
 * MV_LancamentosBanco rows.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria
{
    public partial class ConciliacaoBancaria
    {
        /// <summary>
        /// The bank's entries of the period (as the statement lines: same bank, same days), each
        /// with its value signed by its type (Tipo false: out, negative), its account, the statement
        /// line it is linked to, and the title its payment settles with that title's collection
        /// records.
        /// </summary>
        private List<MV_LancamentosBanco> CarregarLancamentosBancos()
        {
            // Both date bounds are inclusive and the rows keep date order; the account code and
            // description come through the entry's chart-of-accounts navigation.
            var lancamentos = _db.TAB_FinanceiroBancosCaixa
                .Where(bc => bc.CodBancos == _filtrosConciliacaoBancaria.CodBancos && bc.Data >= _filtrosConciliacaoBancaria.DataInicial && bc.Data <= _filtrosConciliacaoBancaria.DataFinal)
                .OrderBy(bc => bc.Data)
                .Select(bc => new
                {
                    bc.Cod,
                    bc.Data,
                    bc.Numero,
                    bc.Historico,
                    bc.CodPlanoContas,
                    Conta = bc.TAB_ContabilidadePlanoContas.Conta,
                    DescricaoConta = bc.TAB_ContabilidadePlanoContas.Descricao,
                    bc.Valor,
                    bc.Tipo,
                    bc.CodFinanceiroTitulosPagamentos,
                    bc.IntermediadorPagamentoIDTransacao
                })
                .ToList();

            var codLancamentos = lancamentos.Select(l => l.Cod).ToList();
            // If an entry is linked to several statement lines, the first one found is used below;
            // an unlinked entry gets the default value.
            var conciliacoes = _db.TAB_FinanceiroBancosCaixaExtratosConciliacao
                .Where(c => codLancamentos.Contains(c.CodFinanceiroBancosCaixa))
                .Select(c => new { c.CodFinanceiroBancosCaixa, c.CodFinanceiroBancosCaixaExtratos })
                .ToList();

            // The > 0 test skips null and zero payment codes.
            var codPagamentos = lancamentos.Where(l => l.CodFinanceiroTitulosPagamentos > 0).Select(l => l.CodFinanceiroTitulosPagamentos.Value).Distinct().ToList();
            // Maps each payment code to its title code, with a payment that has no title mapping
            // to 0.
            var titulosPagamentos = _db.TAB_FinanceiroTitulosPagamentos
                .Where(p => codPagamentos.Contains(p.Cod))
                .Select(p => new { p.Cod, p.CodFinanceiroTitulos })
                .ToList()
                .ToDictionary(p => p.Cod, p => p.CodFinanceiroTitulos ?? 0);

            var codTitulos = titulosPagamentos.Values.Where(c => c > 0).Distinct().ToList();
            // Keeps one title code per collection record, so counting a code's occurrences gives
            // that title's number of records.
            var cobrancas = _db.TAB_FinanceiroTitulosCobranca
                .Where(c => codTitulos.Contains(c.CodFinanceiroTitulos))
                .Select(c => c.CodFinanceiroTitulos)
                .ToList();

            return lancamentos.Select(l =>
            {
                // A payment not found in the map yields title 0, which also makes Cobranca 0.
                int codTitulo = l.CodFinanceiroTitulosPagamentos.HasValue && titulosPagamentos.ContainsKey(l.CodFinanceiroTitulosPagamentos.Value) ? titulosPagamentos[l.CodFinanceiroTitulosPagamentos.Value] : 0;

                // Tipo false negates the value, so 150 becomes -150, and any other Tipo keeps it
                // positive. A blank Conta shows only the account description, and a missing date
                // becomes DateTime.MinValue.
                return new MV_LancamentosBanco
                {
                    Cod = l.Cod,
                    Data = l.Data ?? DateTime.MinValue,
                    Documento = l.Numero,
                    Historico = l.Historico,
                    CodPlanoContas = l.CodPlanoContas ?? 0,
                    PlanoContas = string.IsNullOrEmpty(l.Conta) ? l.DescricaoConta : l.Conta + " - " + l.DescricaoConta,
                    Valor = l.Tipo == false ? -(l.Valor ?? 0) : (l.Valor ?? 0),
                    CodFinanceiroBancosCaixaExtratos = conciliacoes.Where(c => c.CodFinanceiroBancosCaixa == l.Cod).Select(c => c.CodFinanceiroBancosCaixaExtratos).FirstOrDefault(),
                    CodTitulo = codTitulo,
                    Cobranca = codTitulo > 0 ? cobrancas.Count(c => c == codTitulo) : 0,
                    IntermediadorPagamentoIDTransacao = l.IntermediadorPagamentoIDTransacao ?? 0
                };
            }).ToList();
        }
    }
}
