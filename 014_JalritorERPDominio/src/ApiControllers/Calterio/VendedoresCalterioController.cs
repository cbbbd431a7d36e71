/*
 * Serves GET api/Calterio/Vendedores, returning every active employee as an anonymous object. The
 * CPF is stripped of dots and hyphens, and a city code of 0 becomes null. Errors map to 400 or 500
 * as in the users endpoint.
 */
using System;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [RoutePrefix("api")]
    public class VendedoresCalterioController : ApiController
    {
        [HttpGet]
        [Route("Calterio/Vendedores")]
        public IHttpActionResult GetVendedoresCalterio_V1()
        {
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                var db = new DataBaseEntities();

                // The CPF cleanup turns "123.456.789-00" into "12345678900". Characters other than
                // dots and hyphens, such as slashes, are left in place.
                var lst = db.TAB_Funcionarios.Where(fun => fun.Ativo == true).Select(fun => new
                {
                    Codigo = fun.Cod,
                    Nome = fun.Descricao,
                    CPF_CNPJ = fun.CPF.Replace(".", "").Replace("-", ""),
                    Municipio_Codigo = fun.CodCidades == 0 ? (int?)null : fun.CodCidades
                }).ToList();

                return Ok(lst);
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                // Business-rule exceptions return 400 with their message; every other exception
                // below returns 500.
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                return InternalServerError(ex);
            }
        }


    }
}
