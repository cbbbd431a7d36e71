/*
 * Maps the entity to the dbo.TAB_UsuariosPermissoesCRMAtividadesTiposCampos table, with Cod as its
 * primary key.
 */
using System.Data.Entity.ModelConfiguration;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    internal class TAB_UsuariosPermissoesCRMAtividadesTiposCamposMap :
        EntityTypeConfiguration<TAB_UsuariosPermissoesCRMAtividadesTiposCampos>
    {
        public TAB_UsuariosPermissoesCRMAtividadesTiposCamposMap()
        {
            // The schema is given explicitly as dbo here rather than left to the model default.
            ToTable("TAB_UsuariosPermissoesCRMAtividadesTiposCampos", "dbo");

            HasKey(s => s.Cod);
        }
    }
}
