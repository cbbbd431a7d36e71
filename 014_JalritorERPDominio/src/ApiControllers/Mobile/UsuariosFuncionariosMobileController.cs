/*
 * Returns to mobile clients the links between users and employees, narrowed by the current user's
 * permission to see employee records. Get validates the request, opens a context and asks
 * Permissao for the employee permission. It then projects TAB_UsuariosFuncionarios and adds at
 * most one filter chosen by the permission mode. The query is run once at the end. Failures are
 * reported to the portal and mapped to 400 or 500 the same way as in the other mobile controllers.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades;
using Jalritor.ERP.Dominio.Aplicacao;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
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
    public class UsuariosFuncionariosMobileController : ApiController
    {
        public IHttpActionResult Get()
        {
            DataBaseEntities db = null;
            try
            {
                new ValidaRequisicaoApi().Validar(Request, TipoAPI.Mobile);
                db = new DataBaseEntities();

                // The result supplies both the visibility mode and a query of employee codes that
                // the filters below compose into the same SQL statement.
                var permissaoFuncionarios = new Permissao(db).PermissaoFuncionarios(true);

                // Only builds the query. Nothing is read until ToList.
                var usuariosFuncionarios = db.TAB_UsuariosFuncionarios.Select(userFunc => new
                {
                    Cod = userFunc.Cod,
                    CodFuncionario = userFunc.CodFuncionarios,
                    CodUsuario = userFunc.CodUsuarios
                });

                // DeFuncionariosHabilitados keeps only links to employees in the permission query,
                // and BloquearFuncionarios keeps only those not in it. Any other mode returns
                // every link. Example: permission codes {10, 12} and links to employees 10, 11 and
                // 12 give 10 and 12 in the first mode and 11 in the second.
                if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.DeFuncionariosHabilitados)
                    usuariosFuncionarios = usuariosFuncionarios.Where(userFunc => permissaoFuncionarios.QueryFuncionarios.Contains(userFunc.CodFuncionario));
                else if (permissaoFuncionarios.PermiteVisualizarRegistros == PermiteVisualizarRegistrosFuncionarios.BloquearFuncionarios)
                    usuariosFuncionarios = usuariosFuncionarios.Where(userFunc => !permissaoFuncionarios.QueryFuncionarios.Contains(userFunc.CodFuncionario));

                return Ok(usuariosFuncionarios.AsNoTracking().ToList());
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
