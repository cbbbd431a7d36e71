/*
 * Pairs a required CodAtividadesGrupos value with nullable CodUsuarios, CodUsuariosGrupos and
 * CodTipoAtividadePadraoCRM values, plus references to related objects, two of whose types are
 * crm_ types.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System;
    using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
    
    public partial class TAB_UsuariosGruposCRM
    {
        public int Cod { get; set; }
        public Nullable<int> CodUsuarios { get; set; }
        public Nullable<int> CodUsuariosGrupos { get; set; }
        public int CodAtividadesGrupos { get; set; }
        /// <summary>
        /// Nullable, so a row can leave this id unset, while CodAtividadesGrupos is always an int.
        /// </summary>
        public Nullable<int> CodTipoAtividadePadraoCRM { get; set; }
    
        public virtual crm_TAB_AtividadesTipos crm_TAB_AtividadesTipos { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }
        public virtual TAB_UsuariosGrupos TAB_UsuariosGrupos { get; set; }
        public virtual crm_TAB_AtividadesGrupos crm_TAB_AtividadesGrupos { get; set; }
    }
}
