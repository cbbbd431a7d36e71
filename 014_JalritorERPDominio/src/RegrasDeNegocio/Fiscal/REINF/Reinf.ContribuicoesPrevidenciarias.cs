/*
 * Builds the service-note queries used by the REINF contribution events and finds the prior
 * delivery receipt that a rectification must reference. RetornaNotasContribuicoesPrevidenciarias
 * picks a query builder from the event code, then applies the requested sort. For events 4010 and
 * 4020 it first sets the person type on the caller's filter object. MontaFiltrosNotasBancosCaixa
 * turns that filter into one LinqKit predicate over payment data. RetornaReciboReinf reads
 * TAB_Reinf through _db and throws a business-rule exception when no earlier receipt exists for
 * the party's document.
 */
using Evvavex.Util;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.EFDReinf.UtilReinf;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI.WebControls;
using Jalritor.EFDReinf;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public partial class Reinf
    {

        public IQueryable<MV_NotasServicos> RetornaNotasContribuicoesPrevidenciarias(Filtros filtros)
        {
            IQueryable<MV_NotasServicos> query = null;
            // Evento is tested with Contains, a substring check. "4020" is tested first, so a
            // value holding both codes is treated as 4020 (legal entity).
            if (filtros.Evento.Contains("4020") || filtros.Evento.Contains("4010"))
            {
                if (filtros.Evento.Contains("4020"))
                {
                    // This writes to the caller's Filtros instance, so the changed TipoPessoa
                    // stays visible after the call and also drives the person-type branch in
                    // MontaFiltrosNotasBancosCaixa.
                    filtros.TipoPessoa = TipoPessoa.Juridica;
                }
                else
                {
                    filtros.TipoPessoa = TipoPessoa.Fisica;
                }
                query = MontaQueryNotasBancosCaixa(filtros);
            }
            else
            {
                query = MontaQueryNotas(filtros);
            }

            // With no Ordem given, the empty string falls through to the default case, so a null
            // or empty sort field gets the default ordering.
            string Ordem = "";
            SortDirection DirecaoOrdem = SortDirection.Descending;

            if (!string.IsNullOrEmpty(filtros.Ordem))
                Ordem = filtros.Ordem;
            // DirecaoOrdem is nullable and cast straight to SortDirection. Without it the four
            // named columns sort descending.
            if (filtros.DirecaoOrdem != null)
                DirecaoOrdem = (SortDirection)filtros.DirecaoOrdem;

            switch (Ordem)
            {
                case "NumeroNota":
                    if (DirecaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.NumeroNota);
                    else
                        query = query.OrderByDescending(x => x.NumeroNota);
                    break;
                case "DataEmissao":
                    if (DirecaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.DataEmissao);
                    else
                        query = query.OrderByDescending(x => x.DataEmissao);
                    break;
                case "Cliente":
                    if (DirecaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Cliente);
                    else
                        query = query.OrderByDescending(x => x.Cliente);
                    break;
                case "CNPJCPF":
                    if (DirecaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.CNPJCPF);
                    else
                        query = query.OrderByDescending(x => x.CNPJCPF);
                    break;
                // Unknown column names also land here, and the requested direction is ignored.
                // Newest emission date comes first, with ascending note number as the tie-breaker.
                default:
                    query = query.OrderByDescending(x => x.DataEmissao).ThenBy(x => x.NumeroNota);
                    break;
            }

            return query;
        }

        private Expression<Func<MV_NotasServicos, bool>> MontaFiltrosNotasBancosCaixa(Filtros filtros)
        {
            // Starts from an always-true predicate so that each condition below can only narrow
            // the result. With no optional filters set, only the event and status rules apply.
            Expression<Func<MV_NotasServicos, bool>> where = PredicateBuilder.True<MV_NotasServicos>();

            // An empty company list adds no company restriction at all.
            if (filtros.CodEmpresas.Count > 0)
                where = where.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));

            // The stored TipoPessoa flag is false for individuals and true for legal entities. Any
            // other filter value leaves person type unfiltered.
            if (filtros.TipoPessoa == TipoPessoa.Fisica)
                where = where.And(x => x.TipoPessoa == false);
            else if (filtros.TipoPessoa == TipoPessoa.Juridica)
                where = where.And(x => x.TipoPessoa == true);

            // Both date bounds apply to DataPagamento, not the emission date, and both are
            // inclusive.
            if (filtros.DataInicial != null)
            {
                where = where.And(x => x.DataPagamento >= filtros.DataInicial);
            }

            if (filtros.DataFinal != null)
            {
                where = where.And(x => x.DataPagamento <= filtros.DataFinal);
            }

            if (filtros.CodigosNotas != null && filtros.CodigosNotas.Count > 0)
            {
                where = where.And(x => filtros.CodigosNotas.Contains(x.CodNotas));
            }

            if (filtros.CodigosBancosCaixa != null && filtros.CodigosBancosCaixa.Count > 0)
            {
                where = where.And(x => filtros.CodigosBancosCaixa.Contains(x.CodFinanceiroBancosCaixa));
            }

            // 4010 rows need GerarRegistroR4010 set. Every other event needs at least one positive
            // IRRF base, CSLL, PIS or COFINS value and Tipo false. After that, every row must also
            // have Situacao "N" and a zero ValorAdicionalBaixaTitulos.
            if (filtros.Evento.Contains("4010"))
            {
                where = where.And(x => x.GerarRegistroR4010 == true);
            }
            else
            {
                where = where.And(x => (x.ValorBaseIRRF > 0 || x.ValorCSLL > 0 || x.ValorPIS > 0 || x.ValorCOFINS > 0) && x.Tipo == false);
            }

            where = where.And(x => x.Situacao.Equals("N"));
            where = where.And(x => x.ValorAdicionalBaixaTitulos == 0);

            return where;
        }

        /// <summary>
        /// Returns an empty string for an original submission (Inclusao). For any other indicator
        /// it returns the stored receipt number or throws.
        /// </summary>
        private string RetornaReciboReinf(Eventos Evento, IndicadorRetificacao Retificacao, Int32 CodEmpresas, string Documento, string Periodo)
        {
            if (Retificacao == IndicadorRetificacao.Inclusao)
                return "";

            // Converte o Evento para a Int correspondente.
            int codigoEvento = EnumHelper.RetornaIdDoEnumerado(Evento);

            // Busca o último recibo entregue com base no CNPJ/CPF do prestador e Período informados.                
            var queryRecibo = _db.TAB_Reinf.Where(r => r.CodEmpresas == CodEmpresas && r.PeriodoApuracao == Periodo && r.Evento.Equals(codigoEvento.ToString()))
            .OrderByDescending(r => r.Cod);

            // The projection keeps the receipt together with all four party identifiers, so the
            // switch below can filter on whichever one the event uses.
            var queryRecibo1 = queryRecibo.Select(r => new
            {
                Recibo = r.NumeroRecibo,
                r.CNPJPrestador,
                r.InscricaoTomador,
                r.InscricaoEstabelecimento,
                r.InscricaoProdutor
            });

            var documento = string.Empty;

            // For an event outside these four cases there is no document filter and documento
            // stays empty, so the latest receipt for the company, period and event is returned.
            switch (Evento)
            {
                case Eventos.ServicosPrestados:
                    queryRecibo1 = queryRecibo1.Where(x => x.InscricaoTomador == Documento);
                    documento = "Tomador do Serviço";
                    break;
                case Eventos.ServicosTomados:
                    queryRecibo1 = queryRecibo1.Where(x => x.CNPJPrestador == Documento);
                    documento = "Prestador do Serviço";
                    break;
                case Eventos.ComercializacaoPJ:
                    queryRecibo1 = queryRecibo1.Where(x => x.InscricaoEstabelecimento == Documento);
                    documento = "Estabelecimento da Comercialização";
                    break;
                case Eventos.AquisicaoProdutorRural:
                    queryRecibo1 = queryRecibo1.Where(x => x.InscricaoProdutor == Documento);
                    documento = "Produtor Rural";
                    break;
            }

            // Because of the descending sort on Cod, FirstOrDefault picks the most recently stored
            // matching receipt.
            string Recibo = queryRecibo1.Select(x => x.Recibo).FirstOrDefault();

            // A null or whitespace receipt raises the exception. Its message names the party role
            // chosen in the switch and the document that was searched.
            if (String.IsNullOrWhiteSpace(Recibo))
                throw new RegraDeNegocioException("" + documento + " de CNPJ/CPF: " + Documento + " não possui recibo de entrega anterior para ser retificado.");
            else
                return Recibo;
        }
    }
}
