/*
 * Builds EFD-Reinf payment structures from service-note records, and writes event-query results
 * back to the stored TAB_Reinf row. For legal-entity beneficiaries, withholdings are summed across
 * the notes, but the CSLL, PIS and COFINS totals skip notes that carry an aggregated withholding.
 * For individuals, notes are split by income-nature code and then by payment date, and each group
 * becomes one taxable-event entry. A query result sets the stored row's situation to "n" when a
 * receipt number arrives, or when the event is 1000, and saves it through GravarReinf.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public partial class Reinf
    {


        #region EVENTOS PESSOA JURÍDICA

        private EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentosFatoGeradorRetencoes RetornaFatoGeradorRetencoes(List<Entidades.MV_NotasServicos> notasFatoGerador)
        {
            var fatoGerador = new EFDReinf.Entidade.BeneficiarioPessoaJuridicaPagamentosFatoGeradorRetencoes();
            // CSLL, PIS and COFINS bases count only notes whose aggregated base is zero, and their
            // values only notes whose aggregated value is zero; e.g. aggregated bases 0 and 50
            // with CSLL bases 100 and 200 give ValorBaseCSLL 100. IR sums every note.
            fatoGerador.ValorBaseCSLL = notasFatoGerador.Where(x => x.ValorBaseRetencaoAgregadaPgto == 0).Sum(x => x.ValorBaseCSLLPgto);
            fatoGerador.ValorCSLL = notasFatoGerador.Where(x => x.ValorRetencaoAgregadaPgto == 0).Sum(x => x.ValorCSLLPgto);
            fatoGerador.ValorBaseIR = notasFatoGerador.Sum(x => x.ValorBaseIRRFPgto);
            fatoGerador.ValorIR = notasFatoGerador.Sum(x => x.ValorIRRFPgto);
            fatoGerador.ValorBasePis = notasFatoGerador.Where(x => x.ValorBaseRetencaoAgregadaPgto == 0).Sum(x => x.ValorBasePISPgto);
            fatoGerador.ValorPis = notasFatoGerador.Where(x => x.ValorRetencaoAgregadaPgto == 0).Sum(x => x.ValorPISPgto);
            fatoGerador.ValorBaseCofins = notasFatoGerador.Where(x => x.ValorBaseRetencaoAgregadaPgto == 0).Sum(x => x.ValorBaseCOFINSPgto);
            fatoGerador.ValorCofins = notasFatoGerador.Where(x => x.ValorRetencaoAgregadaPgto == 0).Sum(x => x.ValorCOFINSPgto);

            // The aggregated totals include every note, so a note counted here is left out of the
            // separate CSLL/PIS/COFINS totals above.
            fatoGerador.ValorBaseRetencaoAgregada = notasFatoGerador.Sum(x => x.ValorBaseRetencaoAgregadaPgto);
            fatoGerador.ValorRetencaoAgregada = notasFatoGerador.Sum(x => x.ValorRetencaoAgregadaPgto);

            return fatoGerador;
        }

        #endregion

        #region EVENTOS PESSOA FISICA

        private List<EFDReinf.Entidade.BeneficiarioPessoaFisicaPagamentos> RetornaPagamentosPessoFisica(List<Entidades.MV_NotasServicos> notasBeneficiario)
        {
            var pagamentos = new List<EFDReinf.Entidade.BeneficiarioPessoaFisicaPagamentos>();

            var pagamento = new EFDReinf.Entidade.BeneficiarioPessoaFisicaPagamentos();

            // Each distinct income-nature code yields one payment entry, holding only the notes
            // with that code.
            var naturezas = notasBeneficiario.GroupBy(nat => new { nat.CodigoNaturezaRendimento })
                                        .Select(g => new { naturezaRendimento = g.Key.CodigoNaturezaRendimento }).ToList();

            foreach (var natureza in naturezas)
            {
                pagamento = new EFDReinf.Entidade.BeneficiarioPessoaFisicaPagamentos();
                pagamento.NaturezaRendimento = natureza.naturezaRendimento;
                pagamento.Observacoes = string.Empty;

                var notas = notasBeneficiario.Where(x => x.CodigoNaturezaRendimento.Equals(natureza.naturezaRendimento)).ToList();

                // The notes passed on already share one nature code, so the grouping inside splits
                // them only by payment date.
                pagamento.PagamentosFatoGerador = RetornaPagamentosFatoGeradorPessoaFisica(notas);

                pagamentos.Add(pagamento);
            }

            return pagamentos;
        }

        private List<EFDReinf.Entidade.BeneficiarioPessoaFisicaPagamentosFatoGerador> RetornaPagamentosFatoGeradorPessoaFisica(List<Entidades.MV_NotasServicos> notasBeneficiario)
        {
            var retorno = new List<EFDReinf.Entidade.BeneficiarioPessoaFisicaPagamentosFatoGerador>();

            var fatoGerador = new EFDReinf.Entidade.BeneficiarioPessoaFisicaPagamentosFatoGerador();

            // Notes with the same payment date and nature code are merged, and their contábil,
            // IRRF and net-payment values are summed.
            var dtoFatoGerador = notasBeneficiario.GroupBy(ft => new { ft.DataPagamento, ft.CodigoNaturezaRendimento })
                                        .Select(g => new { fatoGerador = g.Key.DataPagamento, valorBruto = g.Sum(x => x.ValorContabil), valorIRRF = g.Sum(x => x.ValorIRRF), valorLiquidoPgto = g.Sum(x => x.ValorLiquidoPgto), codigoNaturezaRendimento = g.Key.CodigoNaturezaRendimento }).ToList();

            foreach (var item in dtoFatoGerador)
            {
                fatoGerador = new EFDReinf.Entidade.BeneficiarioPessoaFisicaPagamentosFatoGerador();
                fatoGerador.DataFatoGerador = item.fatoGerador;
                // For nature code "12001" the net payment is reported as gross income instead of
                // the contábil value; e.g. a group with ValorContabil 1000 and ValorLiquidoPgto
                // 850 reports 850.
                fatoGerador.ValorRendimentoBruto = item.codigoNaturezaRendimento.Equals("12001") ? item.valorLiquidoPgto : item.valorBruto;
                fatoGerador.ValorIRRF = item.valorIRRF;
                fatoGerador.CodigoNaturezaRendimento = item.codigoNaturezaRendimento;

                retorno.Add(fatoGerador);
            }

            return retorno;
        }

        #endregion

        #region RETORNO

        private string ProcessarRetornoConsultaEvento(EFDReinf.Entidade.EventosRecibosRetorno retorno, EFDReinf.Entidade.EventosRecibos evento)
        {
            // Looks up the first stored row for the event's ID; with no row, nothing is saved and
            // an empty string is returned.
            var regEFDReinf = _db.TAB_Reinf.Where(r => r.IDEvento.Equals(evento.ID)).FirstOrDefault();

            if (regEFDReinf != null)
            {
                // A receipt number is checked first, so an event 1000 that returns a receipt takes
                // this branch and stores the receipt and processing time.
                if (!string.IsNullOrEmpty(retorno.NumeroRecibo))
                {
                    regEFDReinf.Situacao = "n";
                    regEFDReinf.NumeroRecibo = retorno.NumeroRecibo;
                    // DataHora is first rearranged by AjustaParaData into day/month/year text
                    // before ConversorHelper.Date turns it into a date.
                    regEFDReinf.DataHoraProcesso = ConversorHelper.Date(AjustaParaData(retorno.DataHora));
                    new GravarReinf(this._db).Atualizar(regEFDReinf, false, true);
                    return "Evento encontrado e atualizado!";
                }
                else if (evento.evento.Equals("1000"))
                {
                    // An event 1000 without a receipt only gets its situation updated; the
                    // returned message shows the start date reported for it.
                    regEFDReinf.Situacao = "n";
                    new GravarReinf(this._db).Atualizar(regEFDReinf, false, true);
                    return $"Data de inicio em vigor {retorno.DataInicioR1000}!";
                }
            }

            // Reached when no row matches, or when there is no receipt and the event is not 1000.
            return string.Empty;
        }

        /// <summary>
        /// Reads the first eight characters as year, month and day and the rest as hour, minute and
        /// second, producing "DD/MM/YYYY hh:mm:ss" from "YYYYMMDDhhmmss".
        /// </summary>
        private string AjustaParaData(string data)
        {
            var data_ = TextoHelper.Substring(data, 0, 8);

            var hora_ = TextoHelper.Substring(data, 8);

            var retorno = $"{TextoHelper.Substring(data_, 6, 2)}/{TextoHelper.Substring(data_, 4, 2)}/{TextoHelper.Substring(data_, 0, 4)}";
            retorno += $" {TextoHelper.Substring(hora_, 0, 2)}:{TextoHelper.Substring(hora_, 2, 2)}:{TextoHelper.Substring(hora_, 4, 2)}";

            return retorno;
        }

        #endregion
    }
}
