/*
 * Pairs a required CodEmpresas value with nullable CodUsuarios and CodUsuariosGrupos values, plus
 * references to TAB_Empresas, TAB_Usuarios and TAB_UsuariosGrupos objects.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_UsuariosEmpresas
    {
        public int Cod { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<int> CodUsuariosGrupos { get; set; }
        /// <summary>
        /// Being a plain int, it holds zero until assigned.
        /// </summary>
        public int CodEmpresas { get; set; }
    
        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
    }
}
