/*
 * Pairs a required CodPedidosStatusLogistica value with nullable CodUsuarios and CodUsuariosGrupos
 * values, plus references to TAB_PedidosStatusLogistica, TAB_Usuarios and TAB_UsuariosGrupos
 * objects.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    
    public partial class TAB_UsuariosPedidosStatusLogistica
    {
        public int Cod { get; set; }
        public int CodPedidosStatusLogistica { get; set; }
        /// <summary>
        /// Either or both of these ids may be null.
        /// </summary>
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<int> CodUsuariosGrupos { get; set; }
    
        public virtual TAB_PedidosStatusLogistica TAB_PedidosStatusLogistica { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
    }
}
