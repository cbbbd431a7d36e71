/*
 * Returns every client registration row to mobile clients as a list of DTOs, once the request
 * passes the mobile API check. Nullable code and flag columns are flattened to 0 or false in the
 * projection. Business-rule exceptions become a 400 with a built error body, and any other
 * exception becomes a 500; both are reported through ApplicationError first.
 */
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public class ClienteInscricaoMobileController : ApiController
    {
        public IHttpActionResult Get()
        {
            // Declared outside the try so both catch blocks can pass it to the error report; it is
            // still null there if validation throws before the context is created.
            DataBaseEntities db = null;

            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);

                db = new DataBaseEntities();

                // The projection runs in the database when ToList executes and has no filter, so
                // every row is returned; for example, a row with null CodCidades and Inativo gives
                // CodCidade 0 and IsInativo false.
                return Ok(db
                    .TAB_ClientesInscricoes
                    .Select(insc=> new ClienteInscricao()
                    {
                        Cod = insc.Cod,
                        Bairro = insc.Bairro,
                        CEP = insc.CEP,
                        CodCidade = insc.CodCidades ?? 0,
                        CodCliente = insc.CodClientes ?? 0,
                        CodFuncionario = insc.CodFuncionarios ?? 0,
                        Descricao = insc.Descricao,
                        Endereco = insc.Endereco,
                        EnderecoComplemento = insc.EnderecoComplemento,
                        EnderecoNumero = insc.EnderecoNumero,
                        Inscricao = insc.Inscricao,
                        IsInativo = insc.Inativo ?? false,
                        LiminarFunrural = insc.LiminarFunrural,
                        NumeroCAEPF = insc.NumeroCAEPF,
                        Pomar = insc.Pomar,
                        TipoFunrural = insc.TipoFunrural ?? 0
                    })
                    .AsNoTracking()
                    .ToList());
            }
            catch (RegraDeNegocioException e)
            {
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Jalritor.Util.AppPortal.Aplicativo.ERP);

                return BadRequest(ErrosAPI.MontaRetorno(e));
            }
            catch (Exception e)
            {
                new ApplicationError().EnviarErroPortal(db, e.Message, e.StackTrace, Jalritor.Util.AppPortal.Aplicativo.ERP);

                return InternalServerError(e);
            }
        }
    }
}
