using Jalritor.Util.AppPortal;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario
{
    /// <summary>
    /// The signed-in user as the rules read it from the context (db.SessionUser): the user's code,
    /// company and contact, the installation's customer code and the kind of user.
    /// </summary>
    public class SessionUser
    {
        public SessionUser() { }

        /// <summary>
        /// The session of a signed-in user (as ValidarUsuario.ValidarLogin gives it).
        /// </summary>
        public SessionUser(SessionUser usuario)
        {
            Cod = usuario.Cod;
            CodigoCliente = usuario.CodigoCliente;
            CodEmpresa = usuario.CodEmpresa;
            CodContatos = usuario.CodContatos;
            TipoDeUsuario = usuario.TipoDeUsuario;
        }

        public int Cod { get; set; }
        public int CodigoCliente { get; set; }
        public int CodEmpresa { get; set; }
        public int CodContatos { get; set; }
        public ValidarUsuarioSuporte.TipoDeUsuario TipoDeUsuario { get; set; }
    }
}
