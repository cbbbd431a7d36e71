/*
 * Serves GET api/Calterio/Cidades by validating the request, reading every city row, projecting
 * each to codes, name and state, and returning the list as 200. Business-rule errors become 400
 * and other failures become 500.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [RoutePrefix("api")]
    public class CidadesCalterioController : ApiController
    {
        #region Get

        [HttpGet]
        [Route("Calterio/Cidades")]
        public IHttpActionResult GetCidadesCalterio_V1()
        {
            // Runs before the try, so anything it throws skips the 400/500 mapping below.
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                DataBaseEntities dados = new DataBaseEntities();

                // ToList runs the query here, inside the try. Codigo and IdIntegracao both carry
                // Cod.
                var listaDeRetorno = dados.TAB_Cidades.Select(cid => new
                {
                    Codigo = cid.Cod,
                    IdIntegracao = cid.Cod,
                    Codigo_IBGE = cid.CodCidadeIBGE,
                    Nome = cid.Descricao,
                    Sigla_UF = cid.Estado
                }).ToList();

                return Ok(listaDeRetorno);
            }
            catch (RegraDeNegocioException e)
            {
                return BadRequest(e.Message);
            }
            catch (Exception e)
            {
                return InternalServerError(e);
            }
        }

        #endregion
    }
}
