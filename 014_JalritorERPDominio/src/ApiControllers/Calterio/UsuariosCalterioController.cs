/*
 * Serves GET api/Calterio/Usuarios. It validates the request, loads active users with the code of
 * their linked active employee, then reshapes the list in memory. That second pass decrypts each
 * password and turns a zero employee code into null. Business-rule exceptions become 400 with
 * their message, and any other exception becomes 500.
 */
using System;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.Repositorio;
using Evvavex.Cryptography.Aes;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    [RoutePrefix("api")]
    public class UsuariosCalterioController : ApiController
    {
        [HttpGet]
        [Route("Calterio/Usuarios")]
        public IHttpActionResult GetUsuariosCalterio_V1()
        {
            // Runs before the try, so an exception thrown by validation is not turned into 400 or
            // 500 by the catch blocks below.
            new ValidaRequisicaoApi().Validar(Request);

            try
            {
                var db = new DataBaseEntities();

                // The employee subquery keeps only an employee that matches the user and is
                // active. When no such row exists, the code stays empty, and the next pass treats
                // 0 as no employee.
                var lst = db.TAB_Usuarios.Where(usu => usu.Ativo == true).Select(usu => new Usuario
                {
                    Usuario_Codigo = usu.Cod,
                    Nome = usu.Descricao,
                    Login = usu.Login,
                    Senha = usu.Senha,
                    Vendedor_Codigo = db.TAB_Funcionarios.Where(vend => vend.Cod == usu.CodFuncionarios && vend.Ativo == true).Select(vend => vend.Cod).FirstOrDefault()
                }).ToList();

                // Runs after ToList, so decryption happens on the loaded objects in memory rather
                // than inside the database query.
                lst = lst.Select(list =>
                {
                    return new Usuario
                    {
                        Usuario_Codigo = list.Usuario_Codigo,
                        Nome = list.Nome,
                        Login = list.Login,
                        Senha = AesHelper.DecryptText(list.Senha),
                        Vendedor_Codigo = (list.Vendedor_Codigo == 0) ? null : list.Vendedor_Codigo,
                    };
                }).ToList();

                return Ok(lst);
            }
            catch (Util.UI.Mensagens.Exception.RegraDeNegocioException ex)
            {
                // Business-rule failures return 400 with only the exception message.
                return BadRequest(ex.Message);
            }
            catch (Exception ex)
            {
                // Any other exception returns 500 carrying the exception.
                return InternalServerError(ex);
            }
        }

        /// <summary>
        /// Shape of each user in the response. Senha holds the decrypted text, and Vendedor_Codigo
        /// is null when there is no linked employee.
        /// </summary>
        internal class Usuario
        {
            public int Usuario_Codigo { get; set; }
            public string Nome { get; set; }
            public string Login { get; set; }
            public string Senha { get; set; }
            public int? Vendedor_Codigo { get; set; }
        }
    }
}
