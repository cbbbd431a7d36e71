using Jalritor.Util.AppPortal;

namespace Jalritor.ERP.Dominio.Repositorio
{
    public partial class DataBaseEntities
    {
        /// <summary>
        /// Whether the work is done by the system maker's administrator (the session's user kind),
        /// for whom bank integrations answer in developer mode.
        /// </summary>
        public bool UsuarioEvvavexAdmin => SessionUser != null && SessionUser.TipoDeUsuario == ValidarUsuarioSuporte.TipoDeUsuario.Administrator;
    }
}
