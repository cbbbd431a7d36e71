/*
 * Holds one link from a TAB_Setores record to a TAB_Usuarios record, a TAB_UsuariosGrupos record,
 * or both, each key paired with its navigation property.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_UsuariosSetores
    {
        public int Cod { get; set; }
        public int CodSetores { get; set; }
        /// <summary>
        /// Nullable, unlike CodSetores, so a row may carry only the group key.
        /// </summary>
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<int> CodUsuariosGrupos { get; set; }
    
        public virtual TAB_Setores TAB_Setores { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
    }
}
