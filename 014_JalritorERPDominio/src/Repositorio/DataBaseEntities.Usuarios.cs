using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio
{
    public partial class DataBaseEntities
    {
        /// <summary>
        /// The user the current work is done for.
        /// </summary>
        public TAB_Usuarios UsuarioAtivo { get; set; }

        private TAB_UsuariosPermissoes _usuarioPermissoes;

        /// <summary>
        /// The permissions row of the active user (null when there is no user or no row), read
        /// once per context.
        /// </summary>
        public TAB_UsuariosPermissoes UsuarioPermissoes
        {
            get
            {
                if (_usuarioPermissoes == null && UsuarioAtivo != null)
                {
                    var codUsuarios = UsuarioAtivo.Cod;
                    _usuarioPermissoes = TAB_UsuariosPermissoes.FirstOrDefault(p => p.CodUsuarios == codUsuarios);
                }
                return _usuarioPermissoes;
            }
        }

        partial void UsuarioAuditoria(ref int codUsuarios)
        {
            if (UsuarioAtivo != null)
                codUsuarios = UsuarioAtivo.Cod;
        }
    }
}
