/*
 * Returns the token already stored for a user and an enabled API type, over GET (query string) or
 * POST (JSON body). Both actions build an MV_Token and pass it to RetornaTokenApis. That method
 * checks the type, opens the database context, authenticates the user and reads the token.
 * Business-rule failures become 400 responses carrying their message, and any other exception
 * becomes a 500.
 */
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Web.Http;
using Evvavex.Cryptography.Aes;
using Jalritor.ERP.Dominio.ApiControllers.Token.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.ApiControllers.TokenApi
{
    [RoutePrefix("api/token")]
    public class TokenController : ApiController
    {
        private DataBaseEntities _db;
        /// <summary>
        /// Whitelist of the API types that may receive a token; any other numeric type is rejected
        /// before the database is touched.
        /// </summary>
        private readonly IEnumerable<TipoAPI> _apiAutorizadas;

        private TokenController()
        {
            _apiAutorizadas = new List<TipoAPI>
            {
                TipoAPI.Integracao_Corteva,
                TipoAPI.Integracao_Ihara,
                TipoAPI.Integracao_Basf
            };
        }

        [HttpGet]
        [Route("{tipo:int}")]
        public IHttpActionResult BuscaTokenApi(int tipo, [FromUri] string login, [FromUri]string senha)
        {
            try
            {
                var dados = new MV_Token
                {
                    login = login,
                    senha = senha
                };
                
                // Query values go into the same MV_Token the POST action binds, so both routes
                // share one validation path.
                var dadosToken = RetornaTokenApis(dados, tipo);
                
                return Ok(dadosToken);
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (System.Exception e)
            {
                return InternalServerError(e);
            }
        }

        [HttpPost]
        [Route("{tipo:int}")]
        public IHttpActionResult BuscaTokenApi([FromBody] MV_Token dados, int tipo)
        {
            try
            {
                var dadosToken = RetornaTokenApis(dados, tipo);

                return Ok(dadosToken);
            }
            catch (RegraDeNegocioException ex)
            {
                return BadRequest(ex.Message);
            }
            catch (System.Exception e)
            {
                return InternalServerError(e);
            }
        }

        /// <summary>
        /// Rejects in this order: unlisted type, unknown credentials, no token row. Each is a
        /// RegraDeNegocioException, so callers answer 400.
        /// </summary>
        private string RetornaTokenApis(MV_Token dados, int tipo)
        {
            // The int is cast to TipoAPI without a range check; a number matching none of the
            // three listed members simply fails Contains.
            if (!_apiAutorizadas.Contains((TipoAPI) tipo))
            {
                throw new RegraDeNegocioException("A geração do token não pôde ser realizada, o código informado não se encontra entre as APIs habilitadas para geração de token");
            }

            // Must run before any use of _db; it creates the context only on first call, so
            // repeated calls on one instance reuse it.
            CarregaVariaveis();
            // The password is encrypted first and compared with the Senha column, so the match is
            // against the stored encrypted form rather than plain text.
            var senhaAES = AesHelper.EncryptText(dados.senha);
            var usuario = _db.TAB_Usuarios
                .Where(user => user.Login == dados.login && user.Senha == senhaAES).FirstOrDefault();

            if (usuario == null)
            {
                throw new RegraDeNegocioException("Login ou senha inválidos.");
            }

            // Filters by the authenticated user's Cod and the requested type. The rows are
            // materialised with ToList, and LastOrDefault picks the final one in the order the
            // query returned them. No rows yields null, which the next check turns into an error.
            var token = _db.TAB_TokenAPI
                .Where(tk => tk.CodUsuarios == usuario.Cod && tipo == (int)tk.TipoAPI)
                .Select(tk => tk.Token.ToString())
                .AsNoTracking()
                .ToList()
                .LastOrDefault();

            if (string.IsNullOrWhiteSpace(token))
            {
                throw new RegraDeNegocioException("Não foi encontrado nenhum token para o usuário informado.");
            }

            return token;
        }

        private void CarregaVariaveis()
        {
            if (_db == null) _db = new DataBaseEntities(true);
        }
    }
}
