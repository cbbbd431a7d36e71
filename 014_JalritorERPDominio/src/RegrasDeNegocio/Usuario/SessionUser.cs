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

        public int Cod { get; set; }
        public int CodigoCliente { get; set; }
        public int CodEmpresa { get; set; }
        public int CodContatos { get; set; }
        public ValidarUsuarioSuporte.TipoDeUsuario TipoDeUsuario { get; set; }
    }
}
