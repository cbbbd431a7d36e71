using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Repositorio
{
    public partial class DataBaseEntities
    {
        /// <summary>
        /// The user the current work is done for.
        /// </summary>
        public TAB_Usuarios UsuarioAtivo { get; set; }

        partial void UsuarioAuditoria(ref int codUsuarios)
        {
            if (UsuarioAtivo != null)
                codUsuarios = UsuarioAtivo.Cod;
        }
    }
}
