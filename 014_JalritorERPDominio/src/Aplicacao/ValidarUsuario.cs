/*
 * Checks a login and password against TAB_Usuarios. It refuses a blank login or an empty password,
 * matches the password after decrypting each stored one, and refuses an inactive user. It then
 * builds a session from the user's codes and the client code passed in.
 */
using System.Data.Entity;
using System.Linq;
using Evvavex.Cryptography.Aes;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.AppPortal;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Aplicacao
{
    /// <summary>
    /// Sign-in of an ERP user by login and password (kept AES-encrypted in TAB_Usuarios): the
    /// signed-in user's session, or a business error.
    /// </summary>
    public static class ValidarUsuario
    {
        public static SessionUser ValidarLogin(string login, string senha, string codigoCliente)
        {
            if (string.IsNullOrWhiteSpace(login) || string.IsNullOrEmpty(senha))
                throw new RegraDeNegocioException("Login ou senha inválidos.");

            using (var db = new DataBaseEntities())
            {
                // Decryption cannot run in SQL, so only the login filter runs in the database; the
                // password is compared in memory. Users that share the login are tried in turn,
                // and one with an empty Senha never matches.
                var usuario = db.TAB_Usuarios.AsNoTracking().Where(u => u.Login == login).ToList()
                    .FirstOrDefault(u => !string.IsNullOrEmpty(u.Senha) && AesHelper.DecryptText(u.Senha) == senha);

                if (usuario == null)
                    throw new RegraDeNegocioException("Login ou senha inválidos.");

                if (!usuario.Ativo)
                    throw new RegraDeNegocioException("Usuário inativo.");

                // A user without a company gets CodEmpresa 0.
                return new SessionUser
                {
                    Cod = usuario.Cod,
                    CodEmpresa = usuario.CodEmpresas.GetValueOrDefault(),
                    CodigoCliente = codigoCliente.Int(),
                    TipoDeUsuario = ValidarUsuarioSuporte.TipoDeUsuario.Usuario
                };
            }
        }
    }
}
