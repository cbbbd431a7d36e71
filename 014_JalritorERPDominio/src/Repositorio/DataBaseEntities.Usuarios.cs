using System.Linq;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio
{
    public partial class DataBaseEntities
    {
        /// <summary>
        /// Key under which an API request holds the code of its token's user (ValidaRequisicaoApi).
        /// </summary>
        public const string ChaveUsuarioApi = "Jalritor.UsuarioApi";

        private TAB_Usuarios _usuarioAtivo;

        /// <summary>
        /// The user the current work is done for: the one given by the host, else, in an API
        /// request, the user of its validated token.
        /// </summary>
        public TAB_Usuarios UsuarioAtivo
        {
            get
            {
                if (_usuarioAtivo == null && System.Web.HttpContext.Current?.Items[ChaveUsuarioApi] is int codUsuarios)
                    _usuarioAtivo = TAB_Usuarios.Find(codUsuarios);
                return _usuarioAtivo;
            }
            set { _usuarioAtivo = value; }
        }

        private RegrasDeNegocio.Usuario.SessionUser _sessionUser;

        /// <summary>
        /// The signed-in user's session; when none was given, the one of the active user (its code
        /// and company) at the installation's customer code of the connection file.
        /// </summary>
        public RegrasDeNegocio.Usuario.SessionUser SessionUser
        {
            get
            {
                if (_sessionUser == null && UsuarioAtivo != null)
                    _sessionUser = new RegrasDeNegocio.Usuario.SessionUser { Cod = UsuarioAtivo.Cod, CodEmpresa = UsuarioAtivo.CodEmpresas.GetValueOrDefault(), CodigoCliente = new Conn(false, false).connection.DataBase.FirstOrDefault()?.CodigoCliente ?? 0 };
                return _sessionUser;
            }
            set { _sessionUser = value; }
        }

        /// <summary>
        /// The same session, read where the caller must not end it.
        /// </summary>
        public RegrasDeNegocio.Usuario.SessionUser SessionUserNoAbandon => SessionUser;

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

        private TAB_UsuariosPermissoesCRM _usuarioPermissoesCRM;

        /// <summary>
        /// The CRM permissions row of the active user, read once per context; a user without one
        /// (or no user) gets an empty row: no channel limit and no view of other CRM users' records.
        /// </summary>
        public TAB_UsuariosPermissoesCRM UsuarioPermissoesCRM
        {
            get
            {
                if (_usuarioPermissoesCRM == null)
                {
                    var codUsuarios = UsuarioAtivo?.Cod ?? 0;
                    _usuarioPermissoesCRM = TAB_UsuariosPermissoesCRM.FirstOrDefault(p => p.CodUsuarios == codUsuarios) ?? new TAB_UsuariosPermissoesCRM();
                }
                return _usuarioPermissoesCRM;
            }
        }

        partial void UsuarioAuditoria(ref int codUsuarios)
        {
            if (UsuarioAtivo != null)
                codUsuarios = UsuarioAtivo.Cod;
        }
    }
}
