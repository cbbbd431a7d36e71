/*
 * Pairs a required CodMenu value with CodUsuariosGrupos and CodUsuarios, both nullable, plus
 * references to TAB_Menu, TAB_Usuarios and TAB_UsuariosGrupos objects.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_UsuariosAcessos
    {
        public int Cod { get; set; }
        public int CodMenu { get; set; }
        /// <summary>
        /// Either or both of these ids may be null.
        /// </summary>
        public Nullable<int> CodUsuariosGrupos { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
    
        public virtual TAB_Menu TAB_Menu { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
    }
}
