/*
 * Expands each active payment condition into one row per installment, with its due-day offset, for
 * a GET on api/Calterio/CondicoesPagamentoParcelas. It applies the same counting rules as the
 * CondicoesPagamento endpoint, so each condition here has as many rows as the count reported
 * there. A slash-separated IntervaloDias supplies the days of each installment directly. A single
 * interval is multiplied by the installment number. Business-rule exceptions give 400 and other
 * exceptions give 500.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Web.Http;
using Jalritor.ERP.Dominio.Repositorio;
using Evvavex.Util;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [RoutePrefix("api")]
    public class CondicoesPagamentoParcelasController : ApiController
    {
		#region Calterio
		
		[HttpGet]
        [Route("Calterio/CondicoesPagamentoParcelas")]
        public IHttpActionResult GetCondicoesPagamentoParcelasCalterio_V1()
        {
			new ValidaRequisicaoApi().Validar(Request);
			
			try
            {
                var db = new DataBaseEntities();
                var condicoesPagamento = db.TAB_Condicoes.Where(cond => cond.Ativo == true).Select(cond => new
                {
                    Codigo = cond.Cod,
                    Nome = cond.Descricao,
                    Quantidade_Parcelas = cond.Parcelas ?? 0,
                    cond.IntervaloDias
                }).ToList();

                var Lista = new List<Parcela>();

                foreach (var dr in condicoesPagamento)
                {
                    // Conditions whose first interval is 0 produce no rows, which matches the zero
                    // count that skips them in the other endpoint.
                    if (dr.IntervaloDias.Split('/')[0].Int() == 0) continue;

                    if (dr.IntervaloDias.Split('/').Count() > 1)
                    {
                        // Each segment is the day offset of its installment, numbered from 1. For
                        // example, "30/60/90" yields (1, 30), (2, 60) and (3, 90).
                        for (int i = 1; i <= dr.IntervaloDias.Split('/').Count(); i++)
                        {
                            Lista.Add(new Parcela
                            {
                                Condicao_Pagamento_Codigo = dr.Codigo,
                                Numero_Parcela = i,
                                Dias = dr.IntervaloDias.Split('/')[i-1].Int()
                            });
                        }
                        continue;
                    }
                    
                    // With one interval, installment i falls at interval × i, so "30" with
                    // Parcelas 3 yields 30, 60 and 90. A null Parcelas, read as 0, yields no rows.
                    for (int i = 1; i <= dr.Quantidade_Parcelas; i++)
                    {
                        Lista.Add(new Parcela
                        {
                            Condicao_Pagamento_Codigo = dr.Codigo,
                            Numero_Parcela = i,
                            Dias = ((decimal)(dr.IntervaloDias.Int() * i)).Int()
                        });
                    }
                }
                return Ok(Lista);
            }
            catch (RegraDeNegocioException exception)
            {
                return BadRequest(exception.Message);
            }
            catch (Exception exception)
            {
                return InternalServerError(exception);
            }
		}


        /// <summary>
        /// One installment row, linked to its condition through Condicao_Pagamento_Codigo.
        /// </summary>
        internal class Parcela
        {

            public int Condicao_Pagamento_Codigo { get; set; }
            public int Numero_Parcela { get; set; }
            public int Dias { get; set; }
        }

		#endregion
    }
}
