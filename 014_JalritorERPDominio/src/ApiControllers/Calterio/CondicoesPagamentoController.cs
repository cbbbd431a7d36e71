/*
 * Lists the active payment conditions with their installment count for a GET on
 * api/Calterio/CondicoesPagamento. Active rows are read from TAB_Condicoes, and ContaParcelas
 * works out each count from IntervaloDias and Parcelas. Conditions whose count comes out zero are
 * left out. Business-rule exceptions give 400 and other exceptions give 500.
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
    public class CondicoesPagamentoController : ApiController
    {
		#region Calterio
		
		[HttpGet]
        [Route("Calterio/CondicoesPagamento")]
        public IHttpActionResult GetCondicoesPagamentoCalterio_V1()
        {
			new ValidaRequisicaoApi().Validar(Request);
			
			try
            {
                var db = new DataBaseEntities();
                // A null Parcelas becomes 0 here, so a single-interval condition without a count
                // later yields zero installments and is skipped.
                var condicoesPagamento = db.TAB_Condicoes.Where(cond => cond.Ativo == true).Select(cond => new
                {
                    Codigo = cond.Cod,
                    Nome = cond.Descricao,
                    Quantidade_Parcelas = cond.Parcelas ?? 0,
                    cond.IntervaloDias
                }).ToList();

                var Lista = new List<CondicaoPagamento>();

                int parcela = 0;
                foreach (var dr in condicoesPagamento)
                {
                    parcela = ContaParcelas(dr.Quantidade_Parcelas, dr.IntervaloDias);
                    // Zero means the first interval is 0 or no installment count is set, and such
                    // conditions are not returned.
                    if (parcela == 0) continue;

                    Lista.Add(new CondicaoPagamento
                    {
                        Codigo = dr.Codigo,
                        Nome = dr.Nome,
                        Quantidade_Parcelas = parcela
                    });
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
        /// Several slash-separated intervals give one installment per interval, so "30/60/90" gives
        /// 3. A single interval uses the stored count, so "30" with Parcelas 4 gives 4. A first
        /// interval of 0, such as "0", gives 0. A null intervaloDias makes Split throw, and the
        /// caller's general catch turns that into a 500.
        /// </summary>
        private int ContaParcelas(int quantidadeParcelas, string intervaloDias)
        {
            if (intervaloDias.Split('/')[0].Int() == 0) return 0;
            if (intervaloDias.Split('/').Count() > 1)
                return intervaloDias.Split('/').Count();
            return quantidadeParcelas;
        }

        /// <summary>
        /// Response row sent to the client. Quantidade_Parcelas holds the computed count rather
        /// than the raw Parcelas column.
        /// </summary>
        internal class CondicaoPagamento
        {

            public int Codigo { get; set; }
            public string Nome { get; set; }
            public int Quantidade_Parcelas { get; set; }
        }
		
		#endregion
    }
}
