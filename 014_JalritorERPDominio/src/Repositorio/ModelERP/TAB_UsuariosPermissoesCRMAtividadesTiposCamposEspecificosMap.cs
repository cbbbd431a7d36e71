/*
 * Maps the entity to the dbo.TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos table, with
 * Cod as its primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificosMap :
        EntityTypeConfiguration<TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos>
    {
        public TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificosMap()
        {
            ToTable("TAB_UsuariosPermissoesCRMAtividadesTiposCamposEspecificos", "dbo");

            // Cod alone identifies a row, so EF tracks one instance for each Cod value.
            HasKey(s => s.Cod);
        }
    }
}
