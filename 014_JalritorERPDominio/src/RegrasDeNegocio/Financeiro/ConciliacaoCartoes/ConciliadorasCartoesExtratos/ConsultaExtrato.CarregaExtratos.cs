/*
 * Builds the card reconciliation grid from validated filters by loading statement rows and the
 * financial titles found for them. Each title takes its code, net value and anticipation fee from
 * the first statement row that matches it. The match rule depends on the card acquirer: Banrisul
 * compares ids zero-padded to 9 characters by containment and needs a shared company code.
 * BoaVista pads to 10 characters and compares installment totals, and any other acquirer compares
 * ids without padding. Statement rows whose ids match no title are added as placeholder rows, and
 * totals are summed over the combined list.
 */
using LinqKit;
using static Jalritor.ERP.Dominio.Integracoes.ConciliadorasCartoes.Entidades.Enumerados;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos.Entidades;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos
{
    public partial class ConsultaExtrato
    {
        public Extrato CarregaExtratos(FiltrosExtratos filtros)
        {
            ValidaFiltros(filtros);

            List<DadosGrid> dadosGrid = RetornaDadosExtrato(filtros);
            List<DadosGrid> titulosEncontrados = RetornaTitulosFinanceiro(dadosGrid, filtros.Conciliadora, filtros.Situacao);

            foreach (DadosGrid tit in titulosEncontrados)
            {
                var filtroExtrato = PredicateBuilder.True<DadosGrid>();
                // Every acquirer needs a non-null transaction id and the same installment number;
                // the acquirer-specific rule below is ANDed onto this.
                filtroExtrato = filtroExtrato.And(x => x.IDTransacaoCartao != null && (int)x.ParcelaCartao == (int)tit.ParcelaCartao);

                if (filtros.Conciliadora == ConciliadoraCartao.Banrisul)
                {
                    // This uses containment, not equality, so a padded statement id that appears
                    // inside the padded title id or NSU matches. For example, "12345" pads to
                    // "000012345". At least one company code must also be shared.
                    filtroExtrato = filtroExtrato.And(x => (tit.IDTransacaoCartao.PadLeft(9, '0').ToUpper().Contains(x.IDTransacaoCartao.PadLeft(9, '0').ToUpper())
                    || tit.NSUCartao.PadLeft(9, '0').ToUpper().Contains(x.IDTransacaoCartao.PadLeft(9, '0').ToUpper())) && x.CodEmpresas.Any(cod => tit.CodEmpresas.Contains(cod)));
                }
                else if (filtros.Conciliadora == ConciliadoraCartao.BoaVista)
                {
                    // Ids are padded to 10 before being compared, but the NSU branch compares the
                    // statement NSU with the title's transaction id unpadded.
                    filtroExtrato = filtroExtrato.And(x => (x.IDTransacaoCartao.PadLeft(10, '0').ToUpper() == tit.IDTransacaoCartao.PadLeft(10, '0').ToUpper() || x.NSUCartao.ToUpper() == tit.IDTransacaoCartao.ToUpper()) && (int)x.TotalParcelasCartao == (int)tit.TotalParcelasCartao);
                }
                else
                {
                    filtroExtrato = filtroExtrato.And(x => (x.IDTransacaoCartao.ToUpper() == tit.IDTransacaoCartao.ToUpper() || x.NSUCartao.ToUpper() == tit.IDTransacaoCartao.ToUpper()) && (int)x.TotalParcelasCartao == (int)tit.TotalParcelasCartao);
                }

                // Only the first matching row is used and later matches are ignored. With no
                // match, the title keeps its own values.
                DadosGrid extrato = dadosGrid.Where(filtroExtrato.Compile()).FirstOrDefault();

                if (extrato != null)
                {
                    tit.Cod = extrato.Cod;
                    tit.ValorLiquidoExtrato = extrato.ValorLiquido;
                    tit.ValorTaxaAntecipacao = extrato.ValorTaxaAntecipacao;
                }
            }

            // Pools every non-blank id and NSU from the titles so the steps below can find
            // statement rows that no title accounts for.
            var idsEncontradosTitulos = titulosEncontrados.Where(x => !string.IsNullOrWhiteSpace(x.IDTransacaoCartao)).Select(x => x.IDTransacaoCartao)
                .Union(titulosEncontrados.Where(x => !string.IsNullOrWhiteSpace(x.NSUCartao)).Select(x => x.NSUCartao)).Distinct().ToList();

            List<DadosGrid> semTitulos = new List<DadosGrid>();

            if (filtros.Conciliadora == ConciliadoraCartao.BoaVista)
            {
                var idsEncontradosBoaVista = idsEncontradosTitulos.Select(x => x.PadLeft(10, '0').ToUpper()).ToList();
                // The transaction id is compared padded to 10, while the NSU is checked against
                // the raw, unpadded list.
                semTitulos = dadosGrid.Where(x => !idsEncontradosBoaVista.Contains(x.IDTransacaoCartao.PadLeft(10, '0').ToUpper()) && !idsEncontradosTitulos.Contains(x.NSUCartao)).ToList();
            }
            else if (filtros.Conciliadora == ConciliadoraCartao.Banrisul)
            {
                var idsEncontradosBanrisul = idsEncontradosTitulos.Select(x => x.PadLeft(9, '0').ToUpper()).ToList();
                // Both id and NSU are padded to 9 and tested for exact equality against the padded
                // list.
                semTitulos = dadosGrid.Where(x => !idsEncontradosBanrisul.Contains(x.IDTransacaoCartao.PadLeft(9, '0').ToUpper()) && !idsEncontradosBanrisul.Contains(x.NSUCartao.PadLeft(9, '0').ToUpper())).ToList();
            }
            else
            {
                // Plain comparison with no padding or case folding.
                semTitulos = dadosGrid.Where(x => !idsEncontradosTitulos.Contains(x.IDTransacaoCartao) && !idsEncontradosTitulos.Contains(x.NSUCartao)).ToList();
            }

            foreach (DadosGrid semTec in semTitulos)
            {
                // Placeholder rows carry Saldo 0, so they add nothing to SaldoTotal but do add
                // their statement amounts to the other totals.
                titulosEncontrados.Add(new DadosGrid()
                {
                    CodFinanceiroTitulos = 0,
                    Bandeira = "",
                    DataEmissao = semTec.DataEmissao,
                    Numero = "Título Não Encontrado",
                    Saldo = 0,
                    TipoCartao = semTec.TipoCartao,
                    IDTransacaoCartao = semTec.IDTransacaoCartao,
                    NSUCartao = semTec.NSUCartao,
                    ParcelaCartao = semTec.ParcelaCartao,
                    TotalParcelasCartao = semTec.TotalParcelasCartao,
                    ValorParcela = semTec.ValorParcela,
                    ValorTaxaCartao = semTec.ValorTaxaCartao,
                    ValorLiquido = semTec.ValorLiquido,
                    DataProgramacao = semTec.DataProgramacao,
                    ValorTaxaAntecipacao = semTec.ValorTaxaAntecipacao
                });
            }

            Extrato ret = new Extrato();
            ret.DadosGrid = titulosEncontrados;
            // Totals cover both real titles and placeholder rows.
            ret.TotaisGrid = new TotaisGrid() { SaldoTotal = ret.DadosGrid.Sum(x => x.Saldo), ValorLiquidoTotal = ret.DadosGrid.Sum(x => x.ValorLiquido), ValorParcelaTotal = ret.DadosGrid.Sum(x => x.ValorParcela), ValorTaxaCartaoTotal = ret.DadosGrid.Sum(x => x.ValorTaxaCartao) };
            return ret;
        }
    }
}
