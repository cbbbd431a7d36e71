/*
 * Builds, without running it, the query behind the REINF event listing. It validates the filters
 * and works out the target period as yyyy-MM. It projects each TAB_Reinf row into
 * MV_ConsultaReinf, picking the document number by event code. It then filters by company, event
 * and, except for event 1000, period, and applies the requested order. The query stays an
 * IQueryable, so the database is hit only when the caller enumerates it. Because the predicates
 * capture filtros itself, its CodEmpresas and Evento are read at that later moment.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Linq;
using System.Linq.Expressions;
using LinqKit;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.Util.UI.Mensagens;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public class ConsultarReinf
    {
        private DataBaseEntities db;

        public ConsultarReinf(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public IQueryable<MV_ConsultaReinf> CarregarDados(Filtros filtros)
        {
            // An empty company list is rejected. A null list would throw on Count before this
            // check can run.
            if (filtros.CodEmpresas.Count == 0)
            {
                throw new RegraDeNegocioException("Não foi selecionado nenhuma empresa!", new AttributeValidation("CodEmpresas", TypeNotificator.Requerido));
            }

            // Only the length is checked, not the digits. Empty or blank text skips the check and
            // the period comes from DataFinal instead.
            if (!string.IsNullOrWhiteSpace(filtros.PeriodoAnoMesFechamentoAbertura) && filtros.PeriodoAnoMesFechamentoAbertura.Length != 6)
                throw new RegraDeNegocioException("Mês Ano inválido!", new AttributeValidation("MesAnoFechamentoAbertura", TypeNotificator.Requerido));

            // The default period is the year and month of DataFinal, such as 2024-03, matching the
            // PeriodoApuracao format compared below.
            string periodo = $"{(ConversorHelper.Date(filtros.DataFinal.ToString())):yyyy-MM}";

            // For events 2098, 2099 and 4099, the six-character period typed as month then year
            // overrides DataFinal. For example, 032024 becomes 2024-03. Evento must not be null,
            // because Equals is called on it.
            if ((filtros.Evento.Equals("2098") || filtros.Evento.Equals("2099") || filtros.Evento.Equals("4099")) && !string.IsNullOrWhiteSpace(filtros.PeriodoAnoMesFechamentoAbertura))
            {
                periodo = $"{ filtros.PeriodoAnoMesFechamentoAbertura.Substring(2, 4)}-{filtros.PeriodoAnoMesFechamentoAbertura.Substring(0, 2)}";
            }

            var reinfResultado = from r in db.TAB_Reinf
                                 select new MV_ConsultaReinf
                                 {
                                     Cod = r.Cod,
                                     CodEmpresas = r.CodEmpresas,
                                     Evento = r.Evento,
                                     IDEvento = r.IDEvento,
                                     IDEventoExcluido = r.IDEventoExcluido,
                                     Documento = r.Evento == "2010" ? r.CNPJPrestador : r.Evento == "2020" ? r.InscricaoTomador : r.Evento == "2050" ? r.InscricaoEstabelecimento : r.Evento == "2055" ? r.InscricaoProdutor : r.Evento == "4020" ? r.CNPJBeneficiarioPessoaJuridica : "",
                                     DataHoraProcesso = r.DataHoraProcesso,
                                     NumeroRecibo = r.NumeroRecibo == null ? "" : r.NumeroRecibo,
                                     NumeroProtocoloEntrada = r.NumeroProtocoloEntrada,
                                     CodRetorno = r.CodRetorno == null ? 0 : r.CodRetorno ?? 0,
                                     Situacao = r.Situacao,
                                     SituacaoFechamento = r.CodRetorno == null ? "" : (r.Evento == "2099" && r.CodRetorno == 2) ? "Em Processamento" : "Processado com erros",
                                     PeriodoApuracao = r.PeriodoApuracao,
                                     ProtocoloEnvioLote = r.ProtocoloEnvioLote
                                 };

            Expression<Func<MV_ConsultaReinf, bool>> predicate = PredicateBuilder.True<MV_ConsultaReinf>();

            predicate = predicate.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));

            // Event 1000 is listed for every period. All other events must match the computed
            // period exactly.
            if (!filtros.Evento.Equals("1000"))
            {
                predicate = predicate.And(x => x.PeriodoApuracao == periodo);
            }

            predicate = predicate.And(x => x.Evento == filtros.Evento);

            // AsExpandable lets LinqKit expand the combined predicate into a form the query
            // provider can translate.
            reinfResultado = reinfResultado.AsExpandable().Where(predicate);

            #region Ordenação

            string ordemCampo = "";
            // Descending is the default when no direction is given. It applies only to the three
            // named sort fields.
            System.Web.UI.WebControls.SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending;

            if (!string.IsNullOrEmpty(filtros.Ordem))
                ordemCampo = filtros.Ordem;

            if (filtros.DirecaoOrdem.HasValue)
                direcaoOrdem = filtros.DirecaoOrdem.Value;


            // A blank or unknown field falls to the default case. That case always sorts by Cod
            // descending, ignoring the requested direction.
            switch (ordemCampo)
            {
                case "DataHoraProcesso":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        reinfResultado = reinfResultado.OrderBy(x => x.DataHoraProcesso);
                    else
                        reinfResultado = reinfResultado.OrderByDescending(x => x.DataHoraProcesso);
                    break;
                case "Documento":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        reinfResultado = reinfResultado.OrderBy(x => x.Documento);
                    else
                        reinfResultado = reinfResultado.OrderByDescending(x => x.Documento);
                    break;
                case "PeriodoApuracao":
                    if (direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending)
                        reinfResultado = reinfResultado.OrderBy(x => x.PeriodoApuracao);
                    else
                        reinfResultado = reinfResultado.OrderByDescending(x => x.PeriodoApuracao);
                    break;
                default:
                    reinfResultado = reinfResultado.OrderByDescending(x => x.Cod);
                    break;
            }
            #endregion
            return reinfResultado;
        }
    }
}
