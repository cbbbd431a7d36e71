/*
 * Login, password and client code that ValidarToken reads from tokens.
 */
namespace Jalritor.Util.API.Entidades
{
    public class UsuarioApi
    {
        public string Login { get; set; }

        public string Senha { get; set; }

        /// <summary>
        /// Set only from C tokens, so T and L tokens leave it at 0.
        /// </summary>
        public int CodigoCliente { get; set; }
    }
}
