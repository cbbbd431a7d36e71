using System.Data.SqlClient;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Web.Http;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.ApiControllers
{
    /// <summary>
    /// Checks the caller of an API action: the request must carry, as "Authorization: Bearer
    /// &lt;token&gt;", a token registered in TAB_TokenAPI and, when kinds are given, one issued for
    /// one of those kinds of API. A refused request ends with 401 Unauthorized; an accepted one
    /// records the token's user as the request's active user.
    /// </summary>
    public class ValidaRequisicaoApi
    {
        public void Validar(HttpRequestMessage request, params TipoAPI[] tiposAPI)
        {
            string token = request?.Headers.Authorization == null ? string.Empty : new Jalritor.Util.API.Token().TokenBearer(request.Headers);

            if (string.IsNullOrWhiteSpace(token))
                throw NaoAutorizado(request, "Token de acesso não informado.");

            // The kinds of API the token was issued for (a token stands once per kind)
            System.Collections.Generic.List<int?> tiposToken;
            using (var db = new DataBaseEntities())
                tiposToken = db.Database.SqlQuery<int?>("SELECT TipoAPI FROM TAB_TokenAPI WHERE Token = @token", new SqlParameter("@token", token)).ToList();

            if (tiposToken.Count == 0)
                throw NaoAutorizado(request, "Token de acesso inválido.");

            if (tiposAPI != null && tiposAPI.Length > 0 && !tiposToken.Any(t => t.HasValue && tiposAPI.Contains((TipoAPI)t.Value)))
                throw NaoAutorizado(request, "Token de acesso sem permissão para esta API.");

            // The token's user is the active user of the contexts this request creates
            if (System.Web.HttpContext.Current != null)
                using (var db = new DataBaseEntities())
                    System.Web.HttpContext.Current.Items[DataBaseEntities.ChaveUsuarioApi] = db.Database.SqlQuery<int?>("SELECT CodUsuarios FROM TAB_TokenAPI WHERE Token = @token", new SqlParameter("@token", token)).FirstOrDefault();
        }

        private static HttpResponseException NaoAutorizado(HttpRequestMessage request, string mensagem)
        {
            var resposta = request != null
                ? request.CreateErrorResponse(HttpStatusCode.Unauthorized, mensagem)
                : new HttpResponseMessage(HttpStatusCode.Unauthorized);
            return new HttpResponseException(resposta);
        }
    }
}
