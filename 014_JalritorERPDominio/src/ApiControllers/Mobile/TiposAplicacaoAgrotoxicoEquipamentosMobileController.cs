/*
 * Handles GET api/TiposAplicacaoAgrotoxicoEquipamentosMobile. After validating the request as a
 * mobile call, it joins each row of agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos to
 * agrotoxico_TAB_Equipamentos and returns the pairs as TipoAplicacaoAgrotoxicoEquipamento objects
 * carrying the equipment description. Failures are reported through ApplicationError and answered
 * with 400 for business-rule exceptions or 500 otherwise.
 */
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity.Core.Objects;
using System.Net.Http;
using System.Web.Http;
using System.Linq;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    [RoutePrefix("api")]
    public class TiposAplicacaoAgrotoxicoEquipamentosMobileController : ApiController
    {
        [HttpGet]
        [Route("TiposAplicacaoAgrotoxicoEquipamentosMobile")]
        public IHttpActionResult GetTiposAplicacaoAgrotoxicoEquipamentos()
        {
            // Null until after validation, so a rejected request is reported without a context.
            DataBaseEntities _entities = null;
            try
            {
                new ValidaRequisicaoApi().Validar(this.Request, TipoAPI.Mobile);

                _entities = new DataBaseEntities();

                // This is an inner join: a row whose CodEquipamentos matches no equipment is left
                // out, and a row matching several equipment rows appears once per match.
                var retornoConsulta =
                    from tipoAplicacaoAgrotoxico in _entities.agrotoxico_TAB_TiposAplicacaoAgrotoxicosEquipamentos
                    join equipamento in _entities.agrotoxico_TAB_Equipamentos on tipoAplicacaoAgrotoxico.CodEquipamentos equals equipamento.Cod
                    select new TipoAplicacaoAgrotoxicoEquipamento()
                    {
                        // CodEquipamentos is taken from equipamento.Cod, which the join makes
                        // equal to the row's own CodEquipamentos.
                        Cod = tipoAplicacaoAgrotoxico.Cod,
                        CodTiposAplicacaoAgrotoxicos = tipoAplicacaoAgrotoxico.CodTiposAplicacaoAgrotoxicos,
                        CodEquipamentos = equipamento.Cod,
                        Equipamento = equipamento.Descricao
                    };

                // ToList runs the query inside the try, so database errors reach the catch blocks.
                var resultado = retornoConsulta.ToList();

                return Ok(resultado);
            }
            catch (RegraDeNegocioException exception)
            {
                new ApplicationError().EnviarErroPortal(_entities, exception.Message, exception.StackTrace, Aplicativo.CardapioEscolarAPP);
                return BadRequest(ErrosAPI.MontaRetorno(exception));
            }
            catch (Exception exception)
            {
                new ApplicationError().EnviarErroPortal(_entities, exception.Message, exception.StackTrace, Aplicativo.CardapioEscolarAPP);
                return InternalServerError(exception);
            }
        }
    }
}
