/*
 * Serves a GET endpoint that returns every active company joined to its city, flattened into a
 * fixed set of fields. The request is validated first. Then one LINQ query over the entity context
 * builds anonymous records, reshaping tax regime, activity flags and postal code, and adds an NCM
 * key looked up by the city's state. Business-rule exceptions become 400 responses and any other
 * exception becomes a 500.
 */
using System;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [RoutePrefix("api")]
    public class EmpresasCalterioController : ApiController
    {
        [HttpGet, Route("Calterio/Empresas")]
        public IHttpActionResult GetEmpresasCalterio_V1()
        {
            // Validar runs outside the try block, so anything it throws is not turned into
            // BadRequest or InternalServerError by the handlers below.
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                var db = new DataBaseEntities();

                // This is an inner join, so a company whose CodCidades has no matching city row is
                // left out of the result.
                var lstGeral = (from emp in db.TAB_Empresas
                                join cid in db.TAB_Cidades on emp.CodCidades equals cid.Cod
                                where emp.Ativo == true
                                select new
                                        {
                                            // Codigo and IdIntegracao both carry emp.Cod.
                                            // Classe_Tributo maps CRT 1 or 2 to 0 and any other
                                            // value to 1, so CRT 3 gives 1. TipoAtividade "1", "0"
                                            // and "2" set exactly one of Servico, Industria and
                                            // Comercio to "S", and any other value leaves all
                                            // three "N". ChaveNCM is the first matching key for
                                            // the city's state, or null when none exists.
                                            Codigo = emp.Cod,
                                            IdIntegracao = emp.Cod,
                                            Nome = emp.RazaoSocial,
                                            Fantasia = emp.Descricao,
                                            CNPJ = emp.CNPJ,
                                            IE = emp.InscricaoEstadual,
                                            IM = emp.InscricaoMunicipal,
                                            CNAE = emp.CNAE,
                                            Classe_Tributo = emp.CRT == 1 ? 0 : emp.CRT == 2 ? 0 : 1,
                                            Servico = emp.TipoAtividade == "1" ? "S" : "N",
                                            Industria = emp.TipoAtividade == "0" ? "S" : "N",
                                            Comercio = emp.TipoAtividade == "2" ? "S" : "N",
                                            Contato = emp.Responsavel,
                                            Email = emp.Email,
                                            Telefone = emp.Telefone,
                                            Endereco = emp.Endereco,
                                            Numero = emp.EnderecoNr,
                                            Bairro = emp.Bairro,
                                            CEP = emp.CEP.Replace("-", ""),
                                            Municipio_Codigo = emp.CodCidades,
                                            Municipio_IBGE_Codigo = cid.CodCidadeIBGE,
                                            UF = cid.Estado,
                                            UF_IBGE_Codigo = cid.CodEstadoIBGE,
                                            ChaveNCM = db.TAB_NCM.Where(ncm => ncm.UF.Equals(cid.Estado)).Select(ncm => ncm.Chave).FirstOrDefault(),
                                        }).ToList();

                // With no active companies this still returns 200, carrying an empty list.
                return Ok(lstGeral);
            }
            catch (RegraDeNegocioException Ex) { return BadRequest(Ex.Message); }
            catch (Exception Ex) { return InternalServerError(Ex); }
        }
    }
}
