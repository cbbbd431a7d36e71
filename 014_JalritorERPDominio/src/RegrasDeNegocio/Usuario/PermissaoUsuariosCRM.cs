using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario
{
    public partial class Permissao
    {
        /// <summary>
        /// The CRM users whose records the user may see: the links given to the user, and those given
        /// to a group the user belongs to (as PermissaoFuncionarios reads the employees' links).
        /// </summary>
        public IQueryable<crm_TAB_UsuariosCRM> QueryUsuariosHabilitadosCRM(int codUsuario)
        {
            return _db.crm_TAB_UsuariosCRM.Where(ucrm => ucrm.CodUsuarios == codUsuario
                || _db.TAB_UsuariosGruposUsuarios.Any(ug => ug.CodUsuariosGrupos == ucrm.CodUsuariosGrupos && ug.CodUsuarios == codUsuario));
        }

        /// <summary>
        /// Whether the active user's CRM permissions let it see the records of the CRM users it is
        /// linked to.
        /// </summary>
        public bool PermiteVisualizarRegistrosUsuariosCRM()
        {
            return _db.UsuarioPermissoesCRM.PermiteVisualizarRegistrosUsuariosCRM;
        }
    }
}
