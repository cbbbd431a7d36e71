/*
 * Returns to mobile clients the product price-type assignments that reach the active user, either
 * assigned to the user directly or to a user group the user belongs to. Get validates the request
 * as a mobile call, then opens a database context and runs one left-join query that it returns as
 * a list. Errors are reported through EnviarErroPortal and then mapped to a 400 for business-rule
 * exceptions or a 500 for anything else.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;
using System.Web.Http.Results;
using Repositorio = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.ApiControllers.Mobile
{
    public class UsuarioProdutoPrecoTipoMobileController : ApiController
    {
        public IHttpActionResult Get()
        {
            // Declared outside the try so both catch blocks can hand it to the error reporter,
            // where it is still null if validation fails.
            DataBaseEntities db = null;
            try
            {
                // Runs before the context is created, so a rejected request never opens a database
                // connection.
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);
                db = new DataBaseEntities();
                int codUsuario = db.UsuarioAtivo.Cod;

                // The left join keeps assignments whose group has no matching member row, so an
                // assignment made directly to the user still qualifies. Example: an assignment
                // with user 5 passes the filter for user 5 through the first condition.
                var usuarioProdutoPrecoTipo =
                    from uppt in db.TAB_UsuariosProdutosPrecosTipos
                    join ugu in db.TAB_UsuariosGruposUsuarios on uppt.CodUsuariosGrupos equals ugu.CodUsuariosGrupos into jugu
                    from ugu in jugu.DefaultIfEmpty()
                    where uppt.CodUsuarios == codUsuario || ugu.CodUsuarios == codUsuario
                    select new UsuarioProdutoPrecoTipo
                    {
                        Cod = uppt.Cod,
                        CodProdutosPrecosTipo = uppt.CodProdutosPrecosTipos,
                        CodUsuarios = uppt.CodUsuarios ?? 0,
                        CodUsuariosGrupos = uppt.CodUsuariosGrupos ?? 0,
                    };

                return Ok(usuarioProdutoPrecoTipo.AsNoTracking().ToList());
            }
            catch (RegraDeNegocioException exc)
            {
                new ApplicationError().EnviarErroPortal(db, exc.Message, exc.StackTrace, Aplicativo.WebApiMobile);
                return BadRequest(ErrosAPI.MontaRetorno(exc));
            }
            catch (Exception exc)
            {
                new ApplicationError().EnviarErroPortal(db, exc.Message, exc.StackTrace, Aplicativo.WebApiMobile);
                return InternalServerError(exc);
            }
        }
    }
}
